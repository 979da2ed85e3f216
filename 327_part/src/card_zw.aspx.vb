Imports System.Data.SqlClient
Imports ZaltaTro.ClToMod
Imports ZaltaTro.ClTo_A

Imports System.Security.Cryptography
Imports System.Text

Partial Class Property_Card_ZW
    Inherits System.Web.UI.Page

    Dim tType     As String
    Dim CID As Long
    Dim BatChID As Integer
    Dim clPub As New ClsPub
    Dim iGARRAVEX As New GARRAVEX.Html.ReplaceImg

    Private cnn As SqlClient.SqlConnection
    ''' <summary>
    ''' Handles two kinds of request: a post with tType "Save" stores the edited note, and any other
    ''' request points the editor frame at this CID and TAB.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        cnn = clPub.cnQuatatix
        CID = Request.QueryString("CID")
        Dim TB As String = Request.QueryString("TAB")
        ' A missing CID converts to 0, so the page does nothing.
        If CID = 0 Then Return

        tType = Request.Form("tType")
        If tType = "Save" Then
            If TB = "daybookfiles" Then
                Dim i_daybook As New Cls_AddDayBook
                With i_daybook
                    .CID = CID
                    .Address = ""
                    .Description = ""
                    .Author = ClsPub.curCName
                    .Process = "批注"
                    .Time = Now.ToString()
                    ' For the daybook table a new daybook entry is added first, and the note is
                    ' stored under the id it returns rather than the original CID; no result
                    ' closes the window.
                    Dim dsData As DataTable = .AddDayBook(cnn)
                    If dsData Is Nothing Then
                        Response.Write("<Script>window.close();</Script>")
                        Response.End()
                        Exit Sub
                    Else
                        If dsData.Rows.Count > 0 Then
                            CID = dsData.Rows(0).Item("id")
                        End If
                    End If
                End With

            End If
            ' The editor text and any uploaded files go to ReplaceStrImg, and its returned HTML is
            ' what gets stored.
            Dim OutHtml As String = iGARRAVEX.ReplaceStrImg(POSTIL.InnerText, CID, Request.Files)
            Dim encoding As System.Text.Encoding = System.Text.Encoding.GetEncoding("gb2312")


            Dim blob() As Byte = encoding.GetBytes(OutHtml)
            If TB = "" Then
                TB = "FILES"
            End If
            ' The HTML is stored as gb2312 bytes with the ".htm" type in table TB, which defaults
            ' to "FILES".
            rsToBin(blob, CID, clPub.Gca.OperationUid, ".htm", TB, cnn, "", 0)


            ' FILES saves bump the parent's isClose counter, while other tables return TB to the
            ' opener and end the response.
            If TB = "FILES" Then
                Response.Write("<script>window.parent.isClose++;</script>")
            Else
                Response.Write("<Script>window.returnValue='" & JsString(TB) & "';window.close();</Script>")
                Response.End()
            End If
        Else
            IFTEXTAREA.Attributes.Add("src", "..\Control\HtmlEditor\MediaEditor.aspx?CID=" & CID & "&TAB=" & TB)
        End If
        ' TB can only still be empty on a non-save request, because the save path sets it to
        ' "FILES".
        If TB = "" Then TDLow.Controls.Clear()
    End Sub


    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        If cnn IsNot Nothing Then cnn.Close()
    End Sub

    Private Shared Function JsString(ByVal value As String) As String
        Dim sb As New StringBuilder()
        If value Is Nothing Then Return ""
        For Each c As Char In value
            If Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "."c Then
                sb.Append(c)
            Else
                sb.Append("\u").Append(Convert.ToInt32(c).ToString("x4"))
            End If
        Next
        Return sb.ToString()
    End Function
End Class
