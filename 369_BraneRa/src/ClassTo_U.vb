Imports System.Data.SqlClient
' Module ClassTo_U, written from its callers (302's SerZaltatro and 162's SerPm, upDataFile): the
' classes of the procedures that update.
Public Module ClassTo_U
    ''' <summary>
    ''' Sends one block of a file's content to "UpdateFileTempContent", which adds it to the filetemp row
    ''' (ID, Batch). The block is bytes, which the text slots of RequestCls can't carry: the call is made
    ''' on the connection given. Gives the row count, 0 when it fails.
    ''' </summary>
    Public Class Cls_UpdateFileTempContent
        Inherits AToMod.ClsTo_Yot
        Public ID As Int64
        Public Suffix As String
        Public Batch As Int16
        Public Temp As String
        Public block() As Byte
        Public Sub New()
            Me.ProName = "UpdateFileTempContent"
        End Sub
        Public Function UpdateFileTempContent(ByVal cnn As SqlConnection) As Integer
            Dim cmd As New SqlCommand(ProName, cnn)
            Try
                cmd.CommandType = CommandType.StoredProcedure
                With cmd.Parameters
                    .Add("@OperationUid", SqlDbType.Int).Value = OperationUid
                    .Add("@Pslwd", SqlDbType.VarChar).Value = Password
                    .Add("@ID", SqlDbType.BigInt).Value = ID
                    .Add("@Suffix", SqlDbType.VarChar).Value = Suffix
                    .Add("@Batch", SqlDbType.SmallInt).Value = Batch
                    .Add("@Temp", SqlDbType.VarChar).Value = Temp
                    .Add("@block", SqlDbType.Image).Value = block
                End With
                Return cmd.ExecuteNonQuery()
            Catch
                AToSer.WriteErrLog(cmd, ErrPath)
                Return 0
            Finally
                cmd.Dispose()
            End Try
        End Function
    End Class
End Module
