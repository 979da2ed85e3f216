' Wraps the stored procedure opencategory in three calls that share one order: cmmStar with the
' connection and procedure name, then parameters on cmmdata, then cmmEnd to produce the result.
' OpenCategory sends all four property values. OpenCaAllCount and OpenCaAllId ignore the
' properties and send only @FromSeq with a fixed negative value, so setting properties affects
' OpenCategory alone.
Option Strict Off
Option Explicit On
Imports System
Imports System.Data
Imports System.Data.SqlClient
Public Module ClTo_O
    Public Class Cls_OpenCategory
        Inherits ClsAcNec

        Private m_iFromSeq As Short
        Public Property FromSeq() As Short
            Get
                FromSeq = m_iFromSeq
            End Get
            Set(ByVal value As Short)
                m_iFromSeq = value
            End Set
        End Property
        Private m_iToSeq As Short
        Public Property ToSeq() As Short
            Get
                ToSeq = m_iToSeq
            End Get
            Set(ByVal value As Short)
                m_iToSeq = value
            End Set
        End Property
        Private m_iXML As Integer
        Public Property XML() As Integer
            Get

                XML = m_iXML
            End Get
            Set(ByVal value As Integer)

                m_iXML = value
            End Set
        End Property
        Private m_sStrOrder As String
        Public Property StrOrder() As String
            Get

                StrOrder = m_sStrOrder
            End Get
            Set(ByVal value As String)

                m_sStrOrder = value
            End Set
        End Property

        ''' <summary>
        ''' The function's own return variable is handed to cmmEnd, so the returned table is
        ''' whatever that call leaves in it; nothing is assigned here.
        ''' </summary>
        Public Function OpenCategory(ByRef cnndata As System.Data.SqlClient.SqlConnection) As DataTable

            cmmStar(cnndata, "opencategory")
            cmmdata.Parameters.Add("@FromSeq", SqlDbType.SmallInt).Value = m_iFromSeq
            cmmdata.Parameters.Add("@ToSeq", SqlDbType.SmallInt).Value = m_iToSeq
            cmmdata.Parameters.Add("@XML", SqlDbType.Int).Value = m_iXML
            cmmdata.Parameters.Add("@StrOrder", SqlDbType.VarChar).Value = m_sStrOrder
            cmmEnd(OpenCategory, 1, 0)

        End Function

        Public Function OpenCaAllCount(ByRef cnndata As System.Data.SqlClient.SqlConnection) As Integer
            Dim Table1 As DataTable

            cmmStar(cnndata, "opencategory")
            ' Only @FromSeq is sent, as -999 whatever FromSeq holds; the other three parameters
            ' are not added.
            cmmdata.Parameters.Add("@FromSeq", SqlDbType.SmallInt).Value = -999
            cmmEnd(Table1, 1, 0)
            ' If cmmEnd leaves Table1 as Nothing the function returns 0, the Integer default;
            ' otherwise the count is read from the first row's quantity column, and a table with
            ' no rows would make Rows(0) throw.
            If Not Table1 Is Nothing Then
                OpenCaAllCount = CInt(Table1.Rows(0).Item("quantity"))
            End If
        End Function

        Public Function OpenCaAllId(ByRef cnndata As System.Data.SqlClient.SqlConnection) As DataTable
            Dim table1 As DataTable

            cmmStar(cnndata, "opencategory")
            ' Same call as OpenCaAllCount but with -888, and the table is returned unchecked, so
            ' the caller gets Nothing if cmmEnd yields nothing.
            cmmdata.Parameters.Add("@FromSeq", SqlDbType.SmallInt).Value = -888
            cmmEnd(table1, 1, 0)
            OpenCaAllId = table1

        End Function


    End Class

End Module
