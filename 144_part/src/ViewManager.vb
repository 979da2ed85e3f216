Imports System.IO
Imports System.Web
Imports System.Web.UI

''' <summary>
''' Renders a user control to an HTML string outside the normal page lifecycle.
''' </summary>
Public Class ViewManager(Of T As UserControl)

    'This page is never used to display any html, it is only used
    'so we can dynamically add a usercontrol and render it.
    Private m_pageHolder As Page

    ''' <summary>
    ''' Each call makes a new holder page, the loaded control's own.
    ''' </summary>
    Public Function LoadViewControl(ByVal path As String) As T

        'create our holder page
        m_pageHolder = New Page

        'load our control
        Return DirectCast(m_pageHolder.LoadControl(path), T)
    End Function

    ''' <summary>
    ''' Renders the control on the holder page that LoadViewControl loaded it on.
    ''' </summary>
    Public Function RenderView(ByVal control As T) As String
        'create the stringwriter that will hold our rendered view
        Dim writer As New StringWriter
        control.Page.Controls.Add(control)

        'Render the control
        HttpContext.Current.Server.Execute(DirectCast(control.Page, IHttpHandler), writer, False)

        'return the rendered view
        Return writer.ToString
    End Function

End Class
