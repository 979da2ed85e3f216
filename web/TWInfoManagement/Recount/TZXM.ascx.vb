Imports System.Data
''' <summary>
''' Written for 273's recount.aspx, which loads it (no part holds it): the investment projects (投资项目, DwtzTj_TWDqy) of the year in the region Area under the TW root mireMexTWInfoEid.
''' </summary>
Public Class TWInfoManagement_Recount_TZXM
    Inherits System.Web.UI.UserControl
    Protected WithEvents DataGrid1 As System.Web.UI.WebControls.DataGrid
    Private _StTime As Date
    Private _EnTime As Date
    Private _Year As Integer
    Private _Area As String
    Private _OrgName As String = "mireMexTWInfoEid"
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
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Rec As New ZaltaTro.ClTo_D.Cls_DwtzTj_TWDqy
        Dim user As New GARRAVEX.UserConn.UserConn
        Dim sqlx As System.Data.SqlClient.SqlConnection = user.GetSqlDBconn
        Rec.OperationUid = user.UserUID
        Rec.Password = user.UserPsw
        Rec.NianDu = CShort(_Year)
        Rec.Desc1 = ""
        Rec.Desc2 = ""
        Rec.Desc3 = ""
        Rec.CID = GetCID(_Area, _OrgName)
        Dim Dt As DataTable = Rec.DwtzTj_TWDqy(sqlx)
        sqlx.Close()
        DataGrid1.DataSource = New DataView(Dt, "", "", DataViewRowState.CurrentRows)
        DataGrid1.DataBind()
    End Sub
End Class
