' Sends one attachment description through "AddMail_Attach": a batch, subject, suffix, file date
' and size. The DataTable result comes from passing the return variable to cmmEnd.
Partial Public Module ClTo_A
    Public Class Cls_AddMail_Attach : Inherits ClToMod.ClsAcNec
        ' AddMail_Attach
        Private m_iBatch As Short
        Private m_sSubject As String
        Private m_sSuffix As String
        Private m_iSize As Integer
        ''' <summary>
        ''' FileDate is a Date that is formatted to text only when the method runs, so the value set
        ''' last before the call is the one sent.
        ''' </summary>
        Private m_dFileDate As Date
        '----------------------------------------------------------------------
        Public Property Batch() As Short
            Get
                Return m_iBatch
            End Get
            Set(ByVal Value As Short)
                m_iBatch = Value
            End Set
        End Property
        Public Property Subject() As String
            Get
                Return m_sSubject
            End Get
            Set(ByVal Value As String)
                m_sSubject = Value
            End Set
        End Property
        Public Property Suffix() As String
            Get
                Return m_sSuffix
            End Get
            Set(ByVal Value As String)
                m_sSuffix = Value
            End Set
        End Property
        Public Property FileDate() As Date
            Get
                Return m_dFileDate
            End Get
            Set(ByVal Value As Date)
                m_dFileDate = Value
            End Set
        End Property
        Public Property Size() As Integer
            Get
                Return m_iSize
            End Get
            Set(ByVal Value As Integer)
                m_iSize = Value
            End Set
        End Property
        Public Function AddMail_Attach(ByRef cnndata As Data.SqlClient.SqlConnection) As Data.DataTable
            cmmStar(cnndata, "AddMail_Attach")
            With cmmdata.Parameters
                .Add("@Batch", SqlDbType.SmallInt).Value = m_iBatch
                .Add("@Subject", SqlDbType.VarChar).Value = m_sSubject
                .Add("@Suffix", SqlDbType.VarChar).Value = m_sSuffix
                ' The date is sent in the sortable ISO 8601 form, so the text does not vary with
                ' regional settings. An unset FileDate sends the date for year 1.
                .Add("@FileDate", SqlDbType.VarChar).Value = m_dFileDate.ToString("s", System.Globalization.CultureInfo.InvariantCulture)
                ' Size is an Integer that goes out as Int, with no zero substitution.
                .Add("@Size", SqlDbType.Int).Value = m_iSize
            End With
            ' No other line assigns the result besides this call, which passes 1 and 0.
            cmmEnd(AddMail_Attach, 1, 0)
        End Function
    End Class
End Module
