''' <summary>
''' Shows a yearly summary table for one area in a DataGrid. On load, Page_Load copies the year and
''' the current user's credentials into a query object, resolves the area to a catalog category id
''' through GetCID, runs the query on a SQL connection and binds the result. Year and Area must be
''' set before the Load event. GetSeqName turns a band number into the label for that row.
''' </summary>
Public Class TWInfoManagement_Recount_TSTZ
    Inherits System.Web.UI.UserControl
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
            ' Assigning the string converts it to Date, and a failed conversion falls back to
            ' 1990-1-1 instead of raising.
            Try
                _StTime = Value
            Catch ex As Exception
                _StTime = "1990-1-1"
            End Try
        End Set
    End Property
    Public Property EnTime() As String
        Get
            Return _EnTime.ToShortDateString
        End Get
        Set(ByVal Value As String)
            Try
                _EnTime = Value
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
            ' A non-numeric value such as "abc" makes the conversion fail, so the current year is
            ' stored.
            Try
                _Year = Value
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
        Dim RootId As Long
        Dim dwtzb As GARRAVEX.Catalog.CatalogBase
        ' The root category id comes from the system parameter named by _OrgName.
        RootId = CLng(Sys.GetSysPara(_OrgName))
        dwtzb = New GARRAVEX.Catalog.CatalogBase
        Dim Dt As DataTable = dwtzb.OpenCategory(RootId, 0, "")
        ' Single quotes are doubled so the filter stays valid, e.g. O'Hara becomes O''Hara. If no
        ' child matches, the root id is returned.
        Dim Drs As DataRow() = Dt.Select("Subject='" & Replace(Area, "'", "''") & "'")
        If Drs.Length > 0 Then
            RootId = Drs(0)("Id")
        End If
        Return RootId
    End Function
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Rec As New ZaltaTro.ClTo_D.Cls_DwtzTj_TWtztjb
        Dim user As New GARRAVEX.UserConn.UserConn
        Dim sqlx As System.Data.SqlClient.SqlConnection = user.GetSqlDBconn
        Dim Dt As DataTable
        Try
        Rec.NianDu = Me.Year
        Rec.OperationUid = user.UserUID
        Rec.Password = user.UserPsw
        Rec.Desc1 = ""
        Rec.Desc2 = ""
        Rec.Desc3 = ""
        Rec.CID = GetCID(_Area, _OrgName)
        Dt = Rec.DwtzTj_TWtztjb(sqlx)
        Finally
            ' The connection is closed even when the query throws.
            sqlx.Close()
        End Try
        Dim dView As New DataView(Dt, "", "", DataViewRowState.CurrentRows)

        '将视图与DataGrid绑定
        DataGrid1.DataSource = dView
        DataGrid1.DataBind()
    End Sub
    Public Function GetSeqName(ByVal seq As Integer) As String
        ' Values 1 to 4 are amount bands, 5 is the total row, and any other value gives an empty
        ' label.
        Select Case seq
            Case 1
                Return "1000万以下"
            Case 2
                Return "1000万-5000万"
            Case 3
                Return "5000万-1亿"
            Case 4
                Return "1亿以上"
            Case 5
                Return "合计"
            Case Else
                Return ""
        End Select
    End Function
End Class
