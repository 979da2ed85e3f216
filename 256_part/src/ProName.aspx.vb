' Builds a dialog page for editing the display names of a list of fields for one record (CID) of a
' given Kind. Page_Load rebuilds Wspli from Cls_ProName.strWich(Kind) on every request. On the
' first request it also fills two tables with label and textbox pairs, taking label texts from
' strWich(Kind+5) and textbox texts from cgN after reshName runs. butSubmit_Click depends on Wspli
' having been rebuilt, reads the posted "txt" fields, saves them through Cls_UpdateProp, reloads
' the names and hands them back as window.returnValue before closing.
Imports ZaltaTro
Imports ZaltaTro.ClToMod
Imports System
Imports System.web
Imports System.data.sqlclient
Imports System.Web.UI.WebControls
Imports System.Text

Public Class Property_ProName : Inherits System.Web.UI.Page


#Region " 自动生成的 Web 窗体设计器代码 "

    Protected WithEvents tTab As System.Web.UI.WebControls.Table
    Protected WithEvents tTab2 As System.Web.UI.WebControls.Table
    Protected WithEvents Rb1 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents Rb2 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents Rb3 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents Rb4 As System.Web.UI.WebControls.RadioButton
    Protected WithEvents butSubmit As System.Web.UI.WebControls.Button
    Protected WithEvents FrmProN As System.Web.UI.HtmlControls.HtmlForm

#End Region

    Private cnn As SqlConnection
    Private CID As Long
    Private Kind As Int16
    ''' <summary>
    ''' reshName must run before GetTName, since GetTName reads the names that reshName loads into
    ''' this object.
    ''' </summary>
    Private cgN As New ClToMod.Cls_ProName

    ''' <summary>
    ''' This is a plain field and is not kept between requests, so Page_Load refills it before the
    ''' click handler uses it.
    ''' </summary>
    Private Wspli() As String
    ''' <summary>
    ''' Checked with IndexOf, so any field code that is a substring of this text is left out of the
    ''' returned list.
    ''' </summary>
    Private NoReshField As String = "FileNoGDBH"

    ''' <summary>
    ''' Sets an expiry in the past and sends no-cache headers, so the dialog never shows stale names
    ''' from the browser cache.
    ''' </summary>
    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = Now().AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim cls As New ClsPub
        cnn = cls.cnQuatatix
        CID = CInt(Request.QueryString("CID"))
        Kind = Request.QueryString("Kind")
        Wspli = ClToMod.Cls_ProName.strWich(Kind).Split(","c)

        Dim WspliReal() As String
        Dim iA As Int16
        Dim tc As TableCell
        Dim cs As System.Web.UI.Control
        Dim tr As TableRow

        If Page.IsPostBack = False Then
            SetPageNoCache()
            ' Display labels for the fields, matched to Wspli by index, so both lists must have
            ' the same order and at least the same length.
            WspliReal = ClToMod.Cls_ProName.strWich(Kind + 5).Split(","c)
            '取层的自定名称
            cgN.reshName(Kind, CID, cnn, 0)
            ' With 5 codes, 5 \ 2 = 2: indexes 0 and 1 go to tTab and indexes 2 to 4 go to tTab2,
            ' so an odd count puts the extra row in tTab2.
            For iA = 0 To Wspli.Length \ 2 - 1
                tr = New TableRow
                tc = New TableCell
                cs = New System.Web.UI.WebControls.Label
                DirectCast(cs, System.Web.UI.WebControls.Label).ID = "Lab" & Wspli(iA)
                DirectCast(cs, System.Web.UI.WebControls.Label).Text = WspliReal(iA).Replace(" ", "&nbsp;")
                tc.Controls.Add(cs)
                tr.Cells.Add(tc)
                tc = New TableCell
                cs = New System.Web.UI.WebControls.TextBox
                With DirectCast(cs, System.Web.UI.WebControls.TextBox)
                    .ID = "txt" & Wspli(iA)
                    .Text = cgN.GetTName(Wspli(iA), 1)
                    ' Names longer than 8 characters cannot be typed into the box.
                    .MaxLength = 8
                    .Width = New Unit(100)
                End With
                tc.Controls.Add(cs)
                tr.Cells.Add(tc)
                tTab.Rows.Add(tr)
            Next
            For iA = Wspli.Length \ 2 To Wspli.Length - 1
                tr = New TableRow
                tc = New TableCell
                cs = New System.Web.UI.WebControls.Label
                DirectCast(cs, System.Web.UI.WebControls.Label).ID = "Lab" & Wspli(iA)
                DirectCast(cs, System.Web.UI.WebControls.Label).Text = WspliReal(iA).Replace(" ", "&nbsp;")
                tc.Controls.Add(cs)
                tr.Cells.Add(tc)
                tc = New TableCell
                cs = New System.Web.UI.WebControls.TextBox
                With DirectCast(cs, System.Web.UI.WebControls.TextBox)
                    .ID = "txt" & Wspli(iA)
                    .Text = cgN.GetTName(Wspli(iA), 1)
                    .MaxLength = 8
                    .Width = New Unit(100)
                End With
                tc.Controls.Add(cs)
                tr.Cells.Add(tc)
                tTab2.Rows.Add(tr)
            Next
        End If
    End Sub

    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        ' The connection is opened in Page_Load on every request, so it is closed here even after
        ' a postback.
        If cnn Is Nothing = False Then cnn.Close()
    End Sub
    Private Sub butSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSubmit.Click
        Dim up As New ZaltaTro.ClTo_U.Cls_UpdateProp
        Dim sTmp As String
        Dim iA As Int16
        Dim st As New StringBuilder
        Dim sRb As String

        ' All options share the radio group "Rb", and the posted value is the chosen button's ID.
        sRb = Request.Form("Rb")
        If sRb = "Rb1" Or sRb = "Rb2" Then
            For iA = 0 To Wspli.Length - 1
                sTmp = Request.Form("txt" + Wspli(iA))
                ' The saved list is comma-separated, so a comma inside a name would shift every
                ' entry after it.
                If sTmp.IndexOf(","c) > -1 Then
                    Response.Write("<Script>alert('更改的名称中不能含有逗号！')</Script>")
                    Exit Sub
                End If
                ' Each name is followed by ",2,", so for example "A" and "B" become "A,2,B,2,".
                st.Append(sTmp & ",2,")
            Next
        End If
        up.CID = CID
        With up
            ' Any other value sets only CID before the update.
            Select Case sRb
                Case "Rb1"
                    .Prop = st.ToString
                Case "Rb2"
                    .Prop = ""
                    .PropSub = st.ToString
                Case "Rb3"
                    .Prop = ""
                Case "Rb4"
                    .Prop = ""
                    .PropSub = ""
            End Select

            If up.UpdateProp(cnn) Then
                st.Length = 0
                ' Reloads the names after saving, so the list returned below shows what is now
                ' stored, including inherited names.
                If cgN.reshName(Kind, CID, cnn, 0) Then
                    If sRb = "Rb3" Or sRb = "Rb4" Then
                        Response.Write("<Script>alert('还原成功！但如果发现名称还没变为默认值，请确认目录再上级是否也设置了层自定义名称而被继承。')</Script>")
                    End If
                End If
                For iA = 0 To Wspli.Length - 1
                    ' Builds "code$|name|$" for each field, for example "X$|Name|$".
                    If NoReshField.IndexOf(Wspli(iA)) < 0 Then
                        st.Append(Wspli(iA) + "$|" + cgN.GetTName(Wspli(iA), 1) + "|$")
                    End If
                Next
                ' JsString escapes the text so it cannot break out of the single-quoted script
                ' string.
                Response.Write("<Script>window.returnValue='" + JsString(st.ToString) + "'</Script>")
            End If
        End With
        ' Runs whether or not the update succeeded, but the comma check exits earlier, which
        ' leaves the window open.
        Response.Write("<Script>window.close()</Script>")
    End Sub

    Private Shared Function JsString(ByVal s As String) As String
        Dim sb As New StringBuilder
        If s Is Nothing Then Return ""
        For Each c As Char In s
            Dim code As Integer = AscW(c)
            If code < 32 OrElse code = &H2028 OrElse code = &H2029 OrElse "\'""<>&".IndexOf(c) > -1 Then
                sb.Append("\u" & code.ToString("x4"))
            Else
                sb.Append(c)
            End If
        Next
        Return sb.ToString
    End Function
End Class
