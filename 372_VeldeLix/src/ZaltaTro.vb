' Wraps BraneRa lookups by catalog id. Each method builds one request object, sets CID (plus XML
' for OpenCategory), and runs it against the server and database named in Value, passing Nothing
' as the third argument.
Imports BraneRa
''' <summary>
''' BRANERA的封装，另强局部调用。
''' </summary>
''' <remarks></remarks>
Public Class ZaltaTro
    Public Function GetPath(ByVal Id As Integer) As String
        Dim ClsPath As ClassTo_G.Cls_GetPath
        ClsPath = New ClassTo_G.Cls_GetPath
        ClsPath.CID = Id
        Return ClsPath.GetPath(Value.Conn_SvName, Value.Conn_DbName, Nothing)
    End Function
    Public Shared Function OpenCategory(ByVal Id As Integer, ByVal XML As Integer) As DataTable
        Dim Cls1 As ClassTo_O.Cls_OpenCategory
        Cls1 = New ClassTo_O.Cls_OpenCategory
        Cls1.CID = Id
        Cls1.XML = XML
        Return Cls1.OpenCategory(Value.Conn_SvName, Value.Conn_DbName, Nothing)
    End Function
    Public Shared Function GetCatalog(ByVal Id As Integer) As Object
        Dim Clsc1 As ClassTo_G.Cls_GetCatalog

        Clsc1 = New ClassTo_G.Cls_GetCatalog
        Clsc1.CID = Id
        Return Clsc1.GetCatalog(Value.Conn_SvName, Value.Conn_DbName, Nothing)
    End Function
    Public Shared Function GetCatalogCol(ByVal Id As Integer, ByVal Name As String) As Object

        Dim obj1 As DataTable
        obj1 = CType(GetCatalog(Id), DataTable)
        ' Reads the first row only, so an id with no catalog row throws here rather than returning
        ' Nothing.
        Return obj1.Rows(0)(Name)
    End Function
    Public Function GetFileExt(ByVal Id As Integer) As DataTable
        Dim Clsc1 As ClassTo_G.Cls_GetFile_Ext

        Clsc1 = New ClassTo_G.Cls_GetFile_Ext
        Clsc1.CID = Id
        Return Clsc1.GetFile_Ext(Value.Conn_SvName, Value.Conn_DbName, Nothing)
    End Function

End Class
