Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.HttpContext
Imports ZaltaTro.ClTo_A
Imports ZaltaTro
Imports BraneRa

Namespace ASClass
Partial Public Class AddFile_Services

    ''' <summary>
    ''' Catalog exposes the same Cls_AddFile that the Cat_ setters and GetPre write into, so
    ''' replacing it discards any values already set.
    ''' </summary>
    Private _SerCon As New ServerCon
    Private AddFile_Cat As New ZaltaTro.ClTo_A.Cls_AddFile
    Private _UserId As Integer
    Private _UserPsw As String

    Public Property Catalog() As Cls_AddFile
        Get
            Return AddFile_Cat
        End Get
        Set(ByVal value As Cls_AddFile)
            AddFile_Cat = value
        End Set
    End Property

    Public WriteOnly Property Cat_Subject() As String
        Set(ByVal value As String)
            AddFile_Cat.Subject = value
        End Set
    End Property

    Public WriteOnly Property Cat_Suffix() As String
        Set(ByVal value As String)
            AddFile_Cat.Suffix = value
        End Set
    End Property

    ''' <summary>
    ''' CInt narrows the Long to Integer and throws OverflowException for values outside the Int32
    ''' range.
    ''' </summary>
    Public WriteOnly Property Cat_ToFolderID() As Long
        Set(ByVal value As Long)
            AddFile_Cat.ToFolderID = CInt(value)
        End Set
    End Property

    Public WriteOnly Property UserId() As Integer
        Set(ByVal value As Integer)
            _UserId = value
        End Set
    End Property

    Public WriteOnly Property UserPsw() As String
        Set(ByVal value As String)
            _UserPsw = value
        End Set
    End Property

    ''' <summary>
    ''' Copies folder defaults from the first row that GetCatalog returns for the target folder, so
    ''' ToFolderID must be set first; an empty table makes Rows(0) throw.
    ''' </summary>
    Private Sub GetPre()
        Dim dt As DataTable = GetCatalog(AddFile_Cat.ToFolderID)
        AddFile_Cat.Kind = Convert.ToInt16(dt.Rows(0)("Kind"))
        AddFile_Cat.Mode = Convert.ToInt16(dt.Rows(0)("Mode"))

        ' Empty or DBNull columns give an empty string from ToString, which leaves the existing
        ' catalog value untouched.
        If dt.Rows(0)("BGQX").ToString() <> String.Empty Then
            AddFile_Cat.BGQX = Convert.ToInt16(dt.Rows(0)("BGQX"))
        End If

        If dt.Rows(0)("QZH").ToString() <> String.Empty Then
            AddFile_Cat.QZH = dt.Rows(0)("QZH").ToString()
        End If

        If dt.Rows(0)("ArchiveNO").ToString <> String.Empty Then
            AddFile_Cat.ArchiveNO = dt.Rows(0)("ArchiveNO").ToString
        End If

        ' MjID is taken from the folder only while it is still 0, so a value the caller set
        ' earlier takes precedence.
        If AddFile_Cat.MjID = 0 Then
            AddFile_Cat.MjID = Convert.ToInt16(dt.Rows(0)("MjId"))
        End If
    End Sub
End Class
End Namespace
