Imports System.IO
Imports System.Data
Imports System.Data.SqlClient
Public Class Control_HtmlEditor_UploadImg
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents file As System.Web.UI.HtmlControls.HtmlInputFile
    Protected WithEvents Button1 As System.Web.UI.WebControls.Button

#Region " Web Form 设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置初始化页的用户代码
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置使用 ASP.NET 生成的代码以初始化页

    End Sub

    ''' <summary>
    ''' When the upload control holds no bytes, only an alert script is written; otherwise the
    ''' stream is stored through rsToBin and the parent window is told to close.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '如何单击了文件保存按钮，那么首先执行以下判断，
        '如果你没有选择文件，那么将显示一个消息框
        If file.PostedFile.ContentLength = 0 Then
            Response.Write("<script>alert('你没有选择图片!')</script>")
        Else
            '如果选择了文件，
            '就开始上传图片
            Dim tmpStream As Stream = Me.file.PostedFile.InputStream
            Dim tmpNameEx As String = ""
            ' The extension is taken from the last dot, so "photo.v1.jpg" gives ".jpg"; a name
            ' with no dot leaves tmpNameEx empty.
            If Me.file.PostedFile.FileName.LastIndexOf(".") >= 0 Then
                tmpNameEx = Me.file.PostedFile.FileName.Substring(Me.file.PostedFile.FileName.LastIndexOf("."))
            End If

            Dim UserLink As New GARRAVEXLibrary.GARRAVEX_UserConn
            Dim cn_User As SqlConnection = UserLink.U_GetSqlDBconn
            ' The Finally closes the connection even if rsToBin throws; in that case the closing
            ' script below is not written.
            Try
                ' UserLink.UserUID is passed as both the row id and the uid, and
                ' "QuatatixUserScript" becomes the TableName handed to the file writer.
                rsToBin(tmpStream, UserLink.UserUID, UserLink.UserUID, tmpNameEx, "QuatatixUserScript", cn_User)
            Finally
                cn_User.Close()
            End Try

            '上传图片成功，并加入数据库中
            Response.Write("<script>parent.closeWin();</script>")
            ' Response.End stops the page here, so nothing else is written after the closing
            ' script.
            Response.End()


        End If

    End Sub

    ''' <summary>
    ''' Inserts one filetemp row holding the stream's bytes and metadata, then has Cls_WriteFile use
    ''' the same id, uid and Batch to process that content on the same connection.
    ''' </summary>
    Public Sub rsToBin(ByVal iFile As Stream, ByVal iID As Integer, ByVal iUid As Integer, ByVal Suffix As String, ByVal fileTable As String, ByVal cn_Quatatix As SqlConnection)
        Dim FileWriter As ZaltaTro.ClTo_W.Cls_WriteFile = New ZaltaTro.ClTo_W.Cls_WriteFile
        Dim tmpUser As GARRAVEXLibrary.GARRAVEX_UserConn

        Dim ByteContent() As Byte
        Dim tmpDataAdapter As SqlClient.SqlDataAdapter
        Dim tmpDataTable As DataTable = New DataTable


        Randomize() '初始化随机数

        ' The adapter for "filetemp" selects only id=0 rows; its table gives the column layout
        ' that NewRow needs.
        tmpDataAdapter = ConnectToTable(cn_Quatatix, "filetemp")
        tmpDataAdapter.Fill(tmpDataTable)

        '########################################################
        '################### 创建一个上下文对象 ####################
        Dim tmpDataRow As DataRow
        tmpDataRow = tmpDataTable.NewRow
        tmpDataRow("id") = iID
        tmpDataRow("uid") = iUid
        tmpDataRow("size") = iFile.Length


        ' An empty suffix is stored as "." so the column gets a non-empty value.
        tmpDataRow("Suffix") = IIf(Suffix = "", ".", Suffix)

        ' Rnd returns values in [0,1), so 9999*Rnd()+1 lies in [1,10000) and Int yields a Batch
        ' from 1 to 9999.
        tmpDataRow("Batch") = CInt(Int(9999 * Rnd() + 1))

        '########################################################
        '################## 向上下文对象中写入文件内容 ##############

        If iFile.Length > 0 Then
            ' ReDim takes the upper bound, so a length of 5 gives indexes 0 to 4.
            ReDim ByteContent(iFile.Length - 1)

            ' Rewinds the stream so the read starts from the first byte.
            iFile.Position = 0
            iFile.Read(ByteContent, 0, iFile.Length)
            tmpDataRow("content") = ByteContent
        End If


        ' The row must be added to the table before Update, or the adapter sends no insert.
        tmpDataTable.Rows.Add(tmpDataRow)

        '得到上下文对象后，将对象更新到表格中
        tmpDataAdapter.Update(tmpDataTable)

        '########################################################
        '################### 将上下文对象中的内容写入到文件 ##########
        FileWriter.OperationUid = iUid
        tmpUser = New GARRAVEXLibrary.GARRAVEX_UserConn
        FileWriter.Password = tmpUser.UserPsw
        FileWriter.CID = iID
        FileWriter.TableName = fileTable
        ' Batch is read back from the saved row so the writer gets the same number that was
        ' inserted.
        FileWriter.Batch = CInt(tmpDataRow("Batch"))

        '将内容写到文件中

        FileWriter.WriteFile(cn_Quatatix)

        iFile.Close()

    End Sub

    '############################自定义函数###########################
    Public Function ConnectToTable(ByVal cn_Quatatix As SqlConnection, ByVal TableName As String) As SqlClient.SqlDataAdapter

        '连接到指定表
        Dim tmpCommandStr As String
        Dim tmpDataAdapter As SqlClient.SqlDataAdapter
        Dim tmpCommandBuilder As SqlClient.SqlCommandBuilder
        If TableName = "filetemp" Then
            tmpCommandStr = "select * from filetemp where id=0"
        Else
            ' Any "]" in the name is doubled inside the brackets, so "a]b" becomes "[a]]b]".
            tmpCommandStr = "select * from [" & Replace(TableName, "]", "]]") & "]"
        End If
        tmpDataAdapter = New SqlClient.SqlDataAdapter(tmpCommandStr, cn_Quatatix)
        tmpDataAdapter.SelectCommand.CommandTimeout = 300 '时间延长.

        ' The builder is attached to the adapter so that Update can generate insert commands from
        ' the select.
        tmpCommandBuilder = New SqlClient.SqlCommandBuilder(tmpDataAdapter)
        Return tmpDataAdapter

    End Function

End Class
