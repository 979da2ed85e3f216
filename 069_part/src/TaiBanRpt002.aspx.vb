Imports ZaltaTro
Imports System.Text

Partial Class TWInfoManagement_Print_TaiBanRpt002
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Comma-separated option labels; Page_Load splits this list and renders one mark per label, so
    ''' the order here is the display order in td06.
    ''' </summary>
    Dim ajzl As String = "涉诉案件,非涉诉案件,排忧解难"
    Dim ajxz As String = "民事案件,刑事案件,行政案件,仲裁案件,其它案件"
    '涉诉案件,非涉诉案件,排忧解难
    '民事案件,刑事案件,行政案件,仲裁案件,其它案件
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' CID stays 0 when the query value is missing or non-numeric, and then the page renders
        ' nothing from the database.
        Dim CID As Integer
        If Request.QueryString("CID") = "" = False AndAlso IsNumeric(Request.QueryString("CID")) = True Then
            CID = CType(Request.QueryString("CID"), Integer)
        End If
        If CID > 0 Then
            Dim SB As New StringBuilder
            Dim GetBD As New ZaltaTro.ClTo_G.Cls_GetDayBookFile
            Dim PUB As New ClsPub

            ' One connection serves the catalog query and both day-book lookups, and the Finally
            ' block closes it even if a lookup throws.
            Dim cn As SqlClient.SqlConnection = PUB.cnQuatatix
            Try
            PUB.Gca.CID = CID

            Dim da As DataTable
            da = PUB.Gca.GetCatalog(cn)
            ' Only the first catalog row is used; with no rows every cell keeps its markup
            ' default.
            If da.Rows.Count > 0 Then
            With da.Rows(0)
                Me.LabFileDate1.Text = FormatDateTime(.Item("FileDate"), DateFormat.ShortDate)
                ' The optional columns are looked up in da.Columns first, so a catalog result
                ' without them skips the cell instead of throwing on .Item.
                If da.Columns("台商或台胞") Is Nothing = False AndAlso .Item("台商或台胞").ToString = "" = False Then
                    Me.td01.InnerText = .Item("台商或台胞")
                End If
                If IsDBNull(.Item("Subject")) = False AndAlso .Item("Subject").ToString = "" = False Then
                    Me.td02.InnerText = .Item("Subject")
                End If
                If IsDBNull(.Item("author")) = False AndAlso .Item("author").ToString = "" = False Then
                    Me.td03.InnerText = .Item("author")
                End If
                '"案卷顺序号(wysel) 57 案卷顺序号,flh(flh) 58 案卷号"
                If IsDBNull(.Item("flh")) = False AndAlso .Item("flh").ToString = "" = False Then
                    Me.td04.InnerText = .Item("flh")
                End If
                If IsDBNull(.Item("geogid")) = False AndAlso .Item("geogid").ToString = "" = False Then
                    Me.td05.InnerText = .Item("geogid")
                End If
                If da.Columns("案件种类") Is Nothing = False AndAlso .Item("案件种类").ToString = "" = False Then
                    Dim box() As String = ajzl.Split(",")
                    ' SB is shared by td06 and td07, so it is emptied before each build.
                    SB.Remove(0, SB.Length)
                    For I As Int16 = 0 To box.Length - 1
                        ' A label gets "√" when it equals the stored value exactly and "□"
                        ' otherwise, so a stored value equal to the second label gives "□first
                        ' √second   □third   ", and a value matching no label gives all boxes.
                        SB.Append(IIf(box(I) = .Item("案件种类"), "√", "□"))
                        SB.Append(box(I) & "   ")
                    Next
                    Me.td06.InnerText = SB.ToString
                End If
                '"案件性质(ajxzl) 51 案件性质,案件来由(ajanlyid) 48 案件来由,领导办理批示(lingdao) 43 领导办理批示,
                If da.Columns("案件性质") Is Nothing = False AndAlso .Item("案件性质").ToString = "" = False Then
                    Dim box() As String = ajxz.Split(",")
                    SB.Remove(0, SB.Length)
                    For I As Int16 = 0 To box.Length - 1
                        SB.Append(IIf(box(I) = .Item("案件性质"), "√", "□"))
                        SB.Append(box(I) & "   ")
                    Next
                    Me.td07.InnerText = SB.ToString
                End If

                ' These columns hold numeric day-book IDs, and the file content found for each is
                ' written as HTML rather than text.
                If da.Columns("案件来由") Is Nothing = False AndAlso IsNumeric(.Item("案件来由")) = True Then
                    GetBD.DayBookID = .Item("案件来由")
                    Me.td08.InnerHtml = GetConTent(GetBD.GetDayBookFile(cn))
                End If
                '领导办理批示
                If da.Columns("领导办理批示") Is Nothing = False AndAlso IsNumeric(.Item("领导办理批示")) = True Then

                    GetBD.DayBookID = .Item("领导办理批示")
                    Me.td09.InnerHtml = GetConTent(GetBD.GetDayBookFile(cn))
                End If

            End With
            End If
            da.Dispose()
            Finally
            cn.Close()
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Decodes the ConTent bytes of the first row as GB2312 and disposes the table it is given.
    ''' </summary>
    Private Function GetConTent(ByVal daTab As DataTable) As String
        Dim reStr As String = String.Empty
        If daTab Is Nothing = False Then
            If daTab.Rows.Count > 0 Then
                If IsDBNull(daTab.Rows(0).Item("ConTent")) = False Then
                    reStr = System.Text.Encoding.GetEncoding("gb2312").GetString(daTab.Rows(0).Item("ConTent"))
                End If

            End If
            daTab.Dispose()
        End If
        ' Appending "&nbsp;" keeps the cell from being empty when the table is Nothing, has no
        ' rows or has null content.
        reStr &= "&nbsp;"
        Return reStr
    End Function
End Class
