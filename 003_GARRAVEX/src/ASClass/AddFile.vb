Imports Microsoft.VisualBasic
Imports GARRAVEX
Imports ZaltaTro
Imports ZaltaTro.ClToMod
Imports ZaltaTro.ClTo_A
Imports ZaltaTro.ClTo_U
Imports Ajax
Namespace ASClass
Public Class AddFile
    ''' <summary>
    ''' Holds the one catalog entry that every Add_Catalog call writes. Catalog and the Cat_*
    ''' setters all write into this instance, so values set before a call go into the insert.
    ''' Defaults filled in by Add_Catalog stay on the instance afterwards.
    ''' </summary>
    Private AddFile_Cat As New Cls_AddFile
    ''' <summary>
    ''' 新建目录的实例化
    ''' </summary>
    Public Property Catalog() As Cls_AddFile
        Get
            Return Me.AddFile_Cat
        End Get
        Set(ByVal value As Cls_AddFile)
            Me.AddFile_Cat = value
        End Set
    End Property
    ''' <summary>
    ''' 目录的标题
    ''' </summary>
    Public WriteOnly Property Cat_Subject() As String
        Set(ByVal value As String)
            AddFile_Cat.Subject = value
        End Set
    End Property
    ''' <summary>
    ''' 目录的后缀名
    ''' </summary>
    Public WriteOnly Property Cat_Suffix() As String
        Set(ByVal value As String)
            AddFile_Cat.Suffix = value
        End Set
    End Property
    ''' <summary>
    ''' 新建在目录下的目录或文件的目录编号
    ''' </summary>
    Public WriteOnly Property Cat_ToFolderID() As Long
        Set(ByVal value As Long)
            AddFile_Cat.ToFolderID = value
        End Set
    End Property

    ''' <summary>
    ''' 增加目录
    ''' </summary>
    Public Function Add_Catalog() As Long
        ' GetPre must run first. It copies Kind, Mode and, where present, other fields from the
        ' parent folder named by ToFolderID, so the zero checks below only fill what neither the
        ' caller nor the parent set. If ToFolderID matches no row, the method throws.
        GetPre()
        If AddFile_Cat.Emergency Is Nothing Then AddFile_Cat.Emergency = "普通"

        ' Zero counts as unset. For example, if the parent's MjId is 0 and the caller never set
        ' MjID, the value becomes 5. BGQX works the same way: it falls back to 1 only when the
        ' parent's BGQX is empty and the caller left it at 0.
        If AddFile_Cat.MjID = 0 Then AddFile_Cat.MjID = 5
        If AddFile_Cat.FileDate Is Nothing Then AddFile_Cat.FileDate = Date.Now.ToShortDateString()
        If AddFile_Cat.BGQX = 0 Then AddFile_Cat.BGQX = 1
        If AddFile_Cat.State = 0 Then AddFile_Cat.State = 3
        If AddFile_Cat.Pages = 0 Then AddFile_Cat.Pages = 1
        If AddFile_Cat.Quantity = 0 Then AddFile_Cat.Quantity = 1
        ' These operation fields are overwritten on every call, so the insert always runs as the
        ' current DbConn user, whatever the caller put on Catalog.
        AddFile_Cat.Operation = "新建"
        AddFile_Cat.OperationUid = DbConn.UserID
        AddFile_Cat.Password = DbConn.UserPsw
        Dim dtFile As DataTable
        Dim Conn As System.Data.SqlClient.SqlConnection = DbConn.GetConn()
        ' The returned table's first row carries the new entry's ID, which is read twice below. An
        ' empty result throws at Rows(0).
        dtFile = AddFile_Cat.AddFile(Conn)
        Conn.Close()
        Conn = Nothing
        ' After the insert, the new child's extra-field references are updated from its parent
        ' folder on a separate connection.
        Call AF_UpdateOtherFieldRefers(AddFile_Cat.ToFolderID, Convert.ToInt64(dtFile.Rows(0).Item("ID")))
        Return Convert.ToInt64(dtFile.Rows(0).Item("ID"))
    End Function
    ''' <summary>
    ''' Links child CID to source FromCID, tagged with the current server name, database name and
    ''' user credentials. It opens and closes its own connection.
    ''' </summary>
    Private Sub AF_UpdateOtherFieldRefers(ByVal PID As Long, ByVal CID As Long)
        Dim OtherfiedRefers As New Cls_UpdateOtherFieldRefers
        Dim Conn As System.Data.SqlClient.SqlConnection = DbConn.GetConn()
        OtherfiedRefers.OperationUid = DbConn.UserID
        OtherfiedRefers.Password = DbConn.UserPsw
        OtherfiedRefers.FromDatabaseName = DbConn.DbName
        OtherfiedRefers.FromServerName = DbConn.SvName
        OtherfiedRefers.CID = CID
        OtherfiedRefers.FromCID = PID
        OtherfiedRefers.UpdateOtherFieldRefers(Conn)
        Conn.Close()
        Conn = Nothing
    End Sub
    ''' <summary>
    ''' Kind and Mode always come from the parent row. BGQX, QZH and ArchiveNO are copied only when
    ''' the parent's value is non-empty. MjId is copied only when the caller left MjID at 0.
    ''' </summary>
    Private Sub GetPre()
        Dim dtAdd As DataTable
        Dim Par As New GetCatalog
        dtAdd = Par.GetCatalogOne(AddFile_Cat.ToFolderID)
        AddFile_Cat.Kind = Convert.ToInt16(dtAdd.Rows(0).Item("Kind"))
        AddFile_Cat.Mode = Convert.ToInt16(dtAdd.Rows(0).Item("Mode"))
        If dtAdd.Rows(0).Item("BGQX").ToString() <> String.Empty Then
            AddFile_Cat.BGQX = Convert.ToInt16(dtAdd.Rows(0).Item("BGQX"))
        End If
        If dtAdd.Rows(0).Item("QZH").ToString() <> String.Empty Then
            AddFile_Cat.QZH = dtAdd.Rows(0).Item("QZH").ToString()
        End If
        If dtAdd.Rows(0).Item("ArchiveNO").ToString() <> String.Empty Then
            AddFile_Cat.ArchiveNO = dtAdd.Rows(0).Item("ArchiveNO").ToString()
        End If
        If AddFile_Cat.MjID = 0 Then
            AddFile_Cat.MjID = Convert.ToInt16(dtAdd.Rows(0).Item("MjId"))
        End If
    End Sub

    ''' <summary>
    ''' The entry is created first so that its ID exists before ReplaceStrImg rewrites the HTML's
    ''' images against that ID and the posted files.
    ''' </summary>
    Public Function NewFile_Html(ByVal Str As String, ByVal Files As System.Web.HttpFileCollection) As Long
        Dim ID As Long = Add_Catalog()
        Dim retText As Integer
        Dim RepImg As New GARRAVEX.Html.ReplaceImg
        Dim NewStr As String = RepImg.ReplaceStrImg(Str, ID, Files)
        ' Text is stored as GB2312 bytes, and DataReFileControl decodes stored content with the
        ' same encoding. Characters that GB2312 cannot represent are not kept.
        Dim objFile() As Byte = System.Text.Encoding.GetEncoding("gb2312").GetBytes(NewStr)
        Dim FileConn As System.Data.SqlClient.SqlConnection = DbConn.GetConn()
        retText = rsToBin(objFile, ID, DbConn.UserID, ".htm", "files", FileConn)
        FileConn.Close()
        FileConn = Nothing
        Return ID
    End Function
    ''' <summary>
    ''' 上传HTML文本到指定目录
    ''' </summary>
    ''' <param name="nID">目录编号</param>
    ''' <param name="BodyStr">内容</param>
    Public Function NewFile_Html(ByVal nID As Long, ByVal BodyStr As String) As Long
        ' Unlike the other overload, this one creates no catalog entry: the body is stored under
        ' the existing nID, and nID is returned.
        Dim retText As Integer
        Dim objFile() As Byte = System.Text.Encoding.GetEncoding("gb2312").GetBytes(BodyStr)
        Dim FileConn As System.Data.SqlClient.SqlConnection = DbConn.GetConn()
        retText = rsToBin(objFile, nID, DbConn.UserID, ".htm", "files", FileConn)
        FileConn.Close()
        FileConn = Nothing
        Return nID
    End Function
    ''' <summary>
    ''' 新建一个Txt文件
    ''' </summary>
    ''' <param name="Str">文件内容</param>
    Public Function NewFile_Txt(ByVal Str As String) As Long
        Dim retText As Integer
        ' Same path as the HTML upload without image rewriting: create the entry, then store the
        ' text as GB2312 with the .txt suffix.
        Dim ID As Long = Add_Catalog()
        Dim objFile() As Byte = System.Text.Encoding.GetEncoding("gb2312").GetBytes(Str)
        Dim FileConn As System.Data.SqlClient.SqlConnection = DbConn.GetConn()
        retText = rsToBin(objFile, ID, DbConn.UserID, ".txt", "files", FileConn)
        FileConn.Close()
        FileConn = Nothing
        Return ID
    End Function

    ''' <summary>
    ''' 新建一个文件
    ''' </summary>
    ''' <returns>文件编号</returns>
    Public Function NewFile_InputFile(ByVal File As System.Web.HttpPostedFile) As Long
        ' With no subject set, the file name without its extension is used, so "report.v2.pdf"
        ' gives "report.v2". A Nothing subject also equals String.Empty in a VB string comparison.
        If AddFile_Cat.Subject = String.Empty Then
            AddFile_Cat.Subject = System.IO.Path.GetFileNameWithoutExtension(File.FileName)
        End If
        Dim retText As Integer
        Dim ID As Long = Add_Catalog()
        ' The suffix keeps everything from the last dot, including the dot, so "report.v2.pdf"
        ' gives ".pdf". A name with no dot gets an empty suffix.
        Dim Suffix As String = If(File.FileName.LastIndexOf(".") >= 0, File.FileName.Substring(File.FileName.LastIndexOf(".")), String.Empty)
        Dim FileConn As System.Data.SqlClient.SqlConnection = DbConn.GetConn()
        retText = rsToBin(File.InputStream, ID, DbConn.UserID, Suffix, "files", FileConn)
        FileConn.Close()
        FileConn = Nothing
        Return ID
    End Function
    Public Function NewFile_Stream(ByVal stream As System.IO.Stream) As Long
        Dim retText As Integer
        Dim ID As Long = Add_Catalog()
        Dim FileConn As System.Data.SqlClient.SqlConnection = DbConn.GetConn()
        ' The suffix comes from Catalog.Suffix, so Cat_Suffix needs to be set before the call.
        retText = rsToBin(stream, ID, DbConn.UserID, Catalog.Suffix, "files", FileConn)
        FileConn.Close()
        FileConn = Nothing
        Return ID
    End Function
    ''' <summary>
    ''' 修改实体管理的基本信息
    ''' </summary>
    Public Sub Otherfield(ByVal Id As Int32, ByVal Name As String, ByVal Value As String)
        ' Writes one named extra field on entry Id. It uses the UserConn connection and its
        ' credentials rather than DbConn, with OfType fixed at "1" and SubItems at "0".
        Dim Cls As New Cls_UpdateOtherField
        Dim Db As New GARRAVEX.UserConn.UserConn
        Dim UserConn As System.Data.SqlClient.SqlConnection = Db.GetSqlDBconn()
        Cls.CID = Id
        Cls.OperationUid = Db.UserUID
        Cls.Password = Db.UserPsw
        Cls.Name = Name
        Cls.OfType = "1"
        Cls.SubItems = "0"
        Cls.Value = Value
        Cls.UpdateOtherField(UserConn)
        UserConn.Close()
        UserConn = Nothing
    End Sub

End Class
End Namespace
