' Binds the Enterprise repeater on every Load to the table carried by PageDate, first adding any
' missing column named in Col. The public functions turn a date, a file suffix and a status code
' into display strings. PageDate must be assigned before Load runs.
Imports System.Data
Imports System.Web.UI.WebControls


Public Class TWInfoManagement_SMSSendList
    Inherits System.Web.UI.UserControl
    Protected WithEvents Enterprise As Repeater
    Dim Col() As String = {""}
    Private _PageDate As ASClass.Struct.PageDate
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return DirectCast(Me.Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return DirectCast(Me.Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property
    Public Property PageDate() As ASClass.Struct.PageDate
        Get
            PageDate = _PageDate
        End Get
        Set(ByVal value As ASClass.Struct.PageDate)
            _PageDate = value
        End Set
    End Property
    ''' <summary>
    ''' Adds only the names the table lacks, changing and returning the same table, so existing
    ''' columns and rows are kept.
    ''' </summary>
    Function ChCol(ByVal OldTable As DataTable) As DataTable
        Dim StrColName As String
        For Each StrColName In Col
            If Not OldTable.Columns.Contains(StrColName) Then
                OldTable.Columns.Add(StrColName)
            End If
        Next
        Return OldTable
    End Function
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs on postbacks too, so the repeater is rebound each request.
        Enterprise.DataSource = ChCol(_PageDate.Date_Table)
        Enterprise.DataBind()
    End Sub
    Public Function GetSuffixImg(ByVal Suffix As String, ByVal Mode As Short, ByVal Kind As Short) As String
        Dim F As New GARRAVEX.ICO.GetCreat
        Return F.GetSufImgPath(Suffix, Mode, 0, Kind, "", "16", False)
    End Function
    Public Function GetDataString(ByVal FileDate As Object) As String
        ' A DBNull value gives empty text; other values must convert through CDate or an exception
        ' is raised.
        If IsDBNull(FileDate) Then
            Return ""
        Else
            ' The date and the time are joined by a full-width space.
            Return CDate(FileDate).ToShortDateString & "　" & CDate(FileDate).ToShortTimeString
        End If
    End Function
    Public Function GetStatus(ByVal Status As Integer) As String
        Select Case Status
            Case SMSStatus.等待发送
                Return "等待发送"
            Case SMSStatus.发送失败
                Return "发送失败"
            Case SMSStatus.发送成功
                Return "发送成功"
            ' Codes outside the three SMSStatus cases display as empty text.
            Case Else
                Return ""
        End Select
    End Function

End Class
