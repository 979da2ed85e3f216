Imports System.Data
''' <summary>
''' What the four statistics controls written for 273's recount.aspx share (TZXM, XZTZ, TBDJ, TZDJ, which no part holds):
''' the properties 273 sets, as their siblings (074's TSTZ) read them, the region Area's folder under a TW root, and the grid.
''' </summary>
Public MustInherit Class TWInfoManagement_Recount_CountControl
    Inherits System.Web.UI.UserControl
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Protected _StTime As Date
    Protected _EnTime As Date
    Protected _Year As Integer
    Protected _Area As String
    Public Property StTime() As String
        Get
            Return _StTime.ToShortDateString
        End Get
        Set(ByVal Value As String)
            Try
                _StTime = CDate(Value)
            Catch ex As Exception
                _StTime = CDate("1990-1-1")
            End Try
        End Set
    End Property
    Public Property EnTime() As String
        Get
            Return _EnTime.ToShortDateString
        End Get
        Set(ByVal Value As String)
            Try
                _EnTime = CDate(Value)
            Catch ex As Exception
                _EnTime = Now
            End Try
        End Set
    End Property
    Public Property Year() As String
        Get
            Return _Year.ToString
        End Get
        Set(ByVal Value As String)
            Try
                _Year = CInt(Value)
            Catch ex As Exception
                _Year = Now.Year
            End Try
        End Set
    End Property
    Public Property Area() As String
        Get
            Return _Area
        End Get
        Set(ByVal Value As String)
            _Area = Value
        End Set
    End Property
    Public Function GetCID(ByVal Area As String, ByVal OrgName As String) As Long
        Dim Sys As New GARRAVEX.System.GetQuatatix_Sys
        Dim RootId As Long = CLng(Sys.GetSysPara(OrgName))
        Dim Dt As DataTable = New GARRAVEX.Catalog.CatalogBase().OpenCategory(RootId, 0, "")
        Dim Drs As DataRow() = Dt.Select("Subject='" & Replace(Area & "", "'", "''") & "'")
        If Drs.Length > 0 Then RootId = CLng(Drs(0)("Id"))
        Return RootId
    End Function
    Protected Sub Bind(ByVal Dt As DataTable)
        DataGrid1.DataSource = New DataView(Dt, "", "", DataViewRowState.CurrentRows)
        DataGrid1.DataBind()
    End Sub
End Class
