Imports System.Data.SqlClient
Imports System.Web.UI.WebControls

Partial Public Class Client_Management_CMMessage
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Holds the text form ("True" or "False") of the write-permission result from SetRight.
    ''' </summary>
    Public CanWrit As String
    Public IsTopId As Boolean
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CanWrit = SetRight()
        ' True only when CID is non-empty and equals the "mireMexCMid" system parameter; AndAlso
        ' skips the database lookup when CID is empty.
        IsTopId = IIf(Request.QueryString("CID") <> "" AndAlso GetTopId() = Request.QueryString("CID"), True, False)
        ' Postbacks skip all binding, so the grid is filled only on the first request.
        If Me.Page.IsPostBack Then
        Else
            If Request.QueryString("CID") <> "" Then
                ' A CID of -1 leaves the grid unbound.
                If Request.QueryString("CID") <> -1 Then
                    Call Getkehu(Request.QueryString("CID"))
                End If
            Else
                ' Without CID the page searches on Key; prefixing "" turns a missing Key into an
                ' empty string.
                Call Search("" & Request("Key"))
            End If

        End If
    End Sub

    ''' <summary>
    ''' Reads the "mireMexCMid" system parameter with the current user's credentials; Finally closes
    ''' the connection even if the lookup throws.
    ''' </summary>
    Public Function GetTopId() As Long
        Dim DBCpublic As New GARRAVEXLibrary.GARRAVEX_Public
        Dim Conn As SqlConnection
        Conn = DBCpublic.U_GetSqlDBconn
        Dim GetParaClass As New ZaltaTro.ClTo_G.Cls_GetSysPara
        Dim RetPara As Long
        Try
            GetParaClass.OperationUid = DBCpublic.UserUID
            GetParaClass.Password = DBCpublic.UserPsw
            GetParaClass.SysPara = "mireMexCMid"
            RetPara = GetParaClass.GetSysPara(Conn)
        Finally
            Conn.Close()
        End Try
        Return RetPara
    End Function

    Public Sub Getkehu(ByVal Id As Long)
        Dim cls As New GARRAVEXLibrary.GARRAVEX_File
        Dim dt As DataTable
        dt = cls.F_OpenCategory(Id)
        ' Keeps only rows whose GDBH is 'mireMexCM'.
        Dim dv As DataView = New DataView(dt, "GDBH='mireMexCM'", "", DataViewRowState.CurrentRows)
        DataGrid1.DataSource = dv
        DataGrid1.DataBind()
    End Sub

    Public Sub Search(ByVal Key As String)
        Dim Cls As New GARRAVEXLibrary.GARRAVEX_File
        Dim Sq As String = "%%###(Subject Like '%KeyWord%' or GeogID Like '%KeyWord%' " _
                      & " or Tag Like '%KeyWord%' " _
                      & " Or Author Like '%KeyWord%' " _
                      & " or ZTC Like '%KeyWord%' " _
                      & " or FLH Like '%KeyWord%' " _
                      & " Or Description Like '%KeyWord%' ) and GDBH='mireMexCM'"
        ' Doubling single quotes keeps the key inside the SQL string literal, e.g. O'Neil becomes
        ' O''Neil.
        Sq = Sq.Replace("KeyWord", Key.Replace("'", "''"))
        ' A key containing "FindPhoneNumber" narrows the search to ZTC, e.g. "FindPhoneNumber 123"
        ' gives ZTC Like '%123%'.
        If Key.IndexOf("FindPhoneNumber") <> -1 Then
            Sq = "%%###ZTC Like '%" & Key.Replace("FindPhoneNumber", "").Trim().Replace("'", "''") & "%' and GDBH='mireMexCM'"
        End If
        Dim FileTable As DataTable
        FileTable = Cls.F_SuperSearch(0, "" & Sq, False, True, False, True, False, False, 100, "", 0)
        ' Results of up to 20 rows are bound unchanged.
        If FileTable.Rows.Count <= 20 Then
            DataGrid1.DataSource = FileTable
            DataGrid1.DataBind()
        Else
            ' Alerts the user that the result count exceeds the display range and only 20 are
            ' shown.
            Response.Write("<script>alert('检索到的数目超过了显示范围,现在只显示20条结果!');</script>")
            For k As Integer = 20 To FileTable.Rows.Count - 1
                FileTable.Rows(k).Delete()
            Next
            ' Commits the deletions so only the first 20 rows reach the grid.
            FileTable.AcceptChanges()
            DataGrid1.DataSource = FileTable
            DataGrid1.DataBind()
        End If

    End Sub

    Public Function SetRight() As Boolean
        ' A missing or non-numeric CID leaves Fid at 0, because the exception is swallowed.
        Dim Fid As Long = 0.0
        Try
            If Request("CID").ToString.Trim <> "" Then
                Fid = Convert.ToInt64(Request.QueryString("CID").ToString.Trim)
            End If
        Catch ex As Exception

        End Try

        If Fid = 0 Then
            Return False
        End If

        Dim RightCls As New ZaltaTro.ClTo_G.Cls_GetRight
        Dim DBCconn As New GARRAVEXLibrary.GARRAVEX_UserConn
        Dim Conn As SqlConnection = DBCconn.U_GetSqlDBconn
        RightCls.ID = Fid
        RightCls.OperationUid = DBCconn.UserUID
        RightCls.Password = DBCconn.UserPsw
        ' GetRight fills CanWrite for the item Fid under the current user's credentials.
        RightCls.GetRight(Conn)
        Conn.Close()
        If RightCls.CanWrite = True Then
            Return True
        Else
            Return False
        End If
    End Function

    Protected Sub DataGrid1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataGrid1.ItemDataBound
        ' Header, footer and other non-data rows get no script attributes.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            ' The first cell's text is written into the script as the second argument of ChickTd.
            e.Item.Attributes.Add("onclick", "ChickTd(this," & e.Item.Cells(0).Text & ");")
            e.Item.Attributes.Add("style", "CURSOR: hand;")
            ' Saves the current background in currentcolor so that onmouseout can restore it.
            e.Item.Attributes.Add("onmouseover", "currentcolor=this.style.backgroundColor;this.style.backgroundColor='#f4f4f4'")
            e.Item.Attributes.Add("onmouseout", "this.style.backgroundColor=currentcolor")
        End If
    End Sub
End Class
