Imports ZaltaTro
Imports ZaltaTro.ClTo_G
Imports ZaltaTro.ClTo_U

Public Class Property_Card_TDW
    Inherits System.Web.UI.Page
    Private clPub As New ClsPub
    ''' <summary>
    ''' Record ID taken from the ItemID query string; Page_Load stops before loading anything when
    ''' it is zero, and Page_Save writes back to this ID.
    ''' </summary>
    Protected CID As Long
    ''' <summary>
    ''' tType holds the posted tType field, which selects the save path. sRela holds the Rela text:
    ''' the part before '#', the related ID between '#' and '*', and the part after '*'.
    ''' </summary>
    Dim tType As String, sRela As String
    ''' <summary>
    ''' Assigned at the start of Page_Load on both the load and the save path, used by every lookup
    ''' and update, and closed in Page_Unload.
    ''' </summary>
    Dim cnn As SqlClient.SqlConnection
#Region " Web 窗体设计器生成的代码 "

    Protected WithEvents txtPath As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LabSubject As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtSubject As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator1 As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents LabFileDate As Global.System.Web.UI.WebControls.Label
    Protected WithEvents RangeValidator1 As Global.System.Web.UI.WebControls.RangeValidator
    Protected WithEvents txtFileDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LabZTC As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtZTC As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LabFLH As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtFLH As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LabGeogID As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtGeogID As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LabAuthor As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtAuthor As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LabTag As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtTag As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LabMj As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdMj As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents LabRela As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdRela As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents LabState As Global.System.Web.UI.WebControls.Label
    Protected WithEvents cmdState As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents LabSequence As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtSequence As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents LabDescription As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtDescription As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Ifm_LstGL As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents FormBZ As Global.System.Web.UI.HtmlControls.HtmlForm

#End Region

    ''' <summary>
    ''' Fills the Mj, State and Rela dropdowns from lookup tables and preselects the values stored
    ''' in the row. tMjID is reused in turn for the Mj ID, the State ID and the related ID.
    ''' </summary>
    Private Sub GetCmd(ByRef tRow As DataRow)
        Dim i As Int16, j As Int16
        ' A null MjID falls back to 5. The check below compares each lookup row's MjID with it,
        ' and a later matching row overrides an earlier one.
        Dim tMjID As String = IIf(IsDBNull(tRow("MjID")), 5, tRow("MjID"))
        Dim clMj As New ZaltaTro.ClTo_G.Cls_GetMj
        Dim tDat As DataTable = clMj.GetMj(cnn)

        For i = 0 To tDat.Rows.Count - 1
            Me.cmdMj.Items.Add(tDat.Rows(i).Item("Name"))
            j = Me.cmdMj.Items.Count - 1
            Me.cmdMj.Items(j).Value = tDat.Rows(i).Item("MjID")
            If tMjID = tDat.Rows(i).Item("MjID") Then Me.cmdMj.SelectedIndex = j
        Next

        ' A null State falls back to 0. SelectedValue is set before DataBind, so the list applies
        ' it once it is bound.
        tMjID = IIf(IsDBNull(tRow("State")), 0, tRow("State"))
        Dim clState As New ZaltaTro.ClTo_G.Cls_GetState
        tDat = clState.GetState(cnn)
        With Me.cmdState
            .DataSource = tDat
            .DataTextField = "StateName"
            .DataValueField = "ID"
            .SelectedValue = tMjID
            .DataBind()
        End With

        ' An empty Rela, or one without '#', is replaced by the template " | # *". In the empty
        ' case tMjID stays "", and in the no-'#' case it keeps the raw text.
        tMjID = IIf(IsDBNull(tRow("Rela")), "", tRow("Rela"))
        If tMjID = "" Then
            sRela = " | # *"
        Else
            sRela = tMjID
            If sRela.IndexOf("#"c) = -1 Then
                sRela = " | # *"
            Else
                ' The related ID is the text between the first '#' and the next '*'. For "A#12*B"
                ' this gives Val("12") = 12, stored as "12"; for "A#*B" it gives "0".
                tMjID = Val((sRela.Split("#"c))(1).Split("*"c)(0))
            End If
        End If

        Dim clRela As New ZaltaTro.ClTo_G.Cls_GetRelaSele
        clRela.CID = CID
        tDat = clRela.GetRelaSele(cnn)

        For i = 0 To tDat.Rows.Count - 1
            Me.cmdRela.Items.Add(tDat.Rows(i).Item("Subject"))
            j = Me.cmdRela.Items.Count - 1
            Me.cmdRela.Items(j).Value = tDat.Rows(i).Item("ID")
            If tMjID = tDat.Rows(i).Item("ID").ToString Then Me.cmdRela.SelectedIndex = j
        Next

        ' A blank item is appended last, and its Value carries the whole sRela template. Page_Save
        ' finds it by position to rebuild Rela, so it must stay the final item.
        Me.cmdRela.Items.Add("")
        j = Me.cmdRela.Items.Count - 1
        Me.cmdRela.Items(j).Value = sRela

        ' If no ID matched, the list keeps its default first selection, whose value differs from
        ' tMjID, so the blank item is selected instead.
        If tMjID <> Me.cmdRela.SelectedItem.Value Then
            Me.cmdRela.SelectedIndex = j
        End If

    End Sub
    ''' <summary>
    ''' Relabels the form captions from reshName(2, CID, cnn, 0) only when clRight.isLeiXinManger is
    ''' true. It also makes the Subject caption a highlighted, clickable link to the client function
    ''' fProName(CID, 2).
    ''' </summary>
    Private Sub rptName()
        Dim preName As New ZaltaTro.ClToMod.Cls_ProName
        Dim clRight As New ClTo_G.Cls_GetRight
        clRight.ID = CID
        clRight.GetRight(cnn)

        If clRight.isLeiXinManger Then
            If preName.reshName(2, CID, cnn, 0) Then
                Me.LabAuthor.Text = preName.GetTName("Author", 0)
                Me.LabDescription.Text = preName.GetTName("Description", 0)
                Me.LabFileDate.Text = preName.GetTName("FileDate", 0)
                Me.LabFLH.Text = preName.GetTName("FLH", 0)
                Me.LabGeogID.Text = preName.GetTName("GeogID", 0)
                Me.LabMj.Text = preName.GetTName("Mj", 0)
                Me.LabSubject.Text = preName.GetTName("Subject", 0)
                Me.LabTag.Text = preName.GetTName("Tag", 0)
                Me.LabZTC.Text = preName.GetTName("ZTC", 0)
                preName.GetTName(Nothing, 0)
            End If
            Me.LabSubject.Style.Add("CURSOR", "hand")
            Me.LabSubject.Style.Add("background-color", "Yellow")
            Me.LabSubject.Attributes.Add("onclick", "javascript:window.fProName(" & CID & ",2)")
        End If
    End Sub
    ''' <summary>
    ''' Control flow: get the connection, handle a save post and stop, otherwise stop on a zero CID
    ''' or an empty path. Otherwise load the catalog row into captions, dropdowns and text boxes.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' 在此处放置用户代码以初始化页面
        cnn = clPub.cnQuatatix
        tType = Request.Form("tType")
        CID = Request.QueryString("ItemID")

        ' The save path never calls GetCmd. Page_Save therefore depends on the dropdown items
        ' restored from the postback, including the trailing blank item that holds the Rela
        ' template.
        If tType = "Save" Then
            Page_Save()
            Exit Sub
        End If

        If CID = 0 Then Exit Sub

        Dim preGetAllPath As New ZaltaTro.ClTo_G.Cls_GetAllPath
        preGetAllPath.CID = CID
        Me.txtPath.Text = preGetAllPath.GetAllPath(cnn)

        ' An empty path ends the load before the catalog row is read.
        If Me.txtPath.Text = "" Then Exit Sub

        clPub.Gca.CID = CID
        Dim Dat As DataTable = clPub.Gca.GetCatalog(cnn)
        ' Row 0 is read directly, so GetCatalog is expected to return at least one row for this
        ' CID.
        Dim tRow As DataRow = Dat.Rows(0)

        rptName()
        GetCmd(Dat.Rows(0))

        ' FileDate and Subject are read without the DBNull check applied to the other columns.
        Me.txtFileDate.Text = CDate(tRow.Item("FileDate")).ToShortDateString
        Me.txtSubject.Text = tRow.Item("Subject")
        Me.txtAuthor.Text = IIf(IsDBNull(tRow.Item("Author")), "", tRow.Item("Author"))
        Me.txtTag.Text = IIf(IsDBNull(tRow.Item("Tag")), "", tRow.Item("Tag"))
        Me.txtGeogID.Text = IIf(IsDBNull(tRow.Item("GeogID")), "", tRow.Item("GeogID"))
        Me.txtZTC.Text = IIf(IsDBNull(tRow.Item("ZTC")), "", tRow.Item("ZTC"))
        Me.txtFLH.Text = IIf(IsDBNull(tRow.Item("FLH")), "", tRow.Item("FLH"))
        Me.txtSequence.Text = IIf(IsDBNull(tRow.Item("Tier_Sequence")), "", tRow.Item("Tier_Sequence"))
        Me.txtDescription.Text = IIf(IsDBNull(tRow.Item("Description")), "", tRow.Item("Description"))
        tRow = Nothing

        ' Points the embedded frame at Card_GLXi.aspx for the same CID.
        Me.Ifm_LstGL.Attributes.Add("src", "Card_GLXi.aspx?CID=" & CID)
        ' Runs the client-side TestIsDate check when the date box loses focus.
        Me.txtFileDate.Attributes.Add("onblur", "TestIsDate(this)")
    End Sub
    ''' <summary>
    ''' Validates the subject, copies the form into Cls_UpdateCatalog, rebuilds Rela from the
    ''' dropdown and the stored template, and saves.
    ''' </summary>
    Private Sub Page_Save()
        Dim clUpdat As New ZaltaTro.ClTo_U.Cls_UpdateCatalog
        If Me.txtSubject.Text.Length = 0 Then
            ' An empty subject only shows an alert; nothing is saved.
            Response.Write("<Script>alert('主题不能为空')</Script>")
            Exit Sub
        End If
        clUpdat.CID = CID
        clUpdat.Subject = txtSubject.Text
        clUpdat.Tag = txtTag.Text
        ' An empty date is replaced with today's short date, written back into the text box before
        ' conversion.
        If Me.txtFileDate.Text = "" Then Me.txtFileDate.Text = Now.ToShortDateString
        clUpdat.FileDate = CDate(txtFileDate.Text)
        clUpdat.Author = txtAuthor.Text
        clUpdat.MjID = Me.cmdMj.SelectedValue
        ' Emergency is always saved as an empty string.
        clUpdat.Emergency = ""
        clUpdat.GeogID = txtGeogID.Text
        clUpdat.ZTC = Me.txtZTC.Text
        clUpdat.FLH = Me.txtFLH.Text
        clUpdat.Description = txtDescription.Text
        Dim i As Int16 = -1 + Me.cmdRela.Items.Count
        Dim chr As String = Me.cmdRela.Items(i).Value
        ' Clearing the blank item's value means choosing it saves an empty ID. With template " | #
        ' *" and ID 7 selected, Rela becomes " | #7*"; with the blank selected, " | #*". The
        ' template must contain both '#' and '*'.
        Me.cmdRela.Items(i).Value = ""
        clUpdat.Rela = chr.Split("#"c)(0) & "#" & Me.cmdRela.SelectedValue & "*" & chr.Split("*"c)(1)
        clUpdat.UpdateCatalog(cnn)
        ' ActionKey is set on ClsPub itself rather than on the clPub instance.
        ClsPub.ActionKey = "UpdateProperty"
        ' Increments isClose on the parent window through client script.
        Response.Write("<Script>window.parent.isClose++</Script>")
        clUpdat = Nothing
    End Sub

    ''' <summary>
    ''' Closes the connection opened in Page_Load, after either the load or the save path.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        If Not cnn Is Nothing Then
            cnn.Close()
        End If
    End Sub
End Class
