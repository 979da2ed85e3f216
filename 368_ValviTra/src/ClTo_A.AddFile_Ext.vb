' Sends a subject, suffix, size and file date through "AddFile_Ext". The DataTable result is
' whatever cmmEnd leaves in the return variable.
Partial Public Module ClTo_A
    Public Class Cls_AddFile_Ext : Inherits ClToMod.ClsAcNec
        'AddFile_Ext
        Private m_sSubject As String
        Private m_sSuffix As String
        ''' <summary>
        ''' Size is stored as a Double behind an Integer property. The setter widens exactly, and
        ''' the getter's CInt gives back the same whole number, so the field never holds a fraction
        ''' through this class.
        ''' </summary>
        Private m_iSize As Double
        Private m_dFileDate As String

        Public Property Subject() As String
            Get
                Return m_sSubject
            End Get
            Set(ByVal myv As String)
                m_sSubject = myv
            End Set
        End Property
        Public Property Suffix() As String
            Get
                Return m_sSuffix
            End Get
            Set(ByVal myv As String)
                m_sSuffix = myv
            End Set
        End Property
        Public Property FileDate() As String
            Get
                Return m_dFileDate
            End Get
            Set(ByVal myv As String)
                m_dFileDate = myv
            End Set
        End Property
        Public Property Size() As Integer
            Get
                Return CInt(m_iSize)
            End Get
            Set(ByVal Value As Integer)
                m_iSize = Value
            End Set
        End Property
        Public Function AddFile_Ext(ByRef cnndata As Data.SqlClient.SqlConnection) As Data.DataTable
            cmmStar(cnndata, "AddFile_Ext")
            With cmmdata.Parameters
                ' The Double goes into an Int parameter. It only ever holds whole numbers set
                ' through Size, so the value sent equals the Integer the caller set.
                .Add("@Size", SqlDbType.Int).Value = m_iSize
                .Add("@Subject", SqlDbType.VarChar).Value = m_sSubject
                .Add("@Suffix", SqlDbType.VarChar).Value = m_sSuffix
                .Add("@FileDate", SqlDbType.VarChar).Value = m_dFileDate
            End With
            cmmEnd(AddFile_Ext, 1, 3)
        End Function
    End Class
End Module
