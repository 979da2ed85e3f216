Imports System.Web

Namespace UpLoad_IHttpModule
    ''' <summary>
    ''' Tracks one upload. The content length, upload ID and start time are fixed at construction.
    ''' Bytes read and state change later through the two setters, which lock the instance. The
    ''' property getters read the fields without taking that lock.
    ''' </summary>
    Public Class Progress
        Private m_contentLength As Long = 0
        ''' <summary>
        ''' Holds 0 until the first SetBytesRead call. Compared with ContentLength it gives the
        ''' share done, e.g. 250 of 1000 is 25%.
        ''' </summary>
        Private m_bytesRead As Long
        ''' <summary>
        ''' Set from DateTime.Now, which is local time, when the object is built, so elapsed time is
        ''' counted from construction and not from the first byte.
        ''' </summary>
        Private m_start As DateTime
        Private m_uploadId As String = ""
        ''' <summary>
        ''' Until SetState is called, this holds UploadState's zero value.
        ''' </summary>
        Private m_state As UploadState
        Public Sub New(ByVal contentLength As Long, ByVal uploadId As String)
            m_contentLength = contentLength
            m_start = DateTime.Now
            m_uploadId = uploadId
        End Sub
        ''' <summary>
        ''' Replaces the stored count instead of adding to it, so the caller passes the running
        ''' total, not the size of the latest chunk.
        ''' </summary>
        Public Sub SetBytesRead(ByVal bytesRead As Long)
            ' Locking on Me makes concurrent writers wait for each other. Other code that locks
            ' the same Progress object contends for the same lock.
            SyncLock Me
                Me.m_bytesRead = bytesRead
            End SyncLock
        End Sub
        Public Sub SetState(ByVal state As UploadState)
            SyncLock Me
                Me.m_state = state
            End SyncLock
        End Sub
        Public ReadOnly Property ContentLength() As Long
            Get
                Return m_contentLength
            End Get
        End Property
        Public ReadOnly Property BytesRead() As Long
            Get
                Return m_bytesRead
            End Get
        End Property
        Public ReadOnly Property State() As UploadState
            Get
                Return m_state
            End Get
        End Property
        Public ReadOnly Property Start() As DateTime
            Get
                Return m_start
            End Get
        End Property
        ''' <summary>
        ''' Private, so only code inside Progress can read the upload ID.
        ''' </summary>
        Private ReadOnly Property UploadId() As String
            Get
                Return m_uploadId
            End Get
        End Property
    End Class
End Namespace


Namespace ASClass.Struct
''' <summary>
''' Holds no search values of its own. Each property reads or writes an ASP.NET session key prefixed
''' "Old_", so every copy of this structure within one session sees the same values. It needs
''' HttpContext.Current with session state available. Without it, the .Session access fails with a
''' NullReferenceException.
''' </summary>
Public Structure SearchValue
    Private One As String
    Public Property SearchType() As String
        Get
            ' When the key is absent, Convert.ToString of Nothing returns an empty string, so an
            ' unset value reads as "".
            Return Convert.ToString(HttpContext.Current.Session("Old_SearchType"))
        End Get
        Set(ByVal Value As String)
            HttpContext.Current.Session("Old_SearchType") = Value
        End Set
    End Property
    Public Property CID() As Long
        Get
            ' CLng of Nothing gives 0, so CID reads as 0 before anything is stored. A stored
            ' non-numeric value would throw instead.
            Return CLng(HttpContext.Current.Session("Old_CID"))
        End Get
        Set(ByVal Value As Long)
            HttpContext.Current.Session("Old_CID") = Value
        End Set
    End Property
    Public Property SearKey() As String
        Get
            Return Convert.ToString(HttpContext.Current.Session("Old_SearKey"))
        End Get
        Set(ByVal Value As String)
            HttpContext.Current.Session("Old_SearKey") = Value
        End Set
    End Property
    Public Property OnlyArchive() As Boolean
        Get
            ' CBool of Nothing gives False, so each Boolean flag here and below reads False until
            ' it is set.
            Return CBool(HttpContext.Current.Session("Old_OnlyArchive"))
        End Get
        Set(ByVal Value As Boolean)
            HttpContext.Current.Session("Old_OnlyArchive") = Value
        End Set
    End Property
    Public Property OnlyNOArchive() As Boolean
        Get
            Return CBool(HttpContext.Current.Session("Old_OnlyNOArchive"))
        End Get
        Set(ByVal Value As Boolean)
            HttpContext.Current.Session("Old_OnlyNOArchive") = Value
        End Set
    End Property
    Public Property OtherField() As Boolean
        Get
            Return CBool(HttpContext.Current.Session("Old_OtherField"))
        End Get
        Set(ByVal Value As Boolean)
            HttpContext.Current.Session("Old_OtherField") = Value
        End Set
    End Property
    Public Property CateGory() As Boolean
        Get
            Return CBool(HttpContext.Current.Session("Old_CateGory"))
        End Get
        Set(ByVal Value As Boolean)
            HttpContext.Current.Session("Old_CateGory") = Value
        End Set
    End Property
    Public Property Entry() As Boolean
        Get
            Return CBool(HttpContext.Current.Session("Old_Entry"))
        End Get
        Set(ByVal Value As Boolean)
            HttpContext.Current.Session("Old_Entry") = Value
        End Set
    End Property
    Public Property FullText() As Boolean
        Get
            Return CBool(HttpContext.Current.Session("Old_FullText"))
        End Get
        Set(ByVal Value As Boolean)
            HttpContext.Current.Session("Old_FullText") = Value
        End Set
    End Property
    Public Property T1() As String
        Get
            ' Like the other string properties, this reads as an empty string when its session key
            ' is unset.
            Return Convert.ToString(HttpContext.Current.Session("Old_T1"))
        End Get
        Set(ByVal Value As String)
            HttpContext.Current.Session("Old_T1") = Value
        End Set
    End Property
    Public Property T2() As String
        Get
            Return Convert.ToString(HttpContext.Current.Session("Old_T2"))
        End Get
        Set(ByVal Value As String)
            HttpContext.Current.Session("Old_T2") = Value
        End Set
    End Property

End Structure

End Namespace
