' Wraps one database call. BorrowOff passes the connection and the name "BorrowOff" to the
' inherited cmmStar, and cmmStar must run first because the next lines add to the inherited
' cmmdata. It then adds the borrow ID and the description as parameters and hands off to the
' inherited cmmEnd.
Imports System.Data
Imports System.Data.SqlClient

Public Module ClTo_B
    Public Class Cls_BorrowOff
        Inherits ClsAcNec
        '------------------------------------------定义变量------------------------------------------
        Private m_iBorrowID As Integer
        Private m_sDescription As String
        '------------------------------------------属性定义------------------------------------------
        '属性定义
        Public Property BorrowID() As Integer
            Get
                BorrowID = m_iBorrowID
            End Get
            Set(ByVal Value As Integer)
                m_iBorrowID = Value
            End Set
        End Property
        '属性定义
        Public Property Description() As String
            Get
                Description = m_sDescription
            End Get
            Set(ByVal Value As String)
                m_sDescription = Value
            End Set
        End Property
        '------------------------------------------改写方法------------------------------------------
        '过程原型
        Public Function BorrowOff(ByRef cnndata As SqlConnection) As Integer

            cmmStar(cnndata, "BorrowOff") '调用实例化

            With cmmdata.Parameters
                .Add("@BorrowID", SqlDbType.VarChar).Value = m_iBorrowID
                .Add("@Description", SqlDbType.VarChar).Value = m_sDescription
            End With

            ' BorrowOff passes its own return variable to cmmEnd along with 1 and 0. No other line
            ' assigns the result, so the Integer returned depends entirely on that call.
            cmmEnd(BorrowOff, 1, 0)
        End Function
    End Class

End Module
