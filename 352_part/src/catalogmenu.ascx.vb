' Renders a category navigation block as HTML into the Html label: a title, an "up one level"
' link, and a paged list of the category's entries whose Suffix starts with '#'. On first load,
' Page_Load takes the category id from the MID or CID query value and calls GetaCatData.
' GetaCatData loads the category and its entries, filters and pages them, and hands the page to
' GetData, which builds the rows and a pager. When a category has no such entries, GetaCatData
' calls itself on the parent, so the block shows the nearest ancestor that has some, or nothing at
' the top. Subjects, tags and links are encoded through EncodeHtml, while the public style and
' image fields are written as given.
Imports System
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports ASClass

Public Class Web_Control_CatalogMenu
    Inherits System.Web.UI.UserControl

    Protected WithEvents Html As Label

    ''' <summary>
    ''' These public fields can be set as attributes on the control's tag; ImgSrc, TitleStyle and
    ''' RowStyle go into the markup unchanged.
    ''' </summary>
    Public ImgSrc As String = "Images/arrow1.gif"
    ''' <summary>
    ''' A subject longer than this many characters is cut and followed by an ellipsis in the list.
    ''' </summary>
    Public SubjectLen As Integer = 100
    Public DateOpen As Boolean = False
    Public TagOpen As Boolean = False
    Public TitleStyle As String = ""
    Public RowStyle As String = ""

    Protected Shadows ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return Context.Profile
        End Get
    End Property

    Protected Shadows ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return Context.ApplicationInstance
        End Get
    End Property


    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            ' Stays "0" when neither query value is present, which leaves the label empty; MID
            ' wins over CID when both are given.
            Dim pid As String = 0
            If Request.QueryString("MID") <> "" Then
                pid = Request.QueryString("MID")
            ElseIf Request.QueryString("CID") <> "" Then
                pid = Request.QueryString("CID")
            End If

            If pid = 0 Then
                Html.Text = ""
            Else
                Html.Text = GetaCatData(pid)
            End If

        End If
    End Sub

    Function GetaCatData(ByVal CID As Long) As String
        Dim returnText, Link, UrlStr As String
        ' Path of the current URL without its query string, so links built from it carry only the
        ' new CID and drop the old parameters.
        Dim intUrl As Integer = HttpContext.Current.Request.RawUrl.IndexOf("?")
        If intUrl = -1 Then
            intUrl = HttpContext.Current.Request.RawUrl.Length()
        End If
        UrlStr = HttpContext.Current.Request.RawUrl.Substring(0, intUrl)
        Dim restable As DataTable
        Dim getcatalog As New ASClass.GetCatalog()
        restable = getcatalog.GetCatalogOne(CID)
        ' A null parent id counts as 0, meaning the category is at the top: its up link goes to
        ' Default.ashx and no parent fallback is tried.
        Dim id As Long = IIf(IsDBNull(restable.Rows(0)("PId")), 0, restable.Rows(0)("PId"))

        If id <> 0 Then
            Link = UrlStr & "?CID=" & id
        Else
            Link = "Default.ashx"
        End If

        returnText = "<Div style='" & TitleStyle & "'>" & EncodeHtml(restable.Rows(0)("Subject").ToString()) & " </div>"
        returnText += "<div align='right' style='" & RowStyle & "'><A HREF='" & EncodeHtml(Link) & "' TARGET=_self title='" & EncodeHtml(restable.Rows(0)("Subject").ToString()) & "' >上一级</a></div>"

        '获取文章列表
        Dim t4 As DataTable
        Dim GP3 As New ASClass.GetPageData
        Dim GP4 As ASClass.GetPageData
        Dim MpageData As ASClass.Struct.PageDate
        Dim sDataIndex() As DataRow
        restable = Nothing
        MpageData = GP3.Get_PageData(CID, 999, 0)
        restable = MpageData.Date_Table.Table

        If restable.Rows.Count > 0 Then
            ' Only entries whose Suffix begins with '#' are listed; they are copied into a clone
            ' so the pager below works on the filtered set only.
            sDataIndex = restable.Select("Suffix like '#*'")

            t4 = restable.Clone
            For i As Integer = 0 To sDataIndex.Length - 1
                t4.Rows.Add(sDataIndex(i).ItemArray)
            Next
            GP4 = New ASClass.GetPageData
            Dim MPageId As Integer
            ' No MPageId in the query means the first page; QueryString lookups ignore case, so
            ' the pager's "MpageId" links are read here.
            MPageId = IIf(Request.QueryString("MPageId") = "", 0, CInt(Request.QueryString("MPageId")))
            MpageData = GP4.Get_PageData(t4, 10, MPageId)

            If sDataIndex.Length > 0 Then  '有数据
                returnText += GetData(MpageData)
            Else
                ' With no listed entries, the whole result, title included, is replaced by the
                ' parent's block, recursing upward until a level has entries or the top is
                ' reached.
                If id <> 0 Then
                    returnText = GetaCatData(id)
                Else
                    returnText = ""
                End If
            End If
        Else
            If id <> 0 Then
                returnText = GetaCatData(id)
            Else
                returnText = ""
            End If
        End If

        Return returnText

    End Function

    Function GetData(ByVal MpageData As ASClass.Struct.PageDate) As String
        Dim returnText As String = ""
        Dim startNo, i As Integer
        Dim restable As DataTable = MpageData.Date_Table.table
        Dim Link, Subject, UrlStr, TagLink As String

        Dim Row_Str As String
        Dim DateText As String
        Dim intUrl As Integer = HttpContext.Current.Request.RawUrl.IndexOf("?")
        If intUrl = -1 Then
            intUrl = HttpContext.Current.Request.RawUrl.Length()
        End If
        UrlStr = HttpContext.Current.Request.RawUrl.Substring(0, intUrl)
        startNo = 0

        For i = 0 To restable.Rows.Count - 1
            Row_Str = String.Empty
            Subject = restable.Rows(i)("Subject").ToString()
            ' Every row needs a FileDate that CDate can convert, even when DateOpen is false,
            ' since the date text is built for each row.
            DateText = "(" & CDate(restable.Rows(i)("FileDate")).ToShortDateString() & ")"
            TagLink = "(" & EncodeHtml(restable.Rows(i)("Tag").ToString()) & ")"
            Row_Str = "<img src='" & ImgSrc & "'>&nbsp;"

            If Subject.Length > SubjectLen Then
                ' Encoding happens before the ellipsis is added so "&nbsp;" stays an entity; e.g.
                ' with SubjectLen 100, a 120-character subject shows its first 100 characters,
                ' while the title attribute keeps the full text.
                Subject = EncodeHtml(Subject.Substring(0, SubjectLen)) & "...&nbsp;"
            Else
                Subject = EncodeHtml(Subject)
            End If

            Link = UrlStr & "?CID=" & restable.Rows(i)("Id").ToString()
            Subject = "<A HREF='" & EncodeHtml(Link) & "' TARGET=_self title='" & EncodeHtml(restable.Rows(i)("Subject").ToString()) & "'>" & Subject & "</a>"

            Row_Str &= Subject
            If DateOpen Then
                Row_Str &= "&nbsp;" & DateText
            End If

            If TagOpen Then
                Row_Str &= "&nbsp;" & TagLink
            End If

            returnText += "<div  style='" & RowStyle & "'>&nbsp;" & Row_Str & "</div>"

        Next

        ' The pager appears only above 10 entries, matching the page size of 10 used in
        ' GetaCatData.
        If MpageData.DataCount > 10 Then
            Dim GetAllow As New ASClass.SetAllow
            Dim Str As String = GetAllow.SetAllowCustomPaging(MpageData.PageCount, MpageData.PageIndex, "MpageId")
            returnText += "<div height='20' style='" & RowStyle & "' align='right'>&nbsp;" & Str & "</div>"
        End If
        Return returnText
    End Function

    Private Shared Function EncodeHtml(ByVal value As String) As String
        If value Is Nothing Then
            Return String.Empty
        End If
        ' Apostrophes are escaped too because the markup built here quotes attribute values with
        ' single quotes.
        Return HttpUtility.HtmlEncode(value).Replace("'", "&#39;")
    End Function

End Class
