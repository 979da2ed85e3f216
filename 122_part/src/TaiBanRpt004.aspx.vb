Option Explicit On 
Imports System
Imports System.Web
Imports System.Data.SqlClient
Partial Public Class TWInfoManagement_Print_TaiBanRpt004
    Inherits System.Web.UI.Page
  
    ''' <summary>
    ''' Comma-separated options for the case-type row: each entry becomes a checkbox item in td06,
    ''' ticked when it equals the record's 案件种类 value.
    ''' </summary>
    Private ajzl As String = "涉诉案件,非涉诉案件,排忧解难"
    ''' <summary>
    ''' Comma-separated options for the case-nature row, rendered into td07 the same way against
    ''' 案件性质.
    ''' </summary>
    Private ajxz As String = "民事案件,刑事案件,行政案件,仲裁案件,其它案件"
    ''' <summary>
    ''' Fills the print layout's cells from one record chosen by the CID query value. Text fields go
    ''' straight into cells, and four fields are looked up as stored documents on the same
    ''' connection.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' CID stays 0 when the query value is missing or non-numeric, so the whole block below is
        ' skipped and the page renders with its cells unchanged.
        Dim CID As Integer
        If Request.QueryString("CID") <> "" Then
            If IsNumeric(Request.QueryString("CID")) Then
                CID = CType(Request.QueryString("CID"), Integer)
            End If
        End If
        If CID > 0 Then
            Dim cnQuatatix As SqlClient.SqlConnection
            'CaseAcceptNEC文档数据
            Dim daTab As DataTable
            Dim clPub As New ClsPub
            cnQuatatix = clPub.cnQuatatix
            ' CID is assigned on the Gca object before GetCatalog runs on that same object.
            CType(clPub.Gca, ZaltaTro.ClToMod.ClsAcNec).CID = CID
            daTab = clPub.Gca.GetCatalog(cnQuatatix)

            ' With no matching record, the table and connection are released and every cell keeps
            ' its markup default.
            If daTab.Rows.Count = 0 Then
                daTab.Dispose()
                cnQuatatix.Close()
                Exit Sub
            End If
            ' Only the first row is used, even if GetCatalog returns several.
            Dim daRow As DataRow = daTab.Rows(0)
            ' The Chinese-named columns are tested for presence first. Subject, author, flh and
            ' geogid are read without that check, so the table must contain them. A DBNull value
            ' gives an empty ToString and leaves the cell alone.
            If daTab.Columns("台商或台胞") IsNot Nothing Then
                If daRow.Item("台商或台胞").ToString <> "" Then
                    td01.InnerText = CType(daRow.Item("台商或台胞"), String)
                End If
            End If
            If Not IsDBNull(daRow.Item("Subject")) Then
                If daRow.Item("Subject").ToString <> "" Then
                    td02.InnerText = CType(daRow.Item("Subject"), String)
                End If
            End If
            If Not IsDBNull(daRow.Item("author")) Then
                If daRow.Item("author").ToString <> "" Then
                    td03.InnerText = CType(daRow.Item("author"), String)
                End If
            End If
            If Not IsDBNull(daRow.Item("flh")) Then
                If daRow.Item("flh").ToString <> "" Then
                    td04.InnerText = CType(daRow.Item("flh"), String)
                End If
            End If
            If Not IsDBNull(daRow.Item("geogid")) Then
                If daRow.Item("geogid").ToString <> "" Then
                    td05.InnerText = CType(daRow.Item("geogid"), String)
                End If
            End If
            If daTab.Columns("是否结案") IsNot Nothing Then
                If daRow.Item("是否结案").ToString <> "" Then
                    td11.InnerText = CType(daRow.Item("是否结案"), String)
                End If
            End If
            If daTab.Columns("结案日期") IsNot Nothing Then
                If daRow.Item("结案日期").ToString <> "" Then
                    td12.InnerText = CType(daRow.Item("结案日期"), String)
                End If
            End If

            Dim ajzlcoll() As String
            Dim I As Short
            Dim sbHtml As New System.Text.StringBuilder
            ' One lookup object serves all four document fields below; DayBookID is reassigned
            ' before each call.
            Dim CF As New ZaltaTro.ClTo_G.Cls_GetDayBookFile
            If daTab.Columns("案件种类") IsNot Nothing Then
                If daRow.Item("案件种类").ToString <> "" Then
                    ' Example: if 案件种类 is 非涉诉案件, td06 reads "□涉诉案件   √非涉诉案件   □排忧解难   ". A value
                    ' not in the list leaves every box unticked.
                    ajzlcoll = ajzl.Split(","c)
                    ' The builder is shared with the next block, so it is emptied before each row
                    ' is built.
                    sbHtml.Remove(0, sbHtml.Length)
                    For I = 0 To CShort(ajzlcoll.Length - 1)
                        sbHtml.Append(IIf(ajzlcoll(I) = daRow.Item("案件种类"), "√", "□"))
                        sbHtml.Append(ajzlcoll(I) + "   ")
                    Next
                    td06.InnerText = sbHtml.ToString
                End If
            End If
            If daTab.Columns("案件性质") IsNot Nothing Then
                If daRow.Item("案件性质").ToString <> "" Then
                    ajzlcoll = ajxz.Split(","c)
                    sbHtml.Remove(0, sbHtml.Length)
                    For I = 0 To CShort(ajzlcoll.Length - 1)
                        sbHtml.Append(IIf(ajzlcoll(I) = daRow.Item("案件性质"), "√", "□"))
                        sbHtml.Append(ajzlcoll(I) + "   ")
                    Next
                    td07.InnerText = sbHtml.ToString
                End If
            End If

            If daTab.Columns("案件来由") IsNot Nothing Then
                ' These columns hold a numeric id of a stored document; non-numeric values leave
                ' the cell untouched. The decoded text is assigned as InnerHtml, so it is inserted
                ' as markup.
                If IsNumeric(daRow.Item("案件来由")) Then
                    CF.DayBookID = CInt(daRow.Item("案件来由"))
                    td08.InnerHtml = GetConTent(CF.GetDayBookFile(cnQuatatix))
                End If
            End If

            If daTab.Columns("处理过程") IsNot Nothing Then
                If IsNumeric(daRow.Item("处理过程")) Then
                    CF.DayBookID = CInt(daRow.Item("处理过程"))
                    td09.InnerHtml = GetConTent(CF.GetDayBookFile(cnQuatatix))
                End If
            End If

            If daTab.Columns("处理结果") IsNot Nothing Then
                If IsNumeric(daRow.Item("处理结果")) Then
                    CF.DayBookID = CInt(daRow.Item("处理结果"))
                    td10.InnerHtml = GetConTent(CF.GetDayBookFile(cnQuatatix))
                End If
            End If

            If daTab.Columns("领导结案批示") IsNot Nothing Then
                If IsNumeric(daRow.Item("领导结案批示")) Then
                    CF.DayBookID = CInt(daRow.Item("领导结案批示"))
                    td13.InnerHtml = GetConTent(CF.GetDayBookFile(cnQuatatix))
                End If
            End If
            ' The connection is closed only after all document lookups, because each
            ' GetDayBookFile call uses it.
            daRow = Nothing
            daTab.Dispose()
            cnQuatatix.Close()
        End If
    End Sub
    ''' <summary>
    ''' Decodes the first row's ConTent bytes as gb2312 text and disposes the table it was given. A
    ''' null table, no rows or a null ConTent yield just "&amp;nbsp;".
    ''' </summary>
    Private Function GetConTent(ByVal daTab As DataTable) As String
        Dim strContent As String = String.Empty
        If daTab IsNot Nothing Then
            If daTab.Rows.Count > 0 Then
                If Not IsDBNull(daTab.Rows(0).Item("ConTent")) Then
                    strContent = System.Text.Encoding.GetEncoding("gb2312").GetString(CType(daTab.Rows(0).Item("ConTent"), Byte()))
                End If
            End If
            daTab.Dispose()
        End If
        ' The non-breaking space keeps a table cell from being empty when there is no content.
        strContent += "&nbsp;"
        Return strContent
    End Function
End Class
