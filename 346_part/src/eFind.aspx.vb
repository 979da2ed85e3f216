''' <summary>
''' Sets up a search page whose search-type links are shown or hidden according to system parameters
''' read on first load. Page_Load calls gDbInfo for three parameter names. For each enabled one it
''' wires the matching anchors to the client script chFindType, and for each disabled one it hides
''' them with display:none. gDbInfo turns a stored parameter string into a Boolean, and sDbInfo
''' writes a parameter back through a fresh SQL connection. SheachWd fills a search value from a
''' URL-decoded keyword.
''' </summary>
Public Class Search_Efind
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState


    Protected WithEvents MisCM As System.Web.UI.HtmlControls.HtmlAnchor


    Protected WithEvents MisFileBox_ZJ As System.Web.UI.HtmlControls.HtmlAnchor

    Protected WithEvents MisFileBox As System.Web.UI.HtmlControls.HtmlAnchor

    Protected WithEvents KeyWord As System.Web.UI.HtmlControls.HtmlInputText

    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Setup runs only on the first request, not on postback.
        If Page.IsPostBack Then
        Else
            '文件夹Index检索使用，测试用

            If Request.QueryString("UrlCode") = "True" Then
                KeyWord.Value = Request.QueryString("wd")
            End If

            Dim CsFlag As Boolean = gDbInfo("MisClientManage")
            Dim DsFlag As Boolean = gDbInfo("MisInfoBox")
            Dim YjFlag As Boolean = gDbInfo("MisMailBox")

            If CsFlag Then
                MisCM.Attributes.Add("Onclick", "chFindType(this);")
            Else
                MisCM.Style.Add("display", "none")
            End If

            ' A single flag controls both MisFileBox_ZJ and MisFileBox, so they are always shown
            ' or hidden together.
            If DsFlag Then
                MisFileBox_ZJ.Attributes.Add("Onclick", "chFindType(this);")
                MisFileBox.Attributes.Add("Onclick", "chFindType(this);")
            Else
                MisFileBox_ZJ.Style.Add("display", "none")
                MisFileBox.Style.Add("display", "none")
            End If
        End If
    End Sub

    Public Function SheachWd(ByVal KeyWord As String) As String
        Dim sv As GARRAVEX.Catalog.SearchValue
        With sv
            .OrderBy = ""
            .CID = 0
            .SearKey = System.Web.HttpUtility.UrlDecode(KeyWord)
            .OnlyArchive = False
            .OnlyNOArchive = False
            .CateGory = True
            .Entry = True
            .FullText = True
            .OtherField = True
            ' The date window runs from 100 years before now up to now, with both ends turned into
            ' strings by CStr in the current culture's format.
            .T1 = CStr(Now.AddYears(-100))
            .T2 = CStr(Now)
        End With
        Return "No error"
    End Function

    Public Sub sDbInfo(ByVal InfoName As String, ByVal Value As String)
        Dim c As New GARRAVEX.UserConn.UserConn
        Dim iDB As SqlClient.SqlConnection = c.GetSqlDBconn()
        Dim u As New ZaltaTro.ClTo_U.Cls_UpdateQuatatix_Sys
        u.InfoName = InfoName
        u.InfoValue = Value
        u.OperationUid = c.UserUID
        u.Password = c.UserPsw
        u.RightCode = 4096
        Try
            u.UpdateQuatatix_Sys(iDB)
        Finally
            ' The connection is closed in Finally, so it is released even when the update throws.
            iDB.Close()
        End Try
    End Sub

    Public Function gDbInfo(ByVal InfoName As String) As Boolean
        Dim Gss As New GARRAVEX.System.GetQuatatix_Sys
        Dim Flag As String = Gss.GetSysPara(InfoName)
        ' Matching is case-insensitive, so "on" and "True" both give True. An empty value or any
        ' unlisted value, such as "yes", gives False.
        Select Case Flag.ToUpper
            Case "", "0", "OFF", "FALSE"
                Return False
            Case "1", "ON", "TRUE"
                Return True
            Case Else
                Return False
        End Select
    End Function

End Class
