Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports GARRAVEXLibrary
Imports System.IO

Partial Public Class File_3Hmisaffiche
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Builds a form that adds an entry to the target whose ID is stored in the system parameter
    ''' gAID. On first load it checks that this parameter is set, fills in a default author and
    ''' date, and binds the two dropdown lists. On submit it reads the parameter again and copies
    ''' the form fields into an AddFile instance. It then writes either the uploaded file or the
    ''' posted TxtBox content as .htm, and sends back script that refreshes the opener and closes
    ''' the dialog.
    ''' </summary>
    Dim clpub As New ClsPub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Buffering, an already-expired date and the no-cache headers stop the browser from
        ' reusing a cached copy of the form.
        Response.Buffer = True
        Response.ExpiresAbsolute = Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")

        If Not (Page.IsPostBack) Then
            ' GetID is called here for its check. When gAID is empty, it writes an alert and ends
            ' the response, so the form never renders.
            Dim AID As Integer = GetID()
            Dim dd As New GARRAVEX_Table
            Author.Value = dd.UserCName
            FileDate.Value = Now.ToShortDateString
            '密级
            MJID.DataSource = dd.T_MiJi_Get()
            MJID.DataTextField = "Name"
            MJID.DataValueField = "MjID"
            MJID.DataBind()
            ' The last bound item becomes the default choice. If the list is empty, the index is
            ' -1 and nothing is selected.
            MJID.SelectedIndex = MJID.Items.Count - 1
            Emy.DataSource = dd.T_Emy_Get
            Emy.DataTextField = "Emergency"
            Emy.DataValueField = "Emergency"
            Emy.DataBind()
            Emy.SelectedIndex = Emy.Items.Count - 1
            ' The page's client-side setTextValue script runs before the button posts back.
            SubMit.Attributes.Add("onclick", "setTextValue();")
        End If
    End Sub
    Function GetID() As Integer
        Dim sAID As String
        Dim getSysop As New ZaltaTro.ClTo_G.Cls_GetSysPara

        getSysop.SysPara = "gAID"

        sAID = getSysop.GetSysPara(clpub.cnQuatatix)
        ' An empty parameter means no target is configured, and Response.End stops page processing
        ' here.
        If sAID = "" Then
            Response.Write("<script>alert('请先设置公告箱');window.close();</script>")
            Response.End()
            Return 0
        Else
            Return CType(sAID, Integer)
        End If
    End Function

    Private Sub Closet_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Closet.ServerClick
        Response.Write("<script>window.close();</script>")
        Response.End()
    End Sub

    Private Sub SubMit_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SubMit.ServerClick
        Dim sAID As String
        Dim getSysop As New ZaltaTro.ClTo_G.Cls_GetSysPara
        getSysop.SysPara = "gAID"
        sAID = getSysop.GetSysPara(clpub.cnQuatatix)
        ' The parameter is read again on every submit instead of being kept from the first load,
        ' so a value cleared in the meantime still blocks the save.
        If sAID = "" Then
            Response.Write("<script>alert('请先设置公告箱');window.close();</script>")
            Response.End()
        Else
            Dim AID As Integer = CType(sAID, Integer)
            If UPDataFile.Value <> "" Then
                Dim ClsF As New AddFile(AID)
                If Subject.Value <> "" Then
                    ClsF.Subject = Subject.Value
                Else
                    ' With no subject typed, the upload's file name without its extension is used.
                    ' For example, report.doc gives report.
                    ClsF.Subject = IO.Path.GetFileNameWithoutExtension(Request.Files("UPDataFile").FileName)
                End If
                ClsF.Tag = Tag.Value
                ClsF.FileDate = CDate(FileDate.Value)
                ClsF.Author = Author.Value
                ClsF.Description = Description.Value
                ClsF.MjID = CInt(MJID.Value)
                ClsF.Emergency = Emy.Value
                ClsF.WriteFile(Request.Files("UPDataFile"))
            Else
                Dim clsF As New AddFile(AID)
                clsF.Tag = Tag.Value
                clsF.FileDate = CDate(FileDate.Value)
                clsF.Author = Author.Value
                clsF.Subject = Subject.Value
                clsF.MjID = CInt(MJID.Value)
                clsF.Emergency = Emy.Value
                clsF.Description = Description.Value
                ' With no file chosen, the posted TxtBox field is saved with a .htm extension.
                ' Here Subject is used exactly as typed, even when it is empty.
                clsF.WriteFile(Request("TxtBox"), ".htm")
            End If
            ' The script works through window.dialogArguments. Unless the opener's AddFlag element
            ' has ptype fl, it sets AddFlag to 3 and resubmits the first form in the right frame.
            ' Any script error falls through to closing the dialog.
            Response.Write("<script>" & _
                                      "try{var type=window.dialogArguments.document.all(""AddFlag"").getAttribute(""ptype"");" & vbCrLf)
            Response.Write("if(type!=""fl""){window.dialogArguments.document.all(""AddFlag"").value=3;" & vbCrLf)
            Response.Write("window.dialogArguments.parent.right.document.forms[0].submit();}" & vbCrLf)
            Response.Write("}catch(e){window.close();}window.close();</script>")
        End If
    End Sub
End Class
