' Renders a list of news items as an HTML table into a label when the page first loads. Rows come
' from a DataTable assigned by the host page or, when none is set, from ASClass.GetCatalog's
' GetCatalogList for CatalogID and NewCount. The public string fields set the row count, subject
' truncation, optional date and tag columns, link target and cell style, and must be set before
' Load runs.
Imports System.Data
Imports System.Data.SQLClient
Public Class Web_Control_TextNews
    Inherits System.Web.UI.UserControl
    Protected WithEvents HtmlTable As System.Web.UI.WebControls.Label

    Public CatalogID As String = "0"
    ''' <summary>
    ''' A value of -1 renders every row; the field is overwritten during rendering with the row
    ''' count actually shown.
    ''' </summary>
    Public NewCount As String = "5"
    Public ImgSrc As String = "../Skin/Image/arrow1.gif"
    Public SubjectLen As String = "100"
    ''' <summary>
    ''' DateOpen and TagOpen are converted to Boolean, so they must hold text such as "True" or
    ''' "False" or the conversion throws.
    ''' </summary>
    Public DateOpen As String = "False"
    Public TagOpen As String = "False"
    ''' <summary>
    ''' When set, this table replaces the catalog query.
    ''' </summary>
    Public DateTable As DataTable
    Public Url As String = String.Empty
    Public Style As String = String.Empty
#Region "页面加载事件"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load  '在此处放置用于设置页面的用户代码
        ' Postbacks do not rebuild the table.
        If (Not Page.IsPostBack) Then
            HtmlTable.Text = GetNewTable()
        End If

    End Sub
#End Region
#Region "得到DataTable"
    Private Function GetNewTable() As String
        Dim DataTable As DataTable
        Dim tmpHTML As String = String.Empty
        Dim PrintLink As String
        tmpHTML = tmpHTML + "<table width='100%'  border='0' cellspacing='0' cellpadding='0' style='table-layout:fixed;'>"
        If Not DateTable Is Nothing Then
            DataTable = DateTable
            NewCount = DataTable.Rows.Count
        Else
            Dim catalog As New ASClass.GetCatalog()
            DataTable = catalog.GetCatalogList(CatalogID, NewCount)
        End If

        If DataTable Is Nothing Then
            ' A null table yields an empty string, so not even the opening table tag is emitted.
            tmpHTML = String.Empty
        Else
            If NewCount = -1 Then
                NewCount = DataTable.Rows.Count
            End If
            ' Caps the loop at the available rows: NewCount "5" with 3 rows renders 3.
            NewCount = IIf(DataTable.Rows.Count < NewCount, DataTable.Rows.Count, NewCount)
            For i As Integer = 0 To NewCount - 1
                Dim tmpTemp As String = String.Empty
                Dim subject As String = DataTable.Rows(i)("Subject").ToString

                Dim createdata As String = "(" & CType(DataTable.Rows(i)("FileDate"), DateTime).ToShortDateString & ")"
                Dim TagName As String = IIf(DataTable.Rows(i)("Tag").ToString() = "", "", "[" & Server.HtmlEncode(DataTable.Rows(i)("Tag").ToString) & "]")
                Dim TDWidth As String
                tmpTemp = "<img src='" & ImgSrc & "'>&nbsp;"
                ' A 120-character subject with SubjectLen 100 becomes its first 100 characters,
                ' encoded, plus an ellipsis.
                If subject.Length > SubjectLen Then
                    subject = Server.HtmlEncode(subject.Substring(0, CInt(SubjectLen))) & "...&nbsp;"
                Else
                    subject = Server.HtmlEncode(subject)
                End If
                If Url = String.Empty Then
                    PrintLink = "ReadFile.aspx?CID=" + DataTable.Rows(i)("Id").ToString
                Else
                    PrintLink = Url + "&CID=" + DataTable.Rows(i)("Id").ToString
                End If
                ' The title attribute shows the full untruncated subject, with apostrophes escaped
                ' because the attribute is single-quoted.
                subject = "<A HREF=" + PrintLink + " " + "TARGET=_blank title='" + Server.HtmlEncode(DataTable.Rows(i)("Subject").ToString).Replace("'", "&#39;") + "'>" + subject + "</a>"
                tmpTemp += subject
                tmpHTML += "<tr>"
                ' Column widths add up to 100%: with both extra columns the split is 50/25/25,
                ' with one it is 75/25, and with none it is 100.
                TDWidth = "100%"
                If Convert.ToBoolean(TagOpen) And Convert.ToBoolean(DateOpen) Then
                    TDWidth = "50%"
                ElseIf Convert.ToBoolean(TagOpen) Or Convert.ToBoolean(DateOpen) Then
                    TDWidth = "75%"
                End If
                tmpHTML += "<td  style='" & Style & " ' width='" & TDWidth & "'>" & "&nbsp;&nbsp;&nbsp;" & tmpTemp & "</td>"

                If CBool(DateOpen) Then
                    tmpHTML += "<td  style='" & Style & " ' width='25%'>" & "&nbsp;" & createdata & "</td>"
                End If
                If CBool(TagOpen) Then
                    tmpHTML += "<td  style='" & Style & "' width='25%'>" & "&nbsp;" & TagName & "</td>"
                End If
                tmpHTML += "</tr>"
            Next
            tmpHTML += "</table>"

        End If
        Return tmpHTML
    End Function
#End Region


End Class
