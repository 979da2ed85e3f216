' Builds two summary tables in a user control, one for the LPurpose data and one for the LEffect
' data, each row showing a name, a percentage bar and a count. On load, each data set is fetched
' through its query object, its Quantity column is summed, and each row is rendered against that
' sum. The resulting HTML is appended to one of two table bodies. The class also exposes a
' start/end time pair and LPE_Data, which runs a separate date-bounded query.
Imports ZaltaTro.ClTo_G
Imports System.Data.SqlClient
Imports System.Web.UI

Public Class MisFrame_LPEtotal_All
    Inherits System.Web.UI.UserControl

    Protected WithEvents DmTbody As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents XgTbody As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    ''' <summary>
    ''' 临时时间
    ''' </summary>
    Private _StarTime As DateTime = Now.AddYears(-10)
    ''' <summary>
    ''' The start time defaults to ten years before the control is created and the end time to the
    ''' moment of creation; both are readable and settable through StarTime and EndTime.
    ''' </summary>
    Private _EndTime As DateTime = Now

    ''' <summary>
    ''' Each total is computed before any row is rendered, so every row's percentage is its share of
    ''' its own table's total.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Dv As DataView = GetLPurpose()
        Dim DvCountint As Integer = DvCount(Dv)
        For Each drv As DataRowView In Dv
            DmTbody.InnerHtml &= Trstring(drv, DvCountint, "LPurpose")
        Next
        Dim DvLEffect As DataView = GetLEffect()
        Dim DvLEffectCount As Integer = DvCount(DvLEffect)
        For Each drv1 As DataRowView In DvLEffect
            XgTbody.InnerHtml &= Trstring(drv1, DvLEffectCount, "LEffect")
        Next
    End Sub

    ''' <summary>
    ''' An empty view returns 0, which Trstring turns into 0% for every row.
    ''' </summary>
    Public Function DvCount(ByVal Dv As DataView) As Integer
        Dim CountINt As Integer = 0
        For Each DRV As DataRowView In Dv
            CountINt += CInt(DRV("Quantity"))
        Next
        Return CountINt
    End Function

    ''' <summary>
    ''' The query object gets the connection and the user id and password from UserConn, and the
    ''' connection is closed once the table is returned. The table's DefaultView is returned with no
    ''' filter or sort applied.
    ''' </summary>
    Protected Function GetLPurpose() As DataView
        Dim GetLPurposeCls As New Cls_GetLPurpose
        Dim DefaultDbConn As New GARRAVEX.UserConn.UserConn
        Dim myConnection As New SqlConnection
        myConnection = DefaultDbConn.GetSqlDBconn
        GetLPurposeCls.OperationUid = DefaultDbConn.UserUID
        GetLPurposeCls.Password = DefaultDbConn.UserPsw
        Dim Dvdt As DataTable = GetLPurposeCls.GetLPurpose(myConnection)
        myConnection.Close()
        Dim dv As DataView = Dvdt.DefaultView
        Return dv
    End Function
    ''' <summary>
    ''' Uses the same connection and credential pattern as GetLPurpose, but with the LEffect query
    ''' object.
    ''' </summary>
    Protected Function GetLEffect() As DataView
        Dim GetLEffectCls As New Cls_GetLEffect
        Dim DefaultDbConn As New GARRAVEX.UserConn.UserConn
        Dim myConnection As New SqlConnection
        myConnection = DefaultDbConn.GetSqlDBconn
        GetLEffectCls.OperationUid = DefaultDbConn.UserUID
        GetLEffectCls.Password = DefaultDbConn.UserPsw
        Dim Dvdt As DataTable = GetLEffectCls.GetLEffect(myConnection)
        myConnection.Close()
        Dim dv As DataView = Dvdt.DefaultView
        Return dv
    End Function

    ''' <summary>
    ''' 生成TR
    ''' </summary>
    Public Function Trstring(ByVal Dr As DataRowView, ByVal Count As Integer, ByVal DtName As String) As String
        ' IIf evaluates both branches, so the division always runs, and CInt rounds half to even.
        ' For example, Quantity 3 of a total of 8 gives 37.5, which becomes 38.
        Dim Percent As Integer = CInt(IIf(Count = 0 Or CInt(Dr("Quantity")) = 0, 0, CInt(Dr("Quantity")) / Count * 100))
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine("<tr>")
        sb.AppendLine("<td align=""center"" >")
        sb.AppendLine("<img src=""images/indexin_30.jpg"" >")
        sb.AppendLine("</td>")
        sb.AppendLine("<td>")
        ' DtName chooses the name column; any value other than these two leaves the name cell
        ' empty.
        If DtName = "LEffect" Then
            sb.AppendLine(CStr(Dr("LEName")))
        End If
        If DtName = "LPurpose" Then
            sb.AppendLine(CStr(Dr("LPName")))
        End If
        sb.AppendLine("</td>")
        sb.AppendLine("<td>")
        sb.AppendLine(Barstring(Percent))
        sb.AppendLine("</td>")
        sb.AppendLine("<td >")
        ' Renders the raw quantity followed by the percentage, for example 3(38%).
        sb.AppendLine(CStr(Dr("Quantity") & "(" & Percent & "%)"))
        sb.AppendLine("</td>")
        sb.AppendLine("</tr>")
        Return sb.ToString
    End Function
    Public Function Barstring(ByVal ps As Integer) As String
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine("<div style=""border: #AAAAAA 1px solid; height:15px; width:100%; background-color:#ffffff;overflow:hidden; text-align:left;"">")
        ' The inner div's width is ps percent of the fixed 15px-high outer box, and the outer
        ' box's overflow:hidden clips anything wider.
        sb.AppendLine("<div style=""background:url(Images/pBar-4.gif) repeat-x; width:" & ps & "%; height:15px;""></div>")
        sb.AppendLine("</div>")
        Return sb.ToString
    End Function
    Public Property StarTime() As DateTime
        Get
            Return _StarTime
        End Get
        Set(ByVal value As DateTime)
            _StarTime = value
        End Set
    End Property
    Public Property EndTime() As DateTime
        Get
            Return _EndTime
        End Get
        Set(ByVal value As DateTime)
            _EndTime = value
        End Set
    End Property
    ''' <summary>
    ''' Uses the dates passed in as arguments, not the StarTime and EndTime properties. The
    ''' connection is closed after the query returns.
    ''' </summary>
    Public Function LPE_Data(ByVal fStarTime As DateTime, ByVal fEndTime As DateTime) As DataTable
        Dim mDBConn As New GARRAVEX.UserConn.UserConn
        Dim GetLPETotalClss As New Cls_GetLPETotal
        Dim myConnection As SqlConnection = mDBConn.GetSqlDBconn
        GetLPETotalClss.OperationUid = mDBConn.UserUID
        GetLPETotalClss.Password = mDBConn.UserPsw
        GetLPETotalClss.StartTime = fStarTime
        GetLPETotalClss.EndTime = fEndTime
        Dim retDt As DataTable = GetLPETotalClss.GetLPETotal(myConnection)
        myConnection.Close()
        Return retDt
    End Function
End Class
