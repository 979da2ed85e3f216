Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class Property_Card_Of_zymb
    Inherits System.Web.UI.Page

    Protected WithEvents Mul_SelSrc As Global.System.Web.UI.HtmlControls.HtmlSelect
    Protected WithEvents OldSeqs As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Zymb_OF As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' clpub supplies the SqlConnection (cnQuatatix) that every read and write in Page_Load is
    ''' given.
    ''' </summary>
    Dim clpub As New ClsPub
    '设置页面不缓存  
    Private Sub SetPageNoCache()
        ' An absolute expiry in the past plus the no-cache headers make the browser fetch the page
        ' again on each open, so the list is rebuilt from the database.
        Response.Buffer = True
        Response.ExpiresAbsolute = Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub
    '页面加载
    Private Sub Page_Load(ByVal Sender As Object, ByVal E As System.EventArgs) Handles MyBase.Load
        SetPageNoCache()
        ' CID is both the key for all reads and writes and the value handed back to the caller
        ' when the page closes.
        Dim myCID As Long = CLng(Request.QueryString("CID"))
        Dim myCn As SqlClient.SqlConnection = clpub.cnQuatatix
        If (Page.IsPostBack) Then '检查窗体是不是POST回来
            Dim myClrA As New ZaltaTro.ClTo_C.Cls_ClearOtherField
            Dim sItem As String = Request.Form("sItem")
            myClrA.CID = myCID
            If sItem <> "" Then
                ' sItem packs one record per option, split on "$|,", and each record packs its
                ' fields, split on "|$,": Name, OfType, SubItems, Value, old sequence.
                Dim myItems() As String = Split(sItem, "$|,")
                If myItems.Length > 0 Then
                    Dim myUpd As New ZaltaTro.ClTo_U.Cls_UpdateOtherField
                    With myUpd
                        .CID = myCID
                        .Name = "9999####"
                        Dim s As Short
                        ' OldSeqs holds the option count sent at load; each old row s is moved to
                        ' s+10000 (three rows 0,1,2 become 10000 to 10002), clear of the 0..n-1
                        ' range the next loop writes.
                        For s = 0 To CInt(OldSeqs.Value) - 1
                            .Sequence = s + 10000
                            .OldSequence = s
                            .UpdateOtherField(myCn)
                        Next
                        Dim myOld() As String
                        For s = 0 To myItems.Length - 1
                            myOld = Split(myItems(s), "|$,")
                            .Sequence = s
                            .Name = myOld(0)
                            .OfType = myOld(1)
                            .SubItems = myOld(2)
                            .Value = myOld(3)
                            ' An empty or "*" old sequence gives -1; otherwise it points at the
                            ' shifted row, so "2" becomes 10002.
                            If myOld(4) = "" Or myOld(4) = "*" Then
                                .OldSequence = -1
                            Else
                                .OldSequence = 10000 + CInt(myOld(4))
                            End If
                            .UpdateOtherField(myCn)
                        Next
                        myClrA.Sequence = 22222
                        myClrA.ClearOtherField(myCn)
                    End With
                End If
            Else
                ' An empty sItem skips every update and only calls ClearOtherField, with Sequence
                ' -1.
                myClrA.Sequence = -1
                myClrA.ClearOtherField(myCn)
            End If
            ' Clearing the controls leaves only the script as output, which returns CID through
            ' window.returnValue and closes the window.
            Page.Controls.Clear()
            Response.Write("<Script>window.returnValue=" & CStr(myCID) & ";window.close()</Script>")
        Else
            ' On first load nothing is read unless CID is positive, and the select stays empty.
            If myCID > 0 Then
                Dim myGet As New ZaltaTro.ClTo_G.Cls_GetOtherField
                myGet.CID = myCID
                Dim myTb As DataTable = myGet.GetOtherField(myCn)
                With Mul_SelSrc
                    .DataSource = myTb
                    .DataTextField = "Name"
                    .DataValueField = "Value"
                    .DataBind()
                    If .Items.Count > 0 Then .SelectedIndex = 0
                    ' This count comes back on postback as OldSeqs and sets how many rows the
                    ' shift loop moves.
                    OldSeqs.Value = CStr(.Items.Count)
                    Dim s As Short
                    For s = 0 To myTb.Rows.Count - 1
                        ' Item s matches row s because the options were bound from this table in
                        ' order; each row's OfType, SubItems and OldSequence are stored as option
                        ' attributes.
                        .Items(s).Attributes.Add("label", myTb.Rows(s).Item("OfType").ToString())
                        .Items(s).Attributes.Add("title", CStr(myTb.Rows(s).Item("SubItems")))
                        .Items(s).Attributes.Add("oldseq", CStr(myTb.Rows(s).Item("OldSequence")))
                        If IsDBNull(myTb.Rows(s).Item("OfType")) = True Then
                            Mul_SelSrc.Items(s).Value = "#null"
                        End If
                    Next
                End With
            End If
            myCn.Close()
        End If
    End Sub
End Class
