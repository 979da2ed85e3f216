' Handles an advanced search form. On the search button click it checks a permission string from
' ASClass.Search, then gathers the keyword, the checkbox flags and a date range into a
' Struct.SearchValue and redirects to the Archiverad.ashx handler with those values in the query
' string. The dates come from gValDT, which prefers a year count in SearchYear over the two
' explicit date boxes. The second button reloads the current URL.
Imports System.Web.UI.Page
Imports ASClass


Imports System.Web.UI.WebControls.Image
Imports System.Web.UI.HtmlControls.HtmlInputText
Public Class Web_Control_Seachl
    Inherits System.Web.UI.UserControl

    Protected WithEvents searchKey As System.Web.UI.HtmlControls.HtmlInputText

    Protected WithEvents SearchYear As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Text2 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents Text3 As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents AnxAtr As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents fulltext As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents category As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents entry As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents onlyArchive As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents onlyNOArchive As System.Web.UI.HtmlControls.HtmlInputCheckBox
    Protected WithEvents ImageButton1 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ImageButton2 As System.Web.UI.WebControls.ImageButton


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here


    End Sub

    Private Sub ImageButton1_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton1.Click
        Dim search As ASClass.Search = New ASClass.Search
        ' The search is blocked only when Get_FinMj returns exactly the same text as the alert
        ' below; any other value lets it proceed.
        If search.Get_FinMj <> "你没有超级检索权" Then
            Dim searchVal As Struct.SearchValue
            searchVal = New Struct.SearchValue

            Dim d1 As DateTime
            Dim d2 As DateTime
            d2 = New DateTime
            d1 = New DateTime

            With searchVal
                .CateGory = category.Checked
                .CID = 0
                .Entry = entry.Checked
                .FullText = fulltext.Checked
                .OnlyArchive = onlyArchive.Checked
                .OnlyNOArchive = onlyNOArchive.Checked
                .OtherField = AnxAtr.Checked
                .SearchType = "SuperSearch"
                .SearKey = searchKey.Value

                ' Text2 supplies the range start (SoE True) and Text3 the end; both are ignored
                ' when SearchYear holds a nonzero number.
                .T1 = gValDT(Text2.Value, True)
                .T2 = gValDT(Text3.Value, False)
                ' The URL-encoded key is followed directly by the five flags, each as True or
                ' False, and both dates in their default string form. Response.Redirect ends the
                ' current response here.
                Response.Redirect("Archiverad.ashx?Type=Search&key=" & Server.UrlEncode(searchKey.Value) & entry.Checked & fulltext.Checked & onlyArchive.Checked & onlyNOArchive.Checked & AnxAtr.Checked & .T1 & .T2)
            End With
        Else
            Response.Write("<script>alert('你没有超级检索权');</script>")
        End If
    End Sub

    ''' <summary>
    ''' Reports whether Date.Parse accepts the text under the current culture, turning its exception
    ''' into False.
    ''' </summary>
    Public Shared Function validateDatetime(ByVal DateStr As String) As Boolean
        Try
            Dim TempVar As DateTime = Date.Parse(DateStr)
        Catch
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' If SearchYear is "3", the start is three years before now and the end is now. If SearchYear
    ''' is empty or zero, a blank or unparsable box falls back to today at midnight.
    ''' </summary>
    Private Function gValDT(ByVal strDate As String, ByVal SoE As Boolean) As DateTime
        ' An empty or non-numeric SearchYear is treated as zero.
        Dim years As Integer
        Integer.TryParse(SearchYear.Value, years)
        If years = 0 Then
            If strDate <> "" Then
                If validateDatetime(strDate) Then
                    gValDT = DateTime.Parse(strDate)
                Else
                    gValDT = DateTime.Today
                End If
            Else
                gValDT = DateTime.Today
            End If
        Else
            If SoE = True Then
                gValDT = DateTime.Now.AddYears(-1 * years)
            Else
                gValDT = DateTime.Now
            End If
        End If
    End Function

    Private Sub ImageButton2_Click(ByVal sender As System.Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImageButton2.Click
        ' Redirecting to the raw URL issues a fresh GET, so the form fields lose their posted
        ' values.
        Response.Redirect(Request.RawUrl)
    End Sub
End Class
