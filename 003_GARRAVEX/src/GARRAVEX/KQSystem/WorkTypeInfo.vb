Imports System.Data
Imports System.Data.SqlClient
Imports ZaltaTro
Imports ZaltaTro.ClToMod
Imports ZaltaTro.ClTo_S

Namespace GARRAVEX.KQSystem
    ''' <summary>
    ''' Holds one work-type record for a user and weekday in DbWorkTypeInfo. Every database action
    ''' sets Operation and the key fields on that object and then calls SL_KQWorkTypeInfo. The same
    ''' object is reused, so each call overwrites the Operation, Uid and ID left by the one before.
    ''' </summary>
    Public Class WorkTypeInfo
        Inherits GARRAVEX.UserConn.UserConn
        Public DbWorkTypeInfo As New Cls_SL_KQWorkTypeInfo
        ''' <summary>
        ''' Stays True until the (Uid, Week) constructor finds a matching row. WorkTypeInfoAddUpDate
        ''' uses it to choose between Add and Update.
        ''' </summary>
        Private IsNull As Boolean = True

        ''' <summary>
        ''' Defaults for a new record: credentials come from the base UserUID and UserPsw, StartY
        ''' and EndY are 30, and all eight times are set to the current moment.
        ''' </summary>
        Public Sub New()
            Me.DbWorkTypeInfo.OperationUid = UserUID
            Me.DbWorkTypeInfo.Password = UserPsw
            Me.DbWorkTypeInfo.ID = 0
            Me.DbWorkTypeInfo.Uid = 0
            Me.DbWorkTypeInfo.WName = ""
            Me.DbWorkTypeInfo.WWeek = 0
            Me.DbWorkTypeInfo.StartY = 30
            Me.DbWorkTypeInfo.EndY = 30
            Me.DbWorkTypeInfo.Part = 0
            Me.DbWorkTypeInfo.StartTime1 = Now
            Me.DbWorkTypeInfo.StartTime2 = Now
            Me.DbWorkTypeInfo.StartTime3 = Now
            Me.DbWorkTypeInfo.StartTime4 = Now
            Me.DbWorkTypeInfo.EndTime1 = Now
            Me.DbWorkTypeInfo.EndTime2 = Now
            Me.DbWorkTypeInfo.EndTime3 = Now
            Me.DbWorkTypeInfo.EndTime4 = Now
            Me.DbWorkTypeInfo.Whour = 0
            Me.DbWorkTypeInfo.Description = ""
        End Sub
        ''' <summary>
        ''' Loads every row for the user, then picks the weekday in memory with DataTable.Select.
        ''' Uid and WWeek are set even when nothing matches, so a later WorkTypeInfoAddUpDate adds a
        ''' record for that pair.
        ''' </summary>
        Public Sub New(ByVal Uid As Integer, ByVal Week As Short)
            Me.New()
            Dim MyTable As DataTable = Me.WorkTypeInfoGetforUid(Uid)
            Me.DbWorkTypeInfo.Uid = Uid
            Me.DbWorkTypeInfo.WWeek = Week
            If MyTable Is Nothing Then
            Else
                If MyTable.Rows.Count = 0 Then
                Else
                    ' The filter is built from the number, so Week = 3 gives 'WWeek=3'. If several
                    ' rows match, only the first is copied.
                    Dim MyRows() As DataRow = MyTable.Select("WWeek=" & CStr(Week))
                    If MyRows.Length = 0 Then Exit Sub
                    Me.IsNull = False
                    Me.DbWorkTypeInfo.ID = Me.GetRowInt(MyRows(0)("Id"))
                    Me.DbWorkTypeInfo.WName = Me.GetRowStr(MyRows(0)("WName"))
                    ' CShort throws an OverflowException for a value outside the Short range.
                    Me.DbWorkTypeInfo.StartY = CShort(Me.GetRowInt(MyRows(0)("StartY")))
                    Me.DbWorkTypeInfo.EndY = CShort(Me.GetRowInt(MyRows(0)("EndY")))
                    Me.DbWorkTypeInfo.Part = CShort(Me.GetRowInt(MyRows(0)("Part")))
                    Me.DbWorkTypeInfo.StartTime1 = Me.GetRowDateTime(MyRows(0)("StartTime1"))
                    Me.DbWorkTypeInfo.StartTime2 = Me.GetRowDateTime(MyRows(0)("StartTime2"))
                    Me.DbWorkTypeInfo.StartTime3 = Me.GetRowDateTime(MyRows(0)("StartTime3"))
                    Me.DbWorkTypeInfo.StartTime4 = Me.GetRowDateTime(MyRows(0)("StartTime4"))
                    Me.DbWorkTypeInfo.EndTime1 = Me.GetRowDateTime(MyRows(0)("EndTime1"))
                    Me.DbWorkTypeInfo.EndTime2 = Me.GetRowDateTime(MyRows(0)("EndTime2"))
                    Me.DbWorkTypeInfo.EndTime3 = Me.GetRowDateTime(MyRows(0)("EndTime3"))
                    Me.DbWorkTypeInfo.EndTime4 = Me.GetRowDateTime(MyRows(0)("EndTime4"))
                    ' A DBNull Whour leaves the default of 0 in place.
                    If Not IsDBNull(MyRows(0)("Whour")) Then Me.DbWorkTypeInfo.Whour = CSng(MyRows(0)("Whour"))
                    Me.DbWorkTypeInfo.Description = Me.GetRowStr(MyRows(0)("Description"))

                End If
            End If
        End Sub
        ''' <summary>
        ''' Saves whatever DbWorkTypeInfo holds when called, so callers set its fields first. The
        ''' connection is closed even if the save throws.
        ''' </summary>
        Public Sub WorkTypeInfoAddUpDate()
            If Me.IsNull Then
                Me.DbWorkTypeInfo.Operation = "Add"
            Else
                Me.DbWorkTypeInfo.Operation = "Update"
            End If
            Dim MyConn As SqlConnection = Me.GetSqlDBconn
            Try
                Me.DbWorkTypeInfo.SL_KQWorkTypeInfo(MyConn)
            Finally
                MyConn.Close()
            End Try
        End Sub
        ''' <summary>
        ''' Setting ID to 0 makes Uid the lookup key. WorkTypeInfoGetforId does the reverse, with
        ''' Uid 0.
        ''' </summary>
        Public Function WorkTypeInfoGetforUid(ByVal Uid As Integer) As DataTable
            Me.DbWorkTypeInfo.Operation = "Get"
            Me.DbWorkTypeInfo.Uid = Uid
            Me.DbWorkTypeInfo.ID = 0
            Dim MyConn As SqlConnection = Me.GetSqlDBconn
            Dim Mytb As DataTable = Me.DbWorkTypeInfo.SL_KQWorkTypeInfo(MyConn)
            MyConn.Close()
            If Mytb Is Nothing Then
                Return Nothing
            End If
            Return Mytb

        End Function
        Public Function WorkTypeInfoGetforId(ByVal Id As Long) As DataTable
            Me.DbWorkTypeInfo.Operation = "Get"
            Me.DbWorkTypeInfo.Uid = 0
            Me.DbWorkTypeInfo.ID = Id
            Dim MyConn As SqlConnection = Me.GetSqlDBconn
            Dim Mytb As DataTable = Me.DbWorkTypeInfo.SL_KQWorkTypeInfo(MyConn)
            MyConn.Close()
            Return Mytb
        End Function
        ''' <summary>
        ''' Runs the 'GetType' operation keyed by user id, with ID cleared.
        ''' </summary>
        Public Function WorkTypeInfoGetforWeek(ByVal Uid As Integer) As DataTable
            Me.DbWorkTypeInfo.Operation = "GetType"
            Me.DbWorkTypeInfo.Uid = Uid
            Me.DbWorkTypeInfo.ID = 0
            Dim MyConn As SqlConnection = Me.GetSqlDBconn
            Dim Mytb As DataTable = Me.DbWorkTypeInfo.SL_KQWorkTypeInfo(MyConn)
            MyConn.Close()
            Return Mytb
        End Function
        ''' <summary>
        ''' Only Operation is set, so Uid, ID and WWeek keep whatever values the last call on this
        ''' instance left.
        ''' </summary>
        Public Function WorkTypeInfoGetAll() As DataTable
            Me.DbWorkTypeInfo.Operation = "GetAllD"
            Dim MyConn As SqlConnection = Me.GetSqlDBconn
            Dim Mytb As DataTable = Me.DbWorkTypeInfo.SL_KQWorkTypeInfo(MyConn)
            MyConn.Close()
            Return Mytb
        End Function
        ''' <summary>
        ''' The delete is keyed by user and weekday, with ID cleared.
        ''' </summary>
        Public Sub WorkTypeInfoDellforUid(ByVal Uid As Integer, ByVal Week As Integer)
            Me.DbWorkTypeInfo.ID = 0
            Me.DbWorkTypeInfo.Uid = Uid
            Me.DbWorkTypeInfo.WWeek = Week
            Me.DbWorkTypeInfo.Operation = "Delete"
            Dim MyConn As SqlConnection = Me.GetSqlDBconn
            Me.DbWorkTypeInfo.SL_KQWorkTypeInfo(MyConn)
            MyConn.Close()
        End Sub
        ''' <summary>
        ''' Nothing, DBNull and empty text map to 0. Anything else goes through CInt, so non-numeric
        ''' text throws and a fraction ending in .5 rounds to the nearest even integer.
        ''' </summary>
        Public Function GetRowInt(ByVal Row As Object) As Integer
            If Row Is Nothing Then
                Return 0
            ElseIf IsDBNull(Row) Then
                Return 0
            ElseIf Row.ToString = "" Then
                Return 0
            Else
                Return CInt(Row)
            End If
        End Function
        ''' <summary>
        ''' Nothing and DBNull map to an empty string; other values go through CStr.
        ''' </summary>
        Public Function GetRowStr(ByVal Row As Object) As String
            If Row Is Nothing Then
                Return ""
            ElseIf IsDBNull(Row) Then
                Return ""
            Else
                Return CStr(Row)
            End If
        End Function
        ''' <summary>
        ''' Nothing, DBNull, empty text and any value CDate cannot parse all map to 1 January 1900.
        ''' Callers therefore cannot tell a missing time from one stored as that date.
        ''' </summary>
        Public Function GetRowDateTime(ByVal Row As Object) As Date
            If Row Is Nothing Then
                Return CDate("1900-1-1")
            ElseIf IsDBNull(Row) Then
                Return CDate("1900-1-1")
            ElseIf Row.ToString = "" Then
                Return CDate("1900-1-1")
            Else
                Try
                    Return CDate(Row.ToString)
                Catch ex As Exception
                    Return CDate("1900-1-1")
                End Try
            End If
        End Function


    End Class
End Namespace
