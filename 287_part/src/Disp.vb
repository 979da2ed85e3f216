Imports Microsoft.VisualBasic
Imports System.Data
Imports GARRAVEX.UserConn
Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Imports ZaltaTro

''' <summary>
''' Each public method fills the shared Sl_Disp object with the fields that operation needs, opens a
''' connection through the inherited GetSQLDBconn, runs PropDispInfo on it and closes it again.
''' </summary>
Public Class Disp
    Inherits UserConn
    ''' <summary>
    ''' One instance is reused by every call on the same Disp object, so any field a method does not
    ''' assign keeps the value from the previous call.
    ''' </summary>
    Public Sl_Disp As New ZaltaTro.ClTo_P.Cls_PropDispInfo
    
    ''' <summary>
    ''' The type string goes into Description, and the user's UID and password go with the "GetDisp"
    ''' operation; the rows come back as the DataTable from PropDispInfo.
    ''' </summary>
    Public Function GetDisp(ByVal Cid As Long, ByVal type As String) As DataTable
        Sl_Disp.CID = Cid
        Sl_Disp.Description = type
        Sl_Disp.OperationUid = UserUID
        Sl_Disp.Password = UserPsw
        Sl_Disp.Operation = "GetDisp"
        Dim Sqlconn As SqlConnection = GetSQLDBconn()
        Dim Dt As DataTable = Sl_Disp.PropDispInfo(Sqlconn)
        Sqlconn.Close()
        Return Dt
    End Function
    ''' <summary>
    ''' CID is reset to 0, so only ID selects the entry that the "Delete" operation removes.
    ''' </summary>
    Public Sub DelDisp(ByVal id As Integer)
        Sl_Disp.CID = 0
        Sl_Disp.ID = id
        Sl_Disp.Operation = "Delete"
        Dim Sqlconn As SqlConnection = GetSQLDBconn()
        Sl_Disp.PropDispInfo(Sqlconn)
        Sqlconn.Close()
    End Sub
    ''' <summary>
    ''' All editable columns plus the current user's credentials are set before "Update", so the row
    ''' named by Id is rewritten with these values.
    ''' </summary>
    Public Sub EditDisp(ByVal Id As Integer, ByVal Cid As Long, ByVal FieldName As String, ByVal DispName As String, ByVal DefDisp As Short, ByVal SorO As Short)
        Sl_Disp.CID = Cid
        Sl_Disp.ID = id
        Sl_Disp.DefDisp = DefDisp
        Sl_Disp.SorO = SorO
        Sl_Disp.Operation = "Update"
        Sl_Disp.FieldName = FieldName
        Sl_Disp.DispName = DispName
        Sl_Disp.OperationUid = UserUID
        Sl_Disp.Password = UserPsw

        Dim Sqlconn As SqlConnection = GetSQLDBconn()
        Sl_Disp.PropDispInfo(Sqlconn)
        Sqlconn.Close()
    End Sub
    ''' <summary>
    ''' ID is set to 0 because "Add" creates a new entry, which is tied to the catalog node CId.
    ''' </summary>
    Public Sub AddDisp(ByVal CId As Long, ByVal FieldName As String, ByVal DispName As String, ByVal DefDisp As Short, ByVal SorO As Short)
        Sl_Disp.CID = CId
        Sl_Disp.ID = 0
        Sl_Disp.Operation = "Add"
        Sl_Disp.DefDisp = DefDisp
        Sl_Disp.SorO = sorO
        Sl_Disp.FieldName = FieldName
        Sl_Disp.DispName = DispName
        Sl_Disp.OperationUid = UserUID
        Sl_Disp.Password = UserPsw

        Dim Sqlconn As SqlConnection = GetSQLDBconn()
        Sl_Disp.PropDispInfo(Sqlconn)
        Sqlconn.Close()
    End Sub

End Class
