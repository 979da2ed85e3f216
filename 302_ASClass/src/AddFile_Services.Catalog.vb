Imports ZaltaTro.ClTo_A
Imports ZaltaTro.ClTo_G

Namespace ASClass
' The other half of AddFile_Services and UpLoadFile, written from their callers (UpLoadFile.AddFile):
' an entry made in the folder by the user the web service is given, on the site's database (ServerCon).
Partial Public Class AddFile_Services

    Public Function GetCatalog(ByVal CID As Long) As DataTable
        Dim cls As New Cls_GetCatalog
        cls.CID = CID
        cls.OperationUid = _UserId
        cls.Password = _UserPsw
        Dim Conn As System.Data.SqlClient.SqlConnection = _SerCon.GetSqlConn()
        GetCatalog = cls.GetCatalog(Conn)
        Conn.Close()
    End Function

    Public Function Add_Catalog() As Long
        GetPre()
        If AddFile_Cat.Emergency Is Nothing Then AddFile_Cat.Emergency = "普通"
        If AddFile_Cat.FileDate Is Nothing Then AddFile_Cat.FileDate = Date.Now.ToShortDateString()
        If AddFile_Cat.BGQX = 0 Then AddFile_Cat.BGQX = 1
        If AddFile_Cat.State = 0 Then AddFile_Cat.State = 3
        If AddFile_Cat.Pages = 0 Then AddFile_Cat.Pages = 1
        If AddFile_Cat.Quantity = 0 Then AddFile_Cat.Quantity = 1
        AddFile_Cat.Operation = "新建"
        AddFile_Cat.OperationUid = _UserId
        AddFile_Cat.Password = _UserPsw
        Dim Conn As System.Data.SqlClient.SqlConnection = _SerCon.GetSqlConn()
        Dim dtFile As DataTable = AddFile_Cat.AddFile(Conn)
        Conn.Close()
        Return Convert.ToInt64(dtFile.Rows(0).Item("ID"))
    End Function
End Class

Partial Public Class UpLoadFile
    ' The entry's content waits in filetemp under a batch of its own, until upDataFile has sent it (Files, that batch).
    Private Function AddTempCatlog(ByVal Catid As Long, ByVal Path As String, ByVal UserId As Integer, ByVal UserPsw As String) As TempCat
        Dim res As New TempCat
        res.Id = Catid
        res.Batch = CShort(New Random().Next(1, 9999))
        res.Suffix = IO.Path.GetExtension(Path)
        res.Temp = Path
        Dim cls As New Cls_AddFileTemp
        cls.ID = Catid
        cls.Size = 0
        cls.Suffix = IIf(res.Suffix = "", ".", res.Suffix)
        cls.Batch = res.Batch
        cls.Temp = Path
        cls.OperationUid = UserId
        cls.Password = UserPsw
        Dim Conn As System.Data.SqlClient.SqlConnection = New ServerCon().GetSqlConn()
        cls.AddFileTemp(Conn)
        Conn.Close()
        Return res
    End Function
End Class
End Namespace
