' Loads a statistics table into the public Dt for a date range and an area, set through string
' properties before the control's Load event. Date and year setters fall back to defaults on
' unparsable input. On Load, GetCID turns the area name into a category id, looking it up among
' the categories under a root id read from a system parameter. The id, dates and connection
' credentials then feed the Cls_TW_TsajTjb query.
Imports System.Data
Partial Class TWInfoManagement_Recount_TSAJ
    Inherits System.Web.UI.UserControl
    Private _StTime As Date, _EnTime As Date, _Year As Integer, _Area As String
    Private _OrgName As String = "mireMexTWInfoTid"
    Public Dt As DataTable

    Public Property StTime() As String
        Get
            Return _StTime.ToShortDateString()
        End Get
        Set(ByVal value As String)
            Try
                ' An unparsable start date falls back to a fixed early date, so the range stays
                ' open at its start.
                _StTime = CDate(value)
            Catch ex As Exception
                _StTime = CDate("1990-1-1")
            End Try
        End Set
    End Property
    Public Property EnTime() As String
        Get
            Return _EnTime.ToShortDateString()
        End Get
        Set(ByVal value As String)
            Try
                _EnTime = CDate(value)
            Catch ex As Exception
                ' An unparsable end date becomes the current moment.
                _EnTime = Now()
            End Try
        End Set
    End Property
    Public Property Year() As String
        Get
            Return _Year.ToString
        End Get
        Set(ByVal value As String)
            Try
                _Year = CInt(value)
            Catch ex As Exception
                ' A non-integer year falls back to the current year.
                _Year = Now.Year
            End Try
        End Set
    End Property
    Public Property Area() As String
        Get
            Return _Area
        End Get
        Set(ByVal value As String)
            _Area = value
        End Set
    End Property

    ''' <summary>
    ''' 传区域名称，给目前区域的ID
    ''' </summary>
    Public Function GetCID(ByVal Area As String, ByVal OrgName As String) As Long
        Dim pid As Long
        Dim GetSysInfo As New GARRAVEX.System.GetQuatatix_Sys()
        pid = GetSysInfo.GetSysPara(_OrgName)
        Dim GARRAVEX As New GARRAVEX.Catalog.CatalogBase()
        Dim dtCata As DataTable = GARRAVEX.OpenCategory(pid, 0, "")
        ' Quotes are doubled for the filter expression, so an area like a'b is matched as 'a''b'.
        Dim dr() As DataRow = dtCata.Select("Subject='" & Replace(Area, "'", "''") & "'")
        ' With no matching subject, the root id itself is returned.
        If dr.Length > 0 Then pid = dr(0).Item("Id")
        GetCID = pid
    End Function

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim DtAc As New ZaltaTro.ClTo_T.Cls_TW_TsajTjb()
        Dim DtConn As New GARRAVEX.UserConn.UserConn()
        Dim Connect As SqlClient.SqlConnection = DtConn.GetSqlDBconn()
        Try
        DtAc.OperationUid = DtConn.UserUID
        DtAc.Password = DtConn.UserPsw

        DtAc.DateFrom = _StTime
        DtAc.DateTo = _EnTime
        DtAc.Desc1 = ""
        DtAc.Desc2 = ""
        DtAc.Desc3 = ""
        DtAc.CID = GetCID(_Area, _OrgName)
        Dt = DtAc.TW_TsajTjb(Connect)
        Finally
            ' Runs even when the query throws, so the connection is released.
            Connect.Close()
        End Try
        Dim table As New DataView(Dt, "", "", DataViewRowState.CurrentRows)
    End Sub
End Class
