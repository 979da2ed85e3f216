Imports System.Data.SqlClient
Imports System.Web.UI

Partial Class File_InputTier_Sequence
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Set on every page load from the catalog row that the CID query value selects.
    ''' </summary>
    Public path as String
    Public subj As String
    Public fileno as String
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' 在此處放置使用者程式碼以初始化網頁
        Response.Buffer = True
        ' The past expiry, the zero Expires value and both No-Cache headers keep browsers and
        ' proxies from reusing an old copy, so the current sequence is always shown.
        Response.ExpiresAbsolute = System.DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")

        Dim objPublic As New GARRAVEXLibrary.GARRAVEX_Public
        path = objPublic.P_GetPath(Request.QueryString("CID"))
        Dim Catatble As DataTable = objPublic.P_GetCatalog(Request.QueryString("CID"))
        ' Only the first catalog row is read, so an unknown CID with no rows throws here.
        subj = Catatble.Rows(0)("subject").ToString
        fileno = Catatble.Rows(0)("tier_sequence").ToString
        ' Posts back first and then disables the button and relabels it, so a second click cannot
        ' send a duplicate submit.
        Button1.Attributes.Add("onclick", "" & ClientScript.GetPostBackEventReference(Button1, "Click") & ";this.disabled=true; this.value='提交中...';")

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Empty or non-numeric input ends the click with no message and no change.
        If Text1.Value = "" Then Exit Sub
        Dim Num As Integer
        Try
            Num = Convert.ToInt32(Text1.Value)
        Catch ex As Exception
            Exit Sub
        End Try

        Dim obj As New GARRAVEXLibrary.GARRAVEX_Public
        Dim Catatble As DataTable = obj.P_GetCatalog(Request.QueryString("CID"))
        ' The current sequence is read again instead of trusting the value from page load, because
        ' it may have changed since the page was rendered.
        fileno = Catatble.Rows(0)("tier_sequence").ToString
        AutoTier_Sequence(Request.QueryString("CID"), fileno, Convert.ToInt32(Text1.Value))
        ' The script asks the opener's right-hand window to set AddFlag and resubmit. If that
        ' fails, it returns 'True' to the dialog caller instead, and then closes the window.
        Response.Write("<script>try{window.dialogArguments.GetRightWindow().document.all('AddFlag').value=1;" & vbLf & vbCr)
        Response.Write("window.dialogArguments.GetRightWindow().document.forms[0].submit();}catch(e){window.returnValue='True';}</script>")
        Response.Write("<script>window.close();</script>")
        Response.End()
    End Sub

    Public Sub AutoTier_Sequence(ByVal Cid As Int64, ByVal Old_Sequence As Int32, ByVal New_Sequence As Integer)
        Dim CatalogObj As New GARRAVEX.Catalog.CatalogBase
        ' Siblings are the top-level catalogs when PID is null, otherwise the children of the
        ' parent.
        Dim PID_ As Object = CatalogObj.GetCatalog(Cid).Rows(0).Item("PID")
        Dim TempTable As DataTable
        If IsDBNull(PID_) Then
            TempTable = CatalogObj.GetOrgCatalog()
        Else
            TempTable = CatalogObj.OpenCategory(PID_, 0, "Tier_Sequence")
        End If
        Dim i As Integer
        Dim NewSeq As Integer
        For i = 0 To TempTable.Rows.Count - 1
            NewSeq = TempTable.Rows(i).Item("Tier_Sequence")
            ' Moving from 5 to 2 shifts siblings at 2..4 up to 3..5; moving from 2 to 5 shifts
            ' 3..5 down to 2..4; equal values shift nothing.
            If New_Sequence < Old_Sequence Then
                If TempTable.Rows(i).Item("Tier_Sequence") >= New_Sequence And TempTable.Rows(i).Item("Tier_Sequence") < Old_Sequence Then
                    NewSeq = TempTable.Rows(i).Item("Tier_Sequence") + 1
                End If
            Else
                If TempTable.Rows(i).Item("Tier_Sequence") > Old_Sequence And TempTable.Rows(i).Item("Tier_Sequence") <= New_Sequence Then
                    NewSeq = TempTable.Rows(i).Item("Tier_Sequence") - 1
                End If
            End If
            ' The moved catalog always takes the requested sequence, even if no shift applied.
            If TempTable.Rows(i).Item("ID") = Cid Then
                NewSeq = New_Sequence
            End If
            TempTable.Rows(i).Item("Tier_Sequence") = NewSeq
        Next

        Dim By2Class2 As String = "Tier_Sequence"
        Dim DvTemp2Class As DataView = New DataView(TempTable, "", By2Class2, DataViewRowState.CurrentRows)
        Dim cnTemp As SqlClient.SqlConnection = CatalogObj.GetSqlDBconn
        Dim adTemp As SqlDataAdapter = New SqlDataAdapter("Select * From FileTemp", cnTemp)
        Dim dsFileTemp As DataSet = New DataSet()
        Dim drFileTemp As DataRow
        Dim myCB As SqlCommandBuilder
        Dim k As Integer
        myCB = New SqlClient.SqlCommandBuilder(adTemp)
        adTemp.Fill(dsFileTemp)
        ' Each sibling is written in new order with Size as its 1-based rank, so gaps and
        ' duplicates in Tier_Sequence become 1, 2, 3…
        For K = 0 To DvTemp2Class.Count - 1
            drFileTemp = dsFileTemp.Tables(0).NewRow()
            drFileTemp.Item("ID") = DvTemp2Class(K).Item("ID")
            drFileTemp.Item("UID") = CatalogObj.UserUID
            drFileTemp.Item("Size") = K + 1
            drFileTemp.Item("Batch") = -888
            dsFileTemp.Tables(0).Rows.Add(drFileTemp)
        Next
        ' The command builder inserts the added rows into FileTemp.
        adTemp.Update(dsFileTemp)
        cnTemp.Close()
        cnTemp = Nothing
        Dim FileTemp As New GARRAVEXLibrary.GARRAVEX_File
        ' Runs only after the FileTemp rows are saved.
        FileTemp.P_ReFieldValue(Cid, "Mult_Tier_Sequence", "")
    End Sub

End Class
