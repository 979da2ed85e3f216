' Wraps the command named opencategory in a class whose properties hold its inputs. Each of the
' three methods works the same way: it opens the command with cmmStar, adds parameters to the
' inherited cmmdata, and hands a result variable to cmmEnd. OpenCategory sends all five fields.
' OpenCaAllCount and OpenCaAllId send only Para plus a fixed FromSeq, so ToSeq, XML and StrOrder
' do not affect them. Set the properties before calling, because each method reads the backing
' fields at call time.
Option Strict Off
Option Explicit On
Imports System.Web, System.Data, System.Data.SqlClient
Public Module ClTo_O
    '排序目录
    Public Class Cls_OpenCategory : Inherits ClsAcNec

        '-------------------------------------------------------
        '注意 1：iPara=0,第一条存在记录的ID
        '     2：iPara=2,上一条存在记录的ID
        '     3；iPara=3，第一条存在记录的ID
        '-------------------------------------------------------

        Private m_iFromSeq As Int16
        ''' <summary>
        ''' FromSeq and ToSeq are Int16 and go out as SmallInt, so both types cover the same range.
        ''' </summary>
        Public Property FromSeq() As Int16
            Get
                FromSeq = m_iFromSeq
            End Get
            Set(ByVal Value As Int16)
                m_iFromSeq = Value
            End Set
        End Property
        Private m_iToSeq As Int16
        Public Property ToSeq() As Int16
            Get
                ToSeq = m_iToSeq
            End Get
            Set(ByVal Value As Int16)
                m_iToSeq = Value
            End Set
        End Property
        ''' <summary>
        ''' Despite the name, XML is a plain Int32 sent as SQL Int; nothing here builds or parses
        ''' XML.
        ''' </summary>
        Private m_iXML As Int32
        Public Property XML() As Int32
            Get
                XML = m_iXML
            End Get
            Set(ByVal Value As Int32)
                m_iXML = Value
            End Set
        End Property
        Private m_sStrOrder As String
        Public Property StrOrder() As String
            Get
                StrOrder = m_sStrOrder
            End Get
            Set(ByVal Value As String)
                m_sStrOrder = Value
            End Set
        End Property
        ''' <summary>
        ''' Para is Int16 here but travels as TinyInt, so only values from 0 to 255 can be sent.
        ''' </summary>
        Private m_iPara As Int16
        Public Property Para() As Int16
            Get
                Para = m_iPara
            End Get
            Set(ByVal Value As Int16)
                m_iPara = Value
            End Set
        End Property


        ''' <summary>
        ''' cmmStar runs first because the parameters are added to cmmdata, the command state it
        ''' shares with cmmEnd. Passing the function's own name hands cmmEnd the return variable,
        ''' which is the DataTable this call returns.
        ''' </summary>
        Public Function OpenCategory(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            Call cmmStar(cnndata, "opencategory")
            With cmmdata.Parameters
                .Add("@FromSeq", SqlDbType.SmallInt).Value = m_iFromSeq
                .Add("@ToSeq", SqlDbType.SmallInt).Value = m_iToSeq
                .Add("@XML", SqlDbType.Int).Value = m_iXML
                .Add("@StrOrder", SqlDbType.VarChar).Value = m_sStrOrder
                .Add("@Para", SqlDbType.TinyInt).Value = m_iPara
            End With
            Call cmmEnd(OpenCategory,1,0,999)
        End Function
        '统计排序序号的数目
        Public Function OpenCaAllCount(ByRef cnndata As SqlClient.SqlConnection) As Integer
            Dim Tempor As DataTable
            Call cmmStar(cnndata, "opencategory")
            With cmmdata.Parameters
                ' A fixed FromSeq replaces m_iFromSeq here, and ToSeq, XML and StrOrder are left
                ' out, so Para is the only instance value that reaches the command.
                .Add("@FromSeq", SqlDbType.SmallInt).Value = -999
                .Add("@Para", SqlDbType.TinyInt).Value = m_iPara
            End With
            Call cmmEnd(Tempor, 1, 0, 999)
            ' If cmmEnd leaves Tempor as Nothing, the empty Else branch runs and the function
            ' returns the Integer default 0. Otherwise row 0 must exist, and its quantity value is
            ' converted to Integer implicitly under Option Strict Off.
            If Not Tempor Is Nothing Then
                OpenCaAllCount = Tempor.Rows(0).Item("quantity")
            Else

            End If
        End Function
        '获得排序序号里的所有ID
        Public Function OpenCaAllId(ByRef cnndata As SqlClient.SqlConnection) As DataTable
            Call cmmStar(cnndata, "opencategory")
            With cmmdata.Parameters
                ' This uses the same fixed-value pattern as OpenCaAllCount, but with a different
                ' FromSeq, and the whole table is returned instead of one cell.
                .Add("@FromSeq", SqlDbType.SmallInt).Value = -888
                .Add("@Para", SqlDbType.TinyInt).Value = m_iPara
            End With
            Call cmmEnd(OpenCaAllId, 1, 0, 999)
        End Function

    End Class

End Module
