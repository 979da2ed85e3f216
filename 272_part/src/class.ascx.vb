' Binds the Enterprise repeater to the table held in PageDate, after making sure that table has
' the 台商姓名 column. Page_Load runs on the control's Load event, so PageDate must be assigned before
' then. GetSuffixImg and GetString are public helpers that return an icon path for a suffix and
' blank out text for category or folder suffixes.
Imports DSO

Public Class TWInfoManagement_CatalogList_Dw
    Inherits System.Web.UI.UserControl

    Protected WithEvents Enterprise As System.Web.UI.WebControls.Repeater
    ''' <summary>
    ''' Each name listed here is added by ChCol as an empty column if the table lacks it.
    ''' </summary>
    Private Col() As String = New String(0) {"台商姓名"}
    Private _PageDate As ASClass.Struct.PageDate

    ''' <summary>
    ''' 默认个性化数据实例获取
    ''' </summary>
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
    ''' <summary>
    ''' 全局定义
    ''' </summary>
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property


    ''' <summary>
    ''' 页面参数属性
    ''' </summary>
    Public Property PageDate() As ASClass.Struct.PageDate
        Get
            Return _PageDate
        End Get
        Set(ByVal Value As ASClass.Struct.PageDate)
            _PageDate = Value
        End Set
    End Property

    ''' <summary>
    ''' 添加用户控件的自定义列
    ''' </summary>
    ''' <param name="OldTable">旧表</param>
    ''' <returns>新表</returns>
    Public Function ChCol(ByVal OldTable As DataTable) As DataTable
        For Each str As String In Col
            ' The Contains check stops a duplicate-name error when the same table is bound again,
            ' and the column is added to the caller's own table.
            If Not OldTable.Columns.Contains(str) Then OldTable.Columns.Add(str)
        Next
        Return OldTable
    End Function

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Enterprise.DataSource = ChCol(CType(_PageDate.Date_Table, DataTable))
        Enterprise.DataBind()
    End Sub

    Public Function GetSuffixImg(ByVal Suffix As String, ByVal Mode As Short, ByVal Kind As Short) As String
        Dim gc As New GARRAVEX.ICO.GetCreat()
        Return gc.GetSufImgPath(Suffix, Mode, 0, Kind, "", "16", False)
    End Function
    Public Function GetString(ByVal Suffix As String, ByVal Str As String) As String
        ' ToUpper makes the match case-insensitive, so "#folder" also returns "".
        If (Suffix.ToUpper = "#CATEGORY" Or Suffix.ToUpper = "#FOLDER") Then
            Return ""
        Else
            Return Str
        End If
    End Function


End Class
