Imports ZaltaTro.ClTo_G
Imports ZaltaTro.ClTo_U
Imports System.Data.SqlClient
Imports ZaltaTro.ClToMod
Imports ZaltaTro.ClTo_Z

Partial Public Class Property_Card_TJB
    Inherits System.Web.UI.Page
#Region "模块级变量"
    ''' <summary>
    ''' Supplies the database connection through cnQuatatix and the Gca catalog reader that both
    ''' Page_Load and dltag use to fetch the current record's row.
    ''' </summary>
    Private clPub As New ClsPub
    ''' <summary>
    ''' Record id parsed from the ItemID query string; a missing ItemID gives CLng(Nothing) = 0,
    ''' which makes Page_Load stop before filling the form. GetCmd, Page_Save and the iframe URL all
    ''' read it.
    ''' </summary>
    Protected CID As Long
    Private tType As String
    ''' <summary>
    ''' Both are read from the catalog row in Page_Load before GetCmd runs: Kind 1 makes GetCmd
    ''' offer two fixed Emergency entries, and Mode 50 or 51 helps decide whether the archive-number
    ''' row keeps its controls.
    ''' </summary>
    Protected Kind, Mode As Byte
    ''' <summary>
    ''' Relation string from the Rela column, in the form prefix#id*suffix; it falls back to " | #
    ''' *" when the column is empty or has no '#'.
    ''' </summary>
    Private sRela As String '关联
    ''' <summary>
    ''' Assigned in Page_Load and in dltag, and closed again in Page_Unload.
    ''' </summary>
    Private cnn As SqlConnection
#End Region
    ''' <summary>
    ''' Appends lookup rows to each drop-down list and preselects the entry matching tRow. Lists are
    ''' only added to, so a second call would duplicate every item. Kind must already be set.
    ''' </summary>
    Private Sub GetCmd(ByRef tRow As DataRow)
        Dim strTemp As String
        Dim iLoop1, iLoop2 As Short
        Dim myDataTable As DataTable

        ' A null period becomes 0, and the comparison below uses VB loose string/number comparison
        ' against each lookup ID.
        strTemp = IIf(IsDBNull(tRow("bgqx")), 0, tRow("bgqx"))
        Dim myClass_BGQX As New Cls_GetBGQX
        myDataTable = myClass_BGQX.GetBGQX(cnn)
        For iLoop1 = 0 To myDataTable.Rows.Count - 1
            cmdBGQX.Items.Add(myDataTable.Rows(iLoop1)("bgqx"))
            iLoop2 = cmdBGQX.Items.Count - 1
            cmdBGQX.Items(iLoop2).Value = myDataTable.Rows(iLoop1)("ID")
            If strTemp = myDataTable.Rows(iLoop1)("ID") Then
                cmdBGQX.SelectedIndex = iLoop2
            End If
        Next

        '全宗号
        strTemp = IIf(IsDBNull(tRow("QZH")), "", tRow("QZH"))
        Dim myClass_QZH2 As New Cls_GetQZH
        myDataTable = myClass_QZH2.GetQZH(cnn)
        For iLoop1 = 0 To myDataTable.Rows.Count - 1
            ' These items get no separate Value, so Value equals the shown "QZH-QZName" text, and
            ' the stored QZH must match that whole combined text to be selected.
            cmdQZH.Items.Add(myDataTable.Rows(iLoop1)("QZH") & "-" & myDataTable.Rows(iLoop1)("QZName"))
            iLoop2 = cmdQZH.Items.Count - 1
            If strTemp = cmdQZH.Items(iLoop2).Text Then
                cmdQZH.SelectedIndex = iLoop2
            End If
        Next
        ' A DropDownList reports its first item as selected when none was set, so a stored value
        ' that matched nothing is appended and selected here. Example: stored "X" not in the
        ' lookup is added as the last item with Value "X". An empty list skips this.
        If Not cmdQZH.SelectedItem Is Nothing Then
            If strTemp <> cmdQZH.SelectedItem.Text Then
                cmdQZH.Items.Add(strTemp)
                iLoop2 = cmdQZH.Items.Count - 1
                cmdQZH.SelectedIndex = iLoop2
                cmdQZH.Items(iLoop2).Value = cmdQZH.SelectedItem.Text
            End If
        End If
        ' When a value is stored, a blank option is added so the user can clear it.
        If strTemp <> "" Then cmdQZH.Items.Add("")
        '密级
        strTemp = IIf(IsDBNull(tRow("MjID")), 5, tRow("MjID"))
        Dim myClass_Mj As New Cls_GetMj
        myDataTable = myClass_Mj.GetMj(cnn)
        For iLoop1 = 0 To myDataTable.Rows.Count - 1
            cmdMj.Items.Add(myDataTable.Rows(iLoop1)("Name"))
            iLoop2 = cmdMj.Items.Count - 1
            cmdMj.Items(iLoop2).Value = myDataTable.Rows(iLoop1)("MjID")
            If strTemp = myDataTable.Rows(iLoop1)("MjID") Then
                cmdMj.SelectedIndex = iLoop2
            End If
        Next
        '状态
        strTemp = IIf(IsDBNull(tRow("State")), 0, tRow("State"))
        Dim myClass_State As New Cls_GetState
        myDataTable = myClass_State.GetState(cnn)
        For iLoop1 = 0 To myDataTable.Rows.Count - 1
            cmdState.Items.Add(myDataTable.Rows(iLoop1)("StateName")) '加一个无序时用的下面一起用
            cmdState.Items(cmdState.Items.Count - 1).Value = myDataTable.Rows(iLoop1)("ID")
            iLoop2 = cmdState.Items.Count - 1
            cmdState.Items(iLoop2).Value = myDataTable.Rows(iLoop1)("ID")
            If strTemp = myDataTable.Rows(iLoop1)("ID") Then
                cmdState.SelectedIndex = iLoop2
            End If
        Next
        '关联
        strTemp = IIf(IsDBNull(tRow("Rela")), "", tRow("Rela"))
        If strTemp = "" Then
            sRela = " | # *"
        Else
            sRela = strTemp
            ' Example: "A#12*B" yields strTemp = Val("12") = 12, used below to select the relation
            ' item with ID 12. An empty Rela leaves strTemp as "".
            If sRela.IndexOf("#"c) = -1 Then
                sRela = " | # *"
            Else
                strTemp = Val(sRela.Split("#")(1).Split("*")(0))
            End If
        End If
        '取已选的关联名称，目的为了去掉它
        Dim myGetRelaSele As New Cls_GetRelaSele
        ' The candidate relation list is fetched for this record's CID.
        myGetRelaSele.CID = CID
        myDataTable = myGetRelaSele.GetRelaSele(cnn)
        For iLoop1 = 0 To myDataTable.Rows.Count - 1
            cmdRela.Items.Add(myDataTable.Rows(iLoop1)("Subject"))
            iLoop2 = cmdRela.Items.Count - 1
            cmdRela.Items(iLoop2).Value = myDataTable.Rows(iLoop1)("ID")
            If strTemp = myDataTable.Rows(iLoop1)("ID").ToString Then
                cmdRela.SelectedIndex = iLoop2
            End If
        Next
        ' The trailing blank item carries sRela as its Value; Page_Save reads the last item to
        ' recover the prefix and suffix around the id.
        cmdRela.Items.Add("")
        iLoop2 = cmdRela.Items.Count - 1
        cmdRela.Items(iLoop2).Value = sRela
        ' If the stored id matched no item, the first item is reported as selected, its value
        ' differs, and the blank item becomes the selection.
        If strTemp <> cmdRela.SelectedItem.Value Then
            cmdRela.SelectedIndex = iLoop2
        End If
        '应急 
        strTemp = IIf(IsDBNull(tRow("Emergency")), "", tRow("Emergency"))
        ' For Kind 1 the two fixed entries replace the lookup table.
        If Kind = 1 Then '人员档案
            cmdEmergency.Items.Add("男")
            cmdEmergency.Items.Add("女")
        Else
            Dim myClass_Em As New Cls_GetEmergency
            myDataTable = myClass_Em.GetEmergency(cnn)
            For iLoop1 = 0 To myDataTable.Rows.Count - 1
                cmdEmergency.Items.Add(myDataTable.Rows(iLoop1)("Emergency"))
            Next
        End If
        For iLoop1 = 0 To cmdEmergency.Items.Count - 1
            If strTemp = cmdEmergency.Items(iLoop1).Text Then
                cmdEmergency.SelectedIndex = iLoop1
            End If
        Next
        ' A stored text not in the list is appended and selected; otherwise a blank entry is
        ' appended so the field can be cleared.
        If strTemp <> cmdEmergency.SelectedItem.Text Then
            cmdEmergency.Items.Add(strTemp)
            cmdEmergency.SelectedIndex = cmdEmergency.Items.Count - 1
        Else
            cmdEmergency.Items.Add("")
        End If
    End Sub
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置初始化页面的用户代码
        cnn = clPub.cnQuatatix

        ' Registers this page class so client script can call Gztc, Gflh and dltag.
        Ajax.Utility.RegisterTypeForAjax(GetType(Property_Card_TJB))

        tType = Request.Form("tType")
        CID = CLng(Request.QueryString("ItemID"))
        ' A save post skips all loading; Page_Save works on the control values restored from the
        ' postback.
        If tType = "Save" Then

            Page_Save()
            Exit Sub '---执行完毕，退出
        End If
        If CID = 0 Then Exit Sub
        Dim myDataTable As DataTable
        Dim myDataRow As DataRow
        '查询该文书的路径
        Dim myGetAllPath As New Cls_GetAllPath
        myGetAllPath.CID = CID
        txtPath.Text = myGetAllPath.GetAllPath(cnn)
        ' An empty path leaves the form unfilled.
        If txtPath.Text = "" Then Exit Sub
        '取第一行：为此项目的卷内数据（应在载入时就进行检查）
        clPub.Gca.CID = CID
        myDataTable = clPub.Gca.GetCatalog(cnn)
        ' Only the first row is used; the code expects the catalog query to return at least one
        ' row.
        myDataRow = myDataTable.Rows(0)

        Kind = myDataRow("Kind")
        Mode = IIf(myDataRow("Mode") Is DBNull.Value, 0, myDataRow("Mode"))

        '地名图
        Ackdt.Attributes.Add("onclick", "javascript:try{dialogArguments.open('../GeogMap/ShowMap.aspx?GeogId=' + txtGeogID.value)}catch (e){window.open('../GeogMap/ShowMap.aspx?GeogId=' + txtGeogID.value)}")
        Ackdt.Style.Add("CURSOR", "hand")

        ' Runs after Kind is set because the Emergency list depends on it.
        GetCmd(myDataTable.Rows(0))
        If Not IsDBNull(myDataRow("FileDate")) Then
            txtFileDate.Text = CDate(myDataRow("FileDate")).ToShortDateString()
        End If
        txtSubject.Text = myDataRow("Subject")
        txtAuthor.Text = IIf(IsDBNull(myDataRow("Author")), "", myDataRow("Author"))
        txtTag.Text = IIf(IsDBNull(myDataRow("Tag")), "", myDataRow("Tag"))
        txtGeogID.Text = IIf(IsDBNull(myDataRow("GeogID")), "", myDataRow("GeogID"))
        txtPages.Text = IIf(IsDBNull(myDataRow("Pages")), 0, myDataRow("Pages"))
        txtQuantity.Text = IIf(IsDBNull(myDataRow("Quantity")), 0, myDataRow("Quantity"))

        txtArchiveNO.Text = IIf(IsDBNull(myDataRow("ArchiveNO")), "", myDataRow("ArchiveNO"))
        txtZTC.Text = IIf(IsDBNull(myDataRow("ZTC")), "", myDataRow("ZTC"))
        txtFLH.Text = IIf(IsDBNull(myDataRow("FLH")), "", myDataRow("FLH"))
        txtTier_Sequence.Text = IIf(IsDBNull(myDataRow("Tier_Sequence")), "", myDataRow("Tier_Sequence"))
        txtDescription.Text = IIf(IsDBNull(myDataRow("Description")), "", myDataRow("Description"))

        ' A suffix that starts with '#' but is not "#Archive" blanks Pages and Quantity and makes
        ' them read-only; "#Archive" or a suffix without a leading '#' keeps them editable.
        If myDataRow("Suffix").ToString.IndexOf("#"c) = 0 And myDataRow("Suffix").ToString <> "#Archive" Then
            '非案卷则将这一列设为不可写
            txtPages.Text = ""
            txtPages.ReadOnly = True
            txtQuantity.Text = ""
            txtQuantity.ReadOnly = True
        End If

        ' Only Mode 50 or 51 combined with suffix "#Archive" or a suffix starting with '.' keeps
        ' the controls inside TRlabarchiveno; every other case removes them.
        If ((Mode = 50 Or Mode = 51) And (myDataRow("Suffix") = "#Archive" Or myDataRow("Suffix").ToString.IndexOf("."c) = 0)) Then
            '新标准卷内文件
        Else
            TRlabarchiveno.Controls.Clear()
        End If
        myDataRow = Nothing '释放所引用
        txtTag.Attributes.Add("onDblClick", "JavaScript:onFileAutoNo()")
        txtAuthor.Attributes.Add("onDblClick", "JavaScript:onAuthorNo()")

        '加载“更多全宗”用户控件
        Ifm_LstGL.Attributes.Add("src", "Card_GLXi.aspx?CID=" & CID)
        '日期检查
        txtFileDate.Attributes.Add("onblur", "TestIsDate(this)")
    End Sub
    ''' <summary>
    ''' Copies the form into Cls_UpdateCatalog and writes it back. An empty subject only writes an
    ''' alert script and skips the update.
    ''' </summary>
    Private Sub Page_Save()
        Dim Rx As Short
        Dim strGL As String
        Dim upClass As New Cls_UpdateCatalog
        If txtSubject.Text.Length = 0 Then
            Response.Write("<Script>alert('主题不能为空')</Script>")
            Exit Sub
        End If

        With upClass
            .CID = CID
            .Subject = txtSubject.Text
            .Tag = txtTag.Text
            ' An empty date is replaced by today's date, which is also written back into the
            ' textbox.
            If txtFileDate.Text = "" Then txtFileDate.Text = Now.ToShortDateString()
            .FileDate = CDate(txtFileDate.Text)
            .Author = txtAuthor.Text
            .MjID = cmdMj.SelectedValue
            .Emergency = cmdEmergency.SelectedItem.Text

            ' Val returns 0 for blank or non-numeric text, so the blanked read-only fields save as
            ' 0.
            .Quantity = Val(txtQuantity.Text)
            .Pages = Val(txtPages.Text)
            .GeogID = txtGeogID.Text

            ' For lookup-built items this value is the combined "QZH-QZName" text.
            .QZH = cmdQZH.SelectedValue
            .ZTC = txtZTC.Text
            .FLH = txtFLH.Text

            .Description = txtDescription.Text
            .BGQX = cmdBGQX.SelectedValue
            Rx = cmdRela.Items.Count - 1
            strGL = cmdRela.Items(Rx).Value
            ' Clearing the blank item's Value makes SelectedValue "" when the blank is chosen,
            ' instead of the whole old relation string.
            cmdRela.Items(Rx).Value = ""
            ' Example: old value "A#12*B" with ID 7 selected gives "A#7*B". Appending "*" before
            ' splitting keeps index 1 valid: the default " | # *" with the blank selected gives "
            ' | #*".
            .Rela = strGL.Split("#")(0) & "#" & cmdRela.SelectedValue & "*" & (strGL & "*").Split("*")(1)

            .UpdateCatalog(cnn)
            ' Sets the shared ActionKey and increments isClose on the parent window as the save
            ' signal.
            ClsPub.ActionKey = "UpdateProperty"
            Response.Write("<Script>window.parent.isClose++</Script>")
        End With
    End Sub
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function Gztc(ByVal temp As String) As String
        Dim myZTCby As New Cls_ZTCby
        myZTCby.Temp = temp
        If myZTCby.ZTCby(clPub.cnQuatatix) <> 0 Then
            Gztc = myZTCby.ZTC
        Else
            Gztc = ""
        End If
        clPub.cnQuatatix.Close()
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function Gflh(ByVal temp As String) As String
        Dim myZTCby As New Cls_ZTCby
        myZTCby.Temp = temp
        If myZTCby.ZTCby(clPub.cnQuatatix) <> 0 Then
            Gflh = myZTCby.FLH
        Else
            Gflh = ""
        End If
        clPub.cnQuatatix.Close()
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function dltag(ByVal CID As Long, ByVal Tag As String) As Boolean

        If ClsPub.DolikeTag = True Then
            Dim DataTable1 As DataTable
            cnn = clPub.cnQuatatix
            '取出本级的pid
            clPub.Gca.CID = CID
            DataTable1 = clPub.Gca.GetCatalog(cnn)

            Dim myUniqueName As New Cls_UniqueName
            myUniqueName.PID = DataTable1.Rows(0)("PID")
            myUniqueName.CID = CID
            myUniqueName.Suffix = "Tag"
            myUniqueName.Subject = Tag
            myUniqueName.UniqueName(cnn)
            cnn.Close()
            If myUniqueName.Subject = Tag Then
                dltag = False
            Else
                dltag = True
            End If
        Else
            dltag = False
        End If

    End Function

    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        ' Closes the connection taken in Page_Load; it stays Nothing when the request never
        ' assigned it.
        If Not cnn Is Nothing Then cnn.Close()
    End Sub

    ''' <summary>
    ''' These handlers are empty, so changing these controls triggers no server-side action.
    ''' </summary>
    Protected Sub cmdEmergency_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEmergency.SelectedIndexChanged

    End Sub

    Protected Sub cmdQZH_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdQZH.SelectedIndexChanged

    End Sub

    Protected Sub txtGeogID_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGeogID.TextChanged

    End Sub

    Protected Sub txtTier_Sequence_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTier_Sequence.TextChanged

    End Sub
End Class
