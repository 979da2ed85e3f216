' Wraps four stored procedures as classes. Callers set the public properties first, then call the
' single method. That method passes the connection and procedure name to the inherited cmmStar and
' adds each property as a typed parameter on cmmdata. It then hands a result variable to cmmEnd.
' The two ClsAcNew classes return the DataTable that cmmEnd fills. The two ClsAcNex classes return
' an Integer and may read the @IsExist output afterwards.
Imports System.Data.SqlClient

Public Module ClTo_E
    Public Class Cls_EatCatalog
        Inherits ClToMod.ClsAcNew
        Public Property RecycleBinID() As Integer
        Public Function EatCatalog(ByRef cnndata As SqlConnection) As DataTable
            Dim dt As DataTable = Nothing
            cmmStar(cnndata, "EatCatalog")
            ' An unset RecycleBinID is still sent, as its default of 0.
            cmmdata.Parameters.Add("@RecycleBinID", SqlDbType.Int).Value = RecycleBinID
            cmmEnd(dt, 1, 0)
            Return dt
        End Function
    End Class
    Public Class Cls_ExecFunc
        Inherits ClToMod.ClsAcNew
        Public Property XType() As String
        Public Property Para1() As String
        Public Property Para2() As String
        Public Property Para3() As String
        Public Property Para4() As String
        Public Function ExecFunc(ByVal cnndata As SqlConnection) As DataTable
            Dim mdttmp As DataTable = Nothing
            cmmStar(cnndata, "GetExec")
            ' All five values go as VarChar with no length given, and each is read from its
            ' property at this point.
            With cmmdata.Parameters
                .Add("@XType", SqlDbType.VarChar).Value = XType
                .Add("@Para1", SqlDbType.VarChar).Value = Para1
                .Add("@Para2", SqlDbType.VarChar).Value = Para2
                .Add("@Para3", SqlDbType.VarChar).Value = Para3
                .Add("@Para4", SqlDbType.VarChar).Value = Para4
            End With
            cmmEnd(mdttmp, 1, 0)
            Return mdttmp
        End Function
    End Class
    Public Class Cls_ExistsFileContent
        Inherits ClToMod.ClsAcNex
        Public Property CID As Long
        Public Function ExistsFileContent(ByRef cnndata As SqlConnection) As Integer
            Dim bExist As Integer
            cmmStar(cnndata, "ExistsFileContent")
            cmmdata.Parameters.Add("@CID", SqlDbType.BigInt).Value = CID
            ' The output parameter has to be declared before cmmEnd runs the procedure so that it
            ' can be filled.
            cmmdata.Parameters.Add("@IsExist", SqlDbType.TinyInt).Direction = ParameterDirection.Output
            cmmEnd(bExist, 1, 0)
            ' @IsExist is read only when cmmEnd left bExist nonzero; otherwise 0 is returned
            ' without looking at the output.
            If bExist <> 0 Then bExist = CInt(cmmdata.Parameters.Item("@IsExist").Value)
            Return bExist
        End Function
    End Class
    Public Class Cls_ExistsFileTemplate
        Inherits ClToMod.ClsAcNex
        Public Property Suffix() As String
        Public Function ExistsFileTemplate(ByRef cnndata As SqlConnection) As Integer
            Dim bExist As Integer
            cmmStar(cnndata, "ExistsFileTemplate")
            cmmdata.Parameters.Add("@Suffix", SqlDbType.VarChar).Value = Suffix
            cmmdata.Parameters.Add("@IsExist", SqlDbType.TinyInt).Direction = ParameterDirection.Output
            cmmEnd(bExist, 1, 0)
            ' Same check as ExistsFileContent, keyed here by the Suffix string instead of the CID
            ' number.
            If bExist <> 0 Then bExist = CInt(cmmdata.Parameters.Item("@IsExist").Value)
            Return bExist
        End Function
    End Class
End Module
