Imports System.Data.SqlClient
Imports ZaltaTro.ClTo_U
Imports ZaltaTro.ClToMod.Cls_ProName
Imports System.Text.StringBuilder
Imports System.Web.UI.WebControls

Partial Class Property_ProName
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Opened from ClsPub in Page_Load and closed in Page_Unload, so every request gets its own
    ''' connection.
    ''' </summary>
    Private cnn As SqlConnection
    Private CID As Long      'ID
    Private Kind As Short    '类型
    Private cgN As New ZaltaTro.ClToMod.Cls_ProName
    ''' <summary>
    ''' Field names from strWich(Kind). They are rebuilt on every request, postbacks included,
    ''' because butSubmit_Click loops over them.
    ''' </summary>
    Private Wspli() As String
    ''' <summary>
    ''' Any field name found as a substring of this string is left out of the value returned to the
    ''' opener.
    ''' </summary>
    Private NoReshField As String = "FileNoGDBH"

    ''' <summary>
    ''' An expiry in the past plus no-cache headers make the browser fetch the dialog again instead
    ''' of showing a cached copy.
    ''' </summary>
    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim clP As New ClsPub
        cnn = clP.cnQuatatix

        CID = CInt(Request.QueryString("CID"))
        Kind = Request.QueryString("Kind")

        Wspli = strWich(Kind).Split(","c)
        If Not Page.IsPostBack Then
            SetPageNoCache()
            Dim Lb() As String

            ' Labels are matched to Wspli by index, so strWich(Kind + 5) must yield at least as
            ' many entries as strWich(Kind).
            Lb = strWich(Kind + 5).Split(","c)
            ' Loads the current names into cgN. GetTName below reads them, so this must run first.
            cgN.reshName(Kind, CID, cnn, 0)

            Dim i As Short
            ' The rows are built only on the first load and are not recreated on postback, so the
            ' submit handler reads the boxes through Request.Form by their "txt" names.
            For i = 0 To Wspli.Length - 1
                Dim nRow As TableRow = New TableRow
                Dim nCell As TableCell = New TableCell
                Dim aCo As Control = New Label
                CType(aCo, Label).ID = "Lab" & Wspli(i)
                CType(aCo, Label).Text = Lb(i).Replace(" ", "&nbsp;")
                nCell.Controls.Add(aCo)
                nRow.Cells.Add(nCell)
                nCell = New TableCell
                aCo = New TextBox
                With CType(aCo, TextBox)
                    .ID = "txt" & Wspli(i)
                    .Text = (cgN.GetTName(Wspli(i), 1))
                    .MaxLength = 8
                    .Width = New Unit(100)
                End With
                nCell.Controls.Add(aCo)
                nRow.Cells.Add(nCell)
                Me.tTab.Rows.Add(nRow)
            Next
        End If
    End Sub

    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        If Not cnn Is Nothing Then
            cnn.Close()
        End If
    End Sub

    Private Sub butSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butSubmit.Click
        Dim Cu As New Cls_UpdateProp
        Dim FPropT As New Text.StringBuilder
        ' Rb1 and Rb2 save the typed names, while Rb3 and Rb4 restore the defaults.
        Dim FPC As String = Request.Form("Rb")
        If FPC = "Rb1" Or FPC = "Rb2" Then
            Dim j As Short
            For j = 0 To Wspli.Length - 1
                Dim psn As String = Request.Form("txt" & Wspli(j))
                ' A comma would corrupt the list, which is built as "name,2," per field. For
                ' example, A and B give "A,2,B,2,". Jumping to EndLS skips both the update and
                ' window.close, so the dialog stays open.
                If psn.IndexOf(","c) > -1 Then
                    Response.Write("<Script>alert('更改的名称中不能含有逗号！')</Script>")
                    GoTo EndLS
                End If
                FPropT.Append(psn + ",2,")
            Next
        End If

        With Cu
            .CID = CID
            ' If FPC matches no case, neither Prop nor PropSub is set before UpdateProp runs.
            Select Case FPC
                Case "Rb1"
                    .Prop = FPropT.ToString
                Case "Rb2"
                    .Prop = ""
                    .PropSub = FPropT.ToString
                Case "Rb3"
                    .Prop = ""
                Case "Rb4"
                    .Prop = ""
                    .PropSub = ""
            End Select
            If .UpdateProp(cnn) Then
                ' Clears the builder so it can be reused for the return value.
                FPropT.Length = 0
                ' Reloads names after the update so GetTName returns the saved values.
                If cgN.reshName(Kind, CID, cnn, 0) Then
                    If FPC = "Rb3" Or FPC = "Rb4" Then
                        Response.Write("<Script>alert('还原成功！但如果发现名称还没变为默认值，请确认目录再上级是否也设置了层自定义名称而被继承。')</Script>")
                    End If
                End If
                Dim j As Short
                For j = 0 To Wspli.Length - 1
                    If NoReshField.IndexOf(Wspli(j)) < 0 Then
                        ' Each entry has the form field$|name|$, for example "Fa$|Title|$".
                        FPropT.Append(Wspli(j) & "$|" & cgN.GetTName(Wspli(j), 1) & "|$")
                    End If
                Next

                Response.Write("<Script>window.returnValue='" & JsString(FPropT.ToString) & "'</Script>")
            End If
        End With
        ' Runs whether or not the update succeeded. Response.End then stops any further page
        ' output.
        Response.Write("<Script>window.close()</Script>")
        Response.End()
EndLS:
    End Sub

    Private Shared Function JsString(ByVal s As String) As String
        Dim sb As New Text.StringBuilder(s.Length)
        For Each c As Char In s
            Dim code As Integer = AscW(c)
            If code < 32 OrElse c = "\"c OrElse c = "'"c OrElse c = """"c OrElse c = "<"c OrElse c = ">"c OrElse c = "&"c OrElse code = &H2028 OrElse code = &H2029 Then
                sb.Append("\u").Append(code.ToString("x4"))
            Else
                sb.Append(c)
            End If
        Next
        Return sb.ToString()
    End Function
End Class
