' Shows a picker of state names as a user control. On the first request it loads state rows
' through Cls_GetState, filters them, and writes a table of links that call this control's
' client-side SetValue. On postback the value comes back only from Input_hidden.
Imports System.Data
Imports System.Web

Partial Class ProcessMail_ProcessControl
    Inherits System.Web.UI.UserControl
    Public _value As String = ""
    Public _Des As String = ""
    ''' <summary>
    ''' DataView filter: only rows with ID from 7 to 90 inclusive become choices.
    ''' </summary>
    Public _RowFilter As String = "ID>=7 and ID<=90"
    Public _width As Integer = 100
    Public _StateNameList As String
    Public _Lines As Int16 = 6
    Public Property Width() As Integer
        Get
            Return _width
        End Get
        Set(ByVal value As Integer)
            _width = value
        End Set
    End Property

    ''' <summary>
    ''' Turns DBNull into an empty string so column values can be joined and encoded.
    ''' </summary>
    Public Function [GetStr](ByVal Value As Object) As String
        If IsDBNull(Value) Then
            Return ""
        Else
            Return Value.ToString

        End If
    End Function

    Public Property Value() As String
        Get
            Return _value
        End Get
        Set(ByVal value As String)
            _value = value
        End Set
    End Property
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Page.IsPostBack Then
            _value = Input_hidden.Value
        Else
            Dim table As DataTable
            Dim dview As DataView

            Dim [Get] As New ZaltaTro.ClTo_G.Cls_GetState

            Dim conn As GARRAVEX.UserConn.UserConn
            conn = New GARRAVEX.UserConn.UserConn
            Dim cnn As System.Data.SqlClient.SqlConnection
            cnn = conn.GetSqlDBconn
            ' Finally closes the connection even when GetState throws.
            Try
                [Get].CID = 0
                table = [Get].GetState(cnn)
            Finally
                cnn.Close()
            End Try

            Dim _str As New System.Text.StringBuilder
            dview = New DataView(table, _RowFilter, "", DataViewRowState.CurrentRows)

            For i2 As Int32 = 0 To dview.Count - 1
                ' With _Lines 6 and 8 rows, index 0 opens a row and 5 closes it, then 6 opens and
                ' 7 closes it because it is the last row.
                If (i2 Mod _Lines = 0) Then
                    _str.AppendLine("<tr>")
                End If
                ' Each value is JavaScript-encoded for the quoted script argument, then
                ' attribute-encoded because the script sits inside href.
                _str.AppendLine("<td>" & _
                                "<a href=""" & _
                                "JavaScript:" & Me.ClientID & ".SetValue('" & HttpUtility.HtmlAttributeEncode(HttpUtility.JavaScriptStringEncode(GetStr(dview(i2).Item("StateName")))) & "','" & HttpUtility.HtmlAttributeEncode(HttpUtility.JavaScriptStringEncode(GetStr(dview(i2).Item("Description")))) & "')"" title=""" & HttpUtility.HtmlAttributeEncode(GetStr(dview(i2).Item("Description"))) & """>" & Server.HtmlEncode(GetStr(dview(i2).Item("StateName"))) & "</a>" & _
                                "</td>")
                If (i2 Mod _Lines = _Lines - 1) Or (i2 = dview.Count - 1) Then
                    _str.AppendLine("</tr>")
                End If
            Next


            Me.Menus.InnerHtml = "<table>" & _str.ToString & "</table>"

            Me.Input_Link.HRef = "JavaScript:" & Me.ClientID & ".fDisplayMenus();"

            Me.Input_Link.Style.Add("width", _width & "px")

            ' When no value was set, the first filtered row gives the default name and
            ' description.
            If _value = "" Then _value = dview(0).Item("StateName")
            If _Des = "" Then _Des = dview(0).Item("Description")

            Me.Input_Text.InnerText = _value
            Me.Input_hidden.Value = _value
            Me.Input_hidden.Attributes.Add("title", _Des)
        End If
    End Sub

End Class
