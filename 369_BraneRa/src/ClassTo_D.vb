''' <summary>
''' Takes the result of deletecatalog from the inherited cmmEnd and returns the first table in its
''' DataSet that has a FileDir column, or the last table if none does.
''' </summary>
Public Module ClassTo_D
    Public Class Cls_DeleteCatalog
        Inherits AToMod.ClsTo_Xot
        Public Sub New()
            Me.ProName = "deletecatalog"
        End Sub
        Overloads Public Function DeleteCatalog(ByVal SV As String, ByVal DB As String, Optional ByRef cnn As SqlClient.SqlConnection = Nothing) As System.Data.DataTable
            Dim Xi As Int16
            '传入公共函数获得数据表
            Dim ObjTable As DataTable = MyBase.cmmEnd(SV, DB, cnn)
            ' VB's And evaluates both sides, so the table must belong to a DataSet. Xi starts at
            ' 0; with three tables and FileDir in the second, the loop stops at Xi = 1.
            Do While (ObjTable.Columns.Item("FileDir") Is Nothing And Xi < ObjTable.DataSet.Tables.Count - 1)
                Xi += 1
                ObjTable = ObjTable.DataSet.Tables(Xi)
            Loop
            Return ObjTable
        End Function
        Overloads Public Function DeleteCatalog(ByRef cnn As SqlClient.SqlConnection) As System.Data.DataTable
            Dim Xi As Int16
            '传入公共函数获得数据表
            Dim ObjTable As DataTable = MyBase.cmmEnd(, , cnn)
            Do While (ObjTable.Columns.Item("FileDir") Is Nothing And Xi < ObjTable.DataSet.Tables.Count - 1)
                Xi += 1
                ObjTable = ObjTable.DataSet.Tables(Xi)
            Loop
            Return ObjTable
        End Function
    End Class
End Module
