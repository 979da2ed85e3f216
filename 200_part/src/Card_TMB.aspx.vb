Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class Property_Card_TMB
    Inherits System.Web.UI.Page

    Private clPub As New ClsPub
    Protected CID As Long
    ''' <summary>
    ''' tType holds the posted command, and sRela keeps the item's Rela string in the form
    ''' prefix#ID*suffix, or the default " | # *" when the stored value is empty or has no '#'.
    ''' </summary>
    Private tType, sRela As String
    Private cnn As SqlConnection
    ''' <summary>
    ''' Fills the classification, state and relation lists from the catalog row and selects the
    ''' entries that match the row's values; cnn and CID must be set before it is called.
    ''' </summary>
    Private Sub GetCmd(ByRef tRow As DataRow)
        ' A null MjID falls back to 5; the value is held as a string and compared with each row's
        ' MjID.
        Dim tName As String = IIf(IsDBNull(tRow.Item("MjID")), 5, tRow.Item("MjID"))
        Dim Gcm As New ZaltaTro.ClTo_G.Cls_GetMj
        Dim tTable As DataTable = Gcm.GetMj(cnn)
        Dim iItem As Int16
        For iItem = 0 To tTable.Rows.Count - 1
            cmdMj.Items.Add(tTable.Rows(iItem).Item("Name"))
            cmdMj.Items(cmdMj.Items.Count - 1).Value = tTable.Rows(iItem).Item("MjID")
            If tName = tTable.Rows(iItem).Item("MjID") Then
                cmdMj.SelectedIndex = cmdMj.Items.Count - 1
            End If
        Next
        ' A null State becomes 0; it is assigned to SelectedValue before DataBind runs.
        tName = IIf(IsDBNull(tRow.Item("State")), 0, tRow.Item("State"))
        Dim tGcs As New ZaltaTro.ClTo_G.Cls_GetState
        tTable = tGcs.GetState(cnn)
        With cmdState
            .DataSource = tTable
            .DataTextField = "StateName"
            .DataValueField = "ID"
            .SelectedValue = tName
            .DataBind()
        End With

        tName = IIf(IsDBNull(tRow.Item("Rela")), "", tRow.Item("Rela"))
        If tName = "" Then
            sRela = " | # *"
        Else
            sRela = tName
            '取工作类型,只选其中之一.
            If sRela.IndexOf("#"c) = -1 Then
                ' Without a '#' the default template replaces the stored value, while tName keeps
                ' the raw string and is compared as-is with the relation IDs.
                sRela = " | # *"
            Else
                ' For Rela "A#12*B" the text after '#' is "12*B", the part before '*' is "12", and
                ' Val gives 12, which is then matched against each relation ID.
                tName = sRela.Split("#"c)(1)
                tName = Val(tName.Split("*"c)(0))
            End If
        End If
        Dim Grs As New ZaltaTro.ClTo_G.Cls_GetRelaSele
        Grs.CID = CID
        tTable = Grs.GetRelaSele(cnn)
        For iItem = 0 To tTable.Rows.Count - 1
            Me.cmdRela.Items.Add(tTable.Rows(iItem).Item("Subject"))
            cmdRela.Items(cmdRela.Items.Count - 1).Value = tTable.Rows(iItem).Item("ID")
            If tName = tTable.Rows(iItem).Item("ID").ToString Then
                cmdRela.SelectedIndex = cmdRela.Items.Count - 1
            End If
        Next
        ' A blank last entry is added whose Value carries the whole Rela string, so Page_Save can
        ' rebuild Rela from it on postback; it is selected when the selected entry's value differs
        ' from tName.
        cmdRela.Items.Add("")
        cmdRela.Items(cmdRela.Items.Count - 1).Value = sRela
        If tName <> cmdRela.SelectedItem.Value Then
            cmdRela.SelectedIndex = cmdRela.Items.Count - 1
        End If
    End Sub


    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        cnn = clPub.cnQuatatix
        tType = Request.Form("tType")
        CID = Request.QueryString("ItemID")
        ' A posted tType of "Save" runs the save and skips reloading the fields.
        If tType = "Save" Then
            Page_Save()
            Exit Sub
        End If
        ' A missing or zero ItemID, or an empty path, ends the load before the catalog row is
        ' read.
        If CID = 0 Then Exit Sub
        Dim iTable As DataTable
        Dim Gcp As New ZaltaTro.ClTo_G.Cls_GetAllPath
        Gcp.CID = CID
        Me.txtPath.Text = Gcp.GetAllPath(cnn)
        If Me.txtPath.Text = "" Then Exit Sub
        clPub.Gca.CID = CID
        iTable = clPub.Gca.GetCatalog(cnn)
        Dim tRow As DataRow = iTable.Rows(0)
        GetCmd(iTable.Rows(0))
        Me.txtFileDate.Text = CDate(tRow("FileDate")).ToShortDateString
        Me.txtSubject.Text = tRow.Item("Subject")
        Me.txtAuthor.Text = IIf(IsDBNull(tRow.Item("Author")), "", tRow.Item("Author"))
        Me.txtTag.Text = IIf(IsDBNull(tRow.Item("Tag")), "", tRow.Item("Tag"))
        Me.txtGeogID.Text = IIf(IsDBNull(tRow.Item("GeogID")), "", tRow.Item("GeogID"))
        Me.txtPages.Text = IIf(IsDBNull(tRow.Item("Pages")), 0, tRow.Item("Pages"))
        Me.txtQuantity.Text = IIf(IsDBNull(tRow.Item("Quantity")), 0, tRow.Item("Quantity"))
        Me.txtZTC.Text = IIf(IsDBNull(tRow.Item("ZTC")), "", tRow.Item("ZTC"))
        Me.txtFLH.Text = IIf(IsDBNull(tRow.Item("FLH")), "", tRow.Item("FLH"))
        Me.txtSequence.Text = IIf(IsDBNull(tRow.Item("Tier_Sequence")), "", tRow.Item("Tier_Sequence"))
        Me.txtDescription.Text = IIf(IsDBNull(tRow.Item("Description")), "", tRow.Item("Description"))
        Me.txtEmergency.Text = IIf(IsDBNull(tRow.Item("Emergency")), "", tRow.Item("Emergency"))
        ' The remaining count is Quantity minus Pages, so 10 and 3 give 7.
        Me.txtQNum.Text = Val(Me.txtQuantity.Text) - Val(Me.txtPages.Text)
        Dim Ggm As New ZaltaTro.ClTo_G.Cls_GetGoodsMaxMin
        Ggm.CID = CID
        iTable = Ggm.GetGoodsMaxMin(cnn)
        ' Max and min are filled only when at least one row comes back.
        If iTable IsNot Nothing AndAlso iTable.Rows.Count > 0 Then
            Me.txtQMax.Text = iTable.Rows(0).Item("maxquantity")
            Me.txtQMin.Text = iTable.Rows(0).Item("minquantity")
        End If
        ' The frame below is pointed at the list page for the same item ID, and the date box is
        ' checked in the browser when it loses focus.
        Me.Ifm_LstGL.Attributes.Add("src", "Card_GLXi.aspx?CID=" & CID)
        Me.txtFileDate.Attributes.Add("onblur", "TestIsDate(this)")
    End Sub
    Private Sub Page_Save()
        Dim Gup As New ZaltaTro.ClTo_U.Cls_UpdateCatalog
        ' An empty subject stops the save with a browser alert, before any data is read or
        ' written.
        If Me.txtSubject.Text.Length = 0 Then
            Response.Write("<Script>alert('主题不能为空')</Script>")
            Exit Sub
        End If
        clPub.Gca.CID = CID
        ' The row is read again so Pages and Quantity are saved from the stored values, not from
        ' the text boxes.
        Dim iTable As DataTable = clPub.Gca.GetCatalog(cnn)
        With Gup
            .CID = CID
            .Subject = Me.txtSubject.Text
            .Tag = Me.txtTag.Text
            ' An empty date defaults to today before the format check.
            If Me.txtFileDate.Text = "" Then
                Me.txtFileDate.Text = Now().ToShortDateString
            End If
            If Not IsDate(Me.txtFileDate.Text) Then
                Response.Write("<Script>alert('日期格式不正确')</Script>")
                Exit Sub
            End If
            .FileDate = CDate((Me.txtFileDate.Text))
            .Author = Me.txtAuthor.Text
            .MjID = Me.cmdMj.SelectedValue
            .Emergency = Me.txtEmergency.Text
            .Pages = IIf(IsDBNull(iTable.Rows(0).Item("Pages")), 0, iTable.Rows(0).Item("Pages"))
            .Quantity = IIf(IsDBNull(iTable.Rows(0).Item("Quantity")), 0, iTable.Rows(0).Item("Quantity"))
            .GeogID = Me.txtGeogID.Text
            .ZTC = Me.txtZTC.Text
            .FLH = Me.txtFLH.Text
            .Description = Me.txtDescription.Text
            ' The last entry is the blank one that holds the Rela template.
            Dim tItem As Int16 = cmdRela.Items.Count - 1
            Dim sRela As String = cmdRela.Items(tItem).Value

            ' Clearing its value first makes SelectedValue empty when the blank entry is chosen,
            ' instead of returning the template.
            cmdRela.Items(tItem).Value = ""
            ' Keeps the text before the first '#' and the text between the first and second '*',
            ' and inserts the chosen ID: template "A#12*B" with ID 7 gives "A#7*B", and the
            ' default " | # *" with the blank entry gives " | #*".
            .Rela = sRela.Split("#"c)(0) & "#" & cmdRela.SelectedValue & "*" & sRela.Split("*"c)(1)
            .UpdateCatalog(cnn)
        End With
        Dim GuGms As New ZaltaTro.ClTo_U.Cls_UpdateGoodsMaxMin
        With GuGms
            .CID = CID
            .MaxQuantity = Val(Me.txtQMax.Text)
            .MinQuantity = Val(Me.txtQMin.Text)
            .UpdateGoodsMaxMin(cnn)
        End With
        ' ActionKey is set on the class itself, and the written script then increments the parent
        ' window's isClose counter.
        ClsPub.ActionKey = "UpdateProperty"
        Response.Write("<Script>window.parent.isClose++</Script>")
    End Sub
    ''' <summary>
    ''' Closes the connection at the end of each request, including requests that take the save
    ''' path.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        If cnn IsNot Nothing Then
            cnn.Close()
        End If
    End Sub

    Protected Sub txtEmergency_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEmergency.TextChanged

    End Sub

End Class
