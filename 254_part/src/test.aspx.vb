' Sets up a paging control on each load with a start index, page size and row count, and gives it
' a delegate so the control can call back MygotoPage, which writes the chosen page number to the
' response.
Imports System.Web.Profile
Imports System.Web.HttpApplicationState
Imports System.Web.HttpApplication
Imports System.Web.SessionState
Imports System.Web.Caching
Imports System.Web

Public Class PropertyTest_Test
    Inherits System.Web.UI.Page
    Implements IRequiresSessionState

    Protected Overloads ReadOnly Property Profile() As DefaultProfile
        Get
            Return DirectCast(Context.Profile, DefaultProfile)
        End Get
    End Property


    Protected WithEvents PagesControl1 As Global.PropertyTest_PagesControl

    Protected Overloads ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return DirectCast(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' This runs on every load, postbacks included, so these settings are set again on each
        ' request.
        PagesControl1.PageIndex = 0
        PagesControl1.PageSize = 10
        PagesControl1.RowCount = 192
        PagesControl1.GotoPage = New PropertyTest_PagesControl.Invoke_GotoPage(AddressOf MygotoPage)
    End Sub
    Sub MygotoPage(ByVal Index As Integer)
        ' Index is zero-based, so an index of 0 writes the text for page 1.
        Response.Write("第" & (Index + 1).ToString & "页")
    End Sub


    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
