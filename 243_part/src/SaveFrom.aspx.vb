Imports System.Web.UI
Imports GARRAVEX.UserConn
Imports System.Text
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Web.UI.HtmlControls
Imports GARRAVEX.mCommon.Common
Imports System.Web.UI.WebControls


Partial Public Class ProcessMail_Test_SaveFrom
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState


    ''' <summary>
    ''' Saves a designer form in two parts: the form's control values and the page's markup text.
    ''' The click handler walks the direct children of PageForm and keeps the HTML controls whose
    ''' RalveVex attribute is "true". For each, it fills a row in a table built by NullControlTable,
    ''' reading the value through GetControlValue. UpdateControlTable then replaces the stored
    ''' control rows, and UpDateModelContent stores the TextArea1 text as the model content. Both
    ''' writes use the same fixed id, 1.
    ''' </summary>
    Protected Sub SaveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        ' The same value is the TbID of every control row and the PMID of the content update, so
        ' both saves refer to one record.
        Dim TestMailID As Int64 = 1
        Dim s As String = TextArea1.Value
        Dim dt As DataTable = NullControlTable()
        For Each ch As Control In PageForm.Controls
            Dim dr As DataRow = Nothing
            ' A child that fails before its row exists is skipped without notice, such as a
            ' literal control that cannot be cast to HtmlControl.
            Try
                Dim HControl As HtmlControls.HtmlControl = ch
                If HControl.Attributes("RalveVex") = "true" Then
                    ' The row is added to the table before it is filled. Once dr is set, any later
                    ' failure is rethrown, which aborts the whole save.
                    dr = dt.NewRow()
                    dt.Rows.Add(dr)
                    dr("TbID") = TestMailID
                    dr("CID") = 0
                    dr("BachId") = 0
                    dr("ofType") = HControl.Attributes("ofType")
                    dr("Name") = HControl.ID
                    dr("Value") = GetControlValue(HControl)
                    dr("Decription") = HControl.Attributes("Decription")
                    dr("CanWrite") = HControl.Attributes("CanWrite")
                    ' The index is taken right after the add, so the flagged controls are numbered
                    ' 0, 1, 2 and so on in page order.
                    dr("Sequence") = dt.Rows.IndexOf(dr)
                End If
            Catch ex As Exception
                If dr IsNot Nothing Then Throw

            End Try

        Next
        ' Control rows are written before the content, so a failure there leaves the content
        ' unchanged.
        UpdateControlTable(TestMailID, dt)
        UpDateModelContent(TestMailID, s)
        Me.Response.Write("保存成功!")
    End Sub
    Private Function GetControlValue(ByVal HControl As HtmlControls.HtmlControl) As String

        ' The attribute string is converted to Short here, so a non-numeric ofType throws.
        Dim tOfType As Short = HControl.Attributes("ofType")
        Select Case tOfType
            ' Each cast assumes the markup element matches its ofType. A mismatch throws
            ' InvalidCastException, and the caller rethrows it.
            Case HformCtl.单行文本框, HformCtl.密码输入框, HformCtl.文件上传 _
                , HformCtl.单选按钮, HformCtl.复选框
                Dim html As HtmlInputControl = HControl
                Return html.Value
            Case HformCtl.多行文本框
                Dim html As HtmlTextArea = HControl
                Return html.InnerText
            Case HformCtl.下拉选择框
                Dim html As HtmlSelect = HControl
                Return html.Value
            Case HformCtl.开关窗钮
                Dim html As HtmlInputCheckBox = HControl
                ' Boolean.ToString stores this value as "True" or "False".
                Return html.Checked.ToString
            Case Else
                Return ""
        End Select

    End Function


    ''' <summary>
    ''' These column names, including Decription and BachId, are the names UpdateControlTable reads
    ''' from each row.
    ''' </summary>
    Private Function NullControlTable() As DataTable
        Dim NullTable As New DataTable
        NullTable.Columns.Add(New DataColumn("TbID", Type.GetType("System.Int64")))
        NullTable.Columns.Add(New DataColumn("CID", Type.GetType("System.Int64")))
        NullTable.Columns.Add(New DataColumn("BachId", Type.GetType("System.Int32")))
        NullTable.Columns.Add(New DataColumn("ofType", Type.GetType("System.Int16")))
        NullTable.Columns.Add(New DataColumn("Name", Type.GetType("System.String")))
        NullTable.Columns.Add(New DataColumn("Sequence", Type.GetType("System.Int16")))
        NullTable.Columns.Add(New DataColumn("Value", Type.GetType("System.String")))
        NullTable.Columns.Add(New DataColumn("Decription", Type.GetType("System.String")))
        NullTable.Columns.Add(New DataColumn("CanWrite", Type.GetType("System.String")))
        Return NullTable
    End Function

    Private Function CControl(ByVal ControlText As String) As Control
        Return Me.Page.ParseControl(ControlText)
    End Function


    Private Sub UpdateControlTable(ByVal PMID As Int64, ByVal ControlTable As System.Data.DataTable)
        Dim cs As New GARRAVEX.UserConn.UserConn
        Dim cdn As SqlConnection = cs.GetSqlDBconn()
        Try
        ' Deleting first makes repeated saves replace the earlier rows instead of adding
        ' duplicates.
        Dim sql As String = "DELETE FROM FormControl WHERE TbID=@PMID AND CID=0 AND BachId=0"
        Dim cmd1 As New SqlCommand(sql, cdn)
        cmd1.Parameters.Add("@PMID", SqlDbType.BigInt)
        cmd1.Parameters("@PMID").Value = PMID
        cmd1.ExecuteNonQuery()
        sql = "insert into FormControl (TbID,CID,BachId,ofType" _
                                           + ",Name,Sequence,Value,Decription,CanWrite) values " _
                                           + "(@TbID,@CID,@BachId,@ofType" _
                                           + ",@Name,@Sequence,@Value,@Decription,@CanWrite) "
        ' One command is reused, and its parameters are set again for each row.
        Dim cmd As New SqlCommand(sql, cdn)
        cmd.Parameters.Add("@TbID", SqlDbType.BigInt)
        cmd.Parameters.Add("@CID", SqlDbType.BigInt)
        cmd.Parameters.Add("@BachId", SqlDbType.Int)
        cmd.Parameters.Add("@ofType", SqlDbType.SmallInt)
        cmd.Parameters.Add("@Sequence", SqlDbType.SmallInt)
        cmd.Parameters.Add("@Value", SqlDbType.VarChar)
        cmd.Parameters.Add("@Decription", SqlDbType.VarChar)
        cmd.Parameters.Add("@CanWrite", SqlDbType.VarChar)
        cmd.Parameters.Add("@Name", SqlDbType.VarChar)
        For Each dr As System.Data.DataRow In ControlTable.Rows
            cmd.Parameters("@TbID").Value = dr("TbID")
            cmd.Parameters("@CID").Value = dr("CID")
            cmd.Parameters("@BachId").Value = dr("BachId")
            cmd.Parameters("@Value").Value = dr("Value")
            cmd.Parameters("@ofType").Value = dr("ofType")
            cmd.Parameters("@Sequence").Value = dr("Sequence")
            cmd.Parameters("@Decription").Value = dr("Decription")
            cmd.Parameters("@CanWrite").Value = dr("CanWrite")
            cmd.Parameters("@Name").Value = dr("Name")
            cmd.ExecuteNonQuery()
        Next
        Finally
            ' The connection is closed even when a delete or insert throws.
            cdn.Close()
        End Try

    End Sub

    Private Sub UpDateModelContent(ByVal PMID As Int64, ByVal PageString As String)
        Dim cs As New GARRAVEX.UserConn.UserConn
        ' The text is stored as GB2312 bytes in an Image column.
        Dim buf() As Byte = System.Text.Encoding.GetEncoding("gb2312").GetBytes(PageString)
        Dim sql As String = "update ProcessModel set Content=@buf,Size=@Size WHERE PMID=@PMID"
        Dim cdn As SqlConnection
        cdn = cs.GetSqlDBconn()
        Try
        Dim cmd As New SqlCommand(sql, cdn)
        cmd.Parameters.Add("@buf", SqlDbType.Image)
        cmd.Parameters.Add("@PMID", SqlDbType.BigInt)
        cmd.Parameters.Add("@Size", SqlDbType.Int)
        cmd.Parameters("@buf").Value = buf
        cmd.Parameters("@PMID").Value = PMID
        ' Size counts characters, not bytes. For example, "ab中" has Length 3, but its GB2312
        ' encoding is 4 bytes.
        cmd.Parameters("@Size").Value = PageString.Length
        cmd.ExecuteNonQuery()
        Finally
            cdn.Close()
        End Try

    End Sub

End Class
