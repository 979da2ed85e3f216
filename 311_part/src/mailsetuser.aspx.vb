Partial Class ProcessMail_InterNetMail_MailSetUser
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Loads every user's mail settings from UserConfig.XML, updates the current user's row or adds
    ''' one, and writes the whole set back. The shared UserConfigLock is held from the read to the
    ''' write, so any other code using that lock cannot write the file in between and lose this
    ''' change.
    ''' </summary>
    Protected Sub SetMail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SetMail.Click
        Dim User As New GARRAVEX.UserConn.UserConn
        Dim dRows() As DataRow
        Dim mDs As New DataSet
        SyncLock ProcessMail_InterNetMailBox.UserConfigLock
        If IO.File.Exists(Request.PhysicalApplicationPath + "MailXML/UserConfig.XML") Then
            mDs.ReadXml(Request.PhysicalApplicationPath + "MailXML/UserConfig.XML")
        Else
            ' With no file yet, an empty table with the expected columns stands in, so Tables(0)
            ' and the column names below still resolve.
            mDs = BindUserDs()
        End If

        dRows = mDs.Tables(0).Select("UID='" & User.UserUID & "'")
        ' The chosen count is converted from the field's string value. When the auto box is
        ' ticked, the derived value replaces it.
        Dim n As Integer = SelectM.Value
        If CheckboxAuto.Checked Then
            n = AutoMc()
        End If
        If dRows.Length > 0 Then
            Dim ro As DataRow
            ro = mDs.Tables(0).Select("UID='" & User.UserUID & "'")(0)
            ro.Item("UID") = User.UserUID
            ro.Item("POPSer") = POPSer.Value
            ro.Item("SMTPSer") = SMTPSer.Value
            ro.Item("Address") = MailAdd.Value
            ro.Item("UserName") = MailUser.Value
            ' The password comes from the raw posted form field and is stored as it was submitted.
            ro.Item("UserPsw") = Request.Form("MailPsw")
            ro.Item("MC") = n
            ro.Item("SSL") = "Unknow"
            mDs.Tables(0).Select("UID='" & User.UserUID & "'")(0) = ro
        Else
            Dim ro As DataRow
            ro = mDs.Tables(0).NewRow
            ro.Item("UID") = User.UserUID
            ro.Item("POPSer") = POPSer.Value
            ro.Item("SMTPSer") = SMTPSer.Value
            ro.Item("Address") = MailAdd.Value
            ro.Item("UserName") = MailUser.Value
            ro.Item("UserPsw") = Request.Form("MailPsw")
            ro.Item("MC") = n
            ro.Item("SSL") = "Unknow"
            ' A row is added only when no row had this UID, so repeated saves keep one row per
            ' user.
            mDs.Tables(0).Rows.Add(ro)
        End If

        ' WriteXml rewrites the entire file from the in-memory set, rows of other users included.
        mDs.WriteXml(Request.PhysicalApplicationPath + "MailXML/UserConfig.XML")
        End SyncLock
        Response.Redirect("MailBox.aspx")
    End Sub

    ''' <summary>
    ''' Derives the count from the screen height stored in the session, or 345 when none is stored.
    ''' For example, 345 / 40 = 8.625 rounds to 9. Math.Round rounds halves to even, so 340 / 40 =
    ''' 8.5 gives 8.
    ''' </summary>
    Function AutoMc() As Integer
        Dim H As Integer
        If Session("HeightPixel") <> Nothing Then
            H = Session("HeightPixel")
        Else
            H = 345
        End If

        Dim Hp = H / 40
        Hp = Math.Round(Hp)
        Return CInt(Hp)
    End Function

    ''' <summary>
    ''' Builds the empty schema: one table with eight string columns named as SetMail_Click fills
    ''' them. MC is stored as text.
    ''' </summary>
    Function BindUserDs() As DataSet
        Dim userds As New DataSet("MyDataSet") '定义 DataSet 对象的名称
        Dim User As New DataTable("MyDataTable") '定义表名
        userds.Tables.Add(User)
        Dim col0 As DataColumn = New DataColumn("UID", Type.GetType("System.String"), "", MappingType.Element)        '添加列
        Dim col1 As DataColumn = New DataColumn("POPSer", Type.GetType("System.String"), "", MappingType.Element)
        Dim col2 As DataColumn = New DataColumn("SMTPSer", Type.GetType("System.String"), "", MappingType.Element)
        Dim col3 As DataColumn = New DataColumn("Address", Type.GetType("System.String"), "", MappingType.Element)
        Dim col4 As DataColumn = New DataColumn("UserName", Type.GetType("System.String"), "", MappingType.Element)
        Dim col5 As DataColumn = New DataColumn("UserPsw", Type.GetType("System.String"), "", MappingType.Element)
        Dim col6 As DataColumn = New DataColumn("MC", Type.GetType("System.String"), "", MappingType.Element)
        Dim col7 As DataColumn = New DataColumn("SSL", Type.GetType("System.String"), "", MappingType.Element)
        User.Columns.Add(col0)
        User.Columns.Add(col1)
        User.Columns.Add(col2)
        User.Columns.Add(col3)
        User.Columns.Add(col4)
        User.Columns.Add(col5)
        User.Columns.Add(col6)
        User.Columns.Add(col7)
        Return userds
    End Function

    ''' <summary>
    ''' Returns to the mailbox without reading or saving any settings.
    ''' </summary>
    Protected Sub ButtonC_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonC.ServerClick
        Response.Redirect("MailBox.aspx")
    End Sub
End Class
