' A user control that loads one year's statistics table for a chosen area and shows it in
' DataGrid1, with rows whose Suffix starts with "#" in bold. Page_Load fills a query object with
' the year, the current user's credentials and a category id from GetCID, runs it on a connection
' it closes in a Finally block, and then binds the result. Year and Area must be set before Load
' runs, because Page_Load reads them.
Imports System.Data
Imports System.Data.SqlClient
Partial Public Class TWInfoManagement_Recount_ZZQY
    Inherits System.Web.UI.UserControl
    Private _StTime As Date
    Private _EnTime As Date
    Private _Year As Integer
    Private _Area As String
    Private _OrgName As String = "mireMexTWInfoEid"
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get

    End Property
    Public Property StTime() As String
        Get
            Return Me._StTime.ToShortDateString
        End Get
        Set(ByVal Value As String)
            Try
                Me._StTime = CDate(Value)
            Catch ex As Exception
                ' If the text does not parse as a date, the start date falls back to 1990-1-1
                ' instead of failing.
                Me._StTime = CType("1990-1-1", Date)
            End Try
        End Set
    End Property
    Public Property EnTime() As String
        Get
            Return Me._EnTime.ToShortDateString
        End Get
        Set(ByVal Value As String)
            Try
                Me._EnTime = CDate(Value)
            Catch ex As Exception
                ' An end date that does not parse becomes the current date and time.
                Me._EnTime = Now
            End Try
        End Set
    End Property
    Public Property Year() As String
        Get
            Return Me._Year.ToString
        End Get
        Set(ByVal Value As String)
            Try
                Me._Year = CInt(Value)
            Catch ex As Exception
                ' A year that does not parse becomes the current year.
                Me._Year = Now.Year
            End Try
        End Set
    End Property
    Public Property Area() As String
        Get
            Return Me._Area
        End Get
        Set(ByVal Value As String)
            Me._Area = Value
        End Set
    End Property
    Function GetCID(ByVal Area As String, ByVal OrgName As String) As Long

        Dim mGS As New GARRAVEX.System.GetQuatatix_Sys
        ' The system parameter is both the parent category and the fallback result, so an Area
        ' that matches no child's Subject returns this id unchanged.
        Dim mCID As Long = CLng(mGS.GetSysPara("mireMexTWInfoEid"))
        Dim mArr() As DataRow
        Dim mCB As New GARRAVEX.Catalog.CatalogBase()
        Dim mDT As DataTable
        mDT = mCB.OpenCategory(mCID, 0, "")
        mArr = mDT.Select("Subject='" & Area & "'")
        If mArr.Length > 0 Then
            ' Only the first matching child is used when several share the same Subject.
            mCID = CLng(mArr(0).Item("Id"))
        End If
        Return mCID
    End Function
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim pTwtz As New ZaltaTro.ClTo_D.Cls_DwtzTj_TWZztz
        Dim puConn As New GARRAVEX.UserConn.UserConn
        Dim mConn As SqlClient.SqlConnection = puConn.GetSqlDBconn
        Dim pDt As DataTable
        Try
        pTwtz.NianDu = CShort(Me._Year)
        pTwtz.OperationUid = puConn.UserUID
        pTwtz.Password = puConn.UserPsw
        pTwtz.Desc1 = ""
        pTwtz.Desc2 = ""
        pTwtz.Desc3 = ""
        pTwtz.CID = Me.GetCID(Me._Area, _OrgName)
        pDt = pTwtz.DwtzTj_TWZztz(mConn)
        Finally
            ' The connection is closed even if the query throws, and in that case the exception
            ' still leaves the method before binding.
            mConn.Close()
        End Try
        Me.DataGrid1.DataSource = pDt
        Me.DataGrid1.DataBind()
    End Sub
    Function IsHuiYuan(ByVal HuiYuan As Object) As String
        If IsDBNull(HuiYuan) Then Return ""
        If HuiYuan.ToString = "0" Then Return ""
        ' Only the text "1" gives "*"; DBNull, "0" and any other value give an empty string.
        If HuiYuan.ToString = "1" Then Return "*"
        Return ""
    End Function

    Protected Sub DataGrid1_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataGrid1.ItemDataBound
        ' Header, footer and separator rows have no DataItem, so only data rows are checked.
        If e.Item.ItemType = ListItemType.Item Or _
            e.Item.ItemType = ListItemType.AlternatingItem Then
            If e.Item.DataItem("Suffix").ToString.StartsWith("#") Then
                e.Item.ControlStyle.Font.Bold = True
            End If
        End If
    End Sub
End Class
