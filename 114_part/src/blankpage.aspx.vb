Imports Microsoft.VisualBasic
Imports ZaltaTro.ClToMod
Imports System
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Configuration
Imports System.Data
Imports System.Data.SqlClient

Public Class Control_HtmlEditor_MediaEditor_blankpage
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' EditBody receives the page's HTML, and a later assignment in Page_Load replaces an earlier
    ''' one.
    ''' </summary>
    Protected WithEvents EditBody As System.Web.UI.HtmlControls.HtmlGenericControl

    Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Cmd As ClsPub = New ClsPub
        ' A missing CID converts to 0, so no stored file is loaded, while a non-numeric CID
        ' throws.
        Dim CID As Int32 = CType(Request.QueryString("CID"), Int32)
        Dim TAB As String = Request.QueryString("TAB")
        ' In VB a Nothing string equals "", so an absent TAB also becomes "files".
        Select Case TAB
            Case ""
                TAB = "files"
            ' This exit comes before both the stored content and the Text parameter are applied.
            Case "daybookfiles"
                Exit Sub
        End Select
        If CID > 0 Then
            Dim tsRtf As New ZaltaTro.ClTo_G.Cls_GetRtfFile
            tsRtf.CID = CID
            tsRtf.TableName = TAB
            With tsRtf
                Dim GetRtfFile As DataTable = .GetRtfFile(Cmd.cnQuatatix)
                If Not GetRtfFile Is Nothing Then
                    If GetRtfFile.Rows.Count > 0 Then
                        ' Only the first row is read, and the suffix check ignores case, so ".HTM"
                        ' passes while ".rtf" exits and also skips the Text parameter.
                        If GetRtfFile.Rows(0).Item("Suffix").ToString.ToLower <> ".htm" And GetRtfFile.Rows(0).Item("Suffix").ToString.ToLower <> ".html" Then
                            Exit Sub
                        End If
                        If Not IsDBNull(GetRtfFile.Rows(0).Item("Content")) Then
                            Dim CotentsA() As Byte = CType(GetRtfFile.Rows(0).Item("Content"), Byte())
                            If Not CotentsA Is Nothing Then
                                EditBody.InnerHtml = Cstring(CotentsA)
                            End If
                        End If
                    End If
                End If
            End With
        End If
        ' Encoded Text replaces any stored content, so "<b>" shows literally.
        If Request.QueryString("Text") <> "" Then
            EditBody.InnerHtml = Server.HtmlEncode(Request.QueryString("Text"))
        End If
    End Sub
    ''' <summary>
    ''' Decodes the bytes as gb2312 and removes script blocks, so "a&lt;script x&gt;b&lt;/script
    ''' &gt;c" becomes "ac". An empty array gives "".
    ''' </summary>
    Public Function Cstring(ByRef by() As Byte) As String
        ' 头到尾 
        If by.Length > 0 Then
            Dim EncodingGb As Encoding = Encoding.GetEncoding("gb2312")
            Dim chars() As Char = EncodingGb.GetChars(by, 0, by.Length)
            Dim s As New String(chars)
            ' The lazy match ends at the first closing tag, so text between two script blocks is
            ' kept.
            s = System.Text.RegularExpressions.Regex.Replace(s, "<script\b[^>]*>[\S\s]*?</script\s*>", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Multiline)
            Return s
        Else
            Return ""
        End If
    End Function
End Class
