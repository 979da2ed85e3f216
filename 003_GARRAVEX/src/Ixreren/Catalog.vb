Namespace Ixreren
Public Class Catalog
    Public Function GetTopCatalogList(ByVal CID As Long, ByVal TopNum As Integer) As DataTable
        Dim oCatalog As New ZaltaTro.ClTo_G.Cls_GetCatalogList
        oCatalog.CID = CID
        oCatalog.TopNum = TopNum
        oCatalog.XML = 111
        Dim ordb As New GARRAVEX.UserConn.UserConn
        Dim conn As SqlClient.SqlConnection = ordb.GetSqlDBconn()
        oCatalog.OperationUid = ordb.UserUID()
        oCatalog.Password = ordb.UserPsw()
        Dim dt As DataTable = oCatalog.GetCatalogList(conn)
        conn.Close()
        Return dt
    End Function
End Class
End Namespace
