Imports System.Data.SqlClient
Imports ZaltaTro.ClTo_A

''' <summary>
''' cmmEnd's S and E count the caller's own parameters from 0; ClsAcNew adds @OperationUid and @Pslwd
''' and ClsAcNec @CID ahead of them. The parameters in that range that were left at Nothing are sent
''' as NULL, the others are not sent. Seen on the command each class builds (no server: the call
''' fails after the command is built).
''' </summary>
<TestFixture>
Public Class ParameterShiftTests
    Private Class AddBorrowProbe : Inherits Cls_AddBorrow
        Public ReadOnly Property Command As SqlCommand
            Get
                Return cmmdata
            End Get
        End Property
    End Class

    Private Class AddDbnameProbe : Inherits Cls_AddDbname
        Public ReadOnly Property Command As SqlCommand
            Get
                Return cmmdata
            End Get
        End Property
    End Class

    <Test>
    Public Sub ClsAcNec_DataTable_RangeCountsTheUserParametersAndCID()
        Dim probe As New AddBorrowProbe
        probe.AddBorrow(Nothing)
        With probe.Command.Parameters
            Assert.AreEqual("@OperationUid,@Pslwd,@CID", .Item(0).ParameterName & "," & .Item(1).ParameterName & "," & .Item(2).ParameterName)
            ' AddBorrow sends its own parameters 4 to 6 as NULL when left empty.
            For Each name As String In {"@Address", "@Ratifier", "@Description"}
                Assert.AreEqual(DBNull.Value, .Item(name).Value, name)
            Next
            Assert.IsNull(.Item("@Mode").Value)
            Assert.IsNull(.Item("@Borrower").Value)
        End With
    End Sub

    <Test>
    Public Sub ClsAcNew_Integer_RangeCountsTheUserParameters()
        Dim probe As New AddDbnameProbe
        probe.AddDbname(Nothing)
        With probe.Command.Parameters
            Assert.AreEqual(DBNull.Value, .Item("@Description").Value)
            Assert.IsNull(.Item("@ServerName").Value)
            Assert.IsNull(.Item("@DatabaseName").Value)
        End With
    End Sub
End Class
