' Shows the statistics of the category given by the CID query value and runs grouped totals for it
' on request. Page_Load turns off caching, reads the category summary through clpub, and fills the
' count labels, turning the byte total into a readable size. It also sets the default creator and
' date range, but only on the first load. Button1_Click reads the same CID and maps the radio
' buttons and dates onto a Cls_AutoTotalF request, then binds the returned table to DataGrid1,
' whose ItemDataBound handler puts a row number in each data row.
Imports ZaltaTro
Imports GARRAVEX

Partial Class Property_tjxinxi
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Shared by the load steps: it supplies the connection and the Gca object used to read the
    ''' category.
    ''' </summary>
    Private clpub As New ClsPub

    ''' <summary>
    ''' Sets an expiry in the past and no-cache headers so that the browser fetches the statistics
    ''' again on each visit.
    ''' </summary>
    Private Sub SetPageNoCache()
        Response.Buffer = True
        Response.ExpiresAbsolute = Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
    End Sub
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        SetPageNoCache()
        Dim LngCID As Long
        Dim Cnn As System.Data.SqlClient.SqlConnection
        Dim Cls_G_Category As ClTo_G.Cls_GetCategoryInfo

        LngCID = CLng(Request.QueryString("CID"))
        With clpub
            Cnn = .cnQuatatix
            Try
            .Gca.CID = LngCID
            Dim dt As DataTable = .Gca.GetCatalog(Cnn)
            If dt IsNot Nothing Then
                Subject.Text = dt.Rows(0).Item("Subject")

                Cls_G_Category = New ClTo_G.Cls_GetCategoryInfo
                Cls_G_Category.CID = CInt(LngCID)            '设置待获取信息的目录编号
                dt = Cls_G_Category.GetCategoryInfo(Cnn)      '获取目录信息
                If dt.Rows.Count > 0 Then
                    With dt.Rows(0)
                        ' DBNull becomes 0 so that each label shows a number and Size.Text can be
                        ' parsed on the next steps.
                        CategoryCounts.Text = IIf(IsDBNull(.Item("CategoryCounts")), 0, .Item("CategoryCounts"))       '子类目统计
                        CategoryCount.Text = IIf(IsDBNull(.Item("CategoryCount")), 0, .Item("CategoryCount"))           '档案盒统计
                        FolderCount.Text = IIf(IsDBNull(.Item("FolderCount")), 0, .Item("FolderCount"))                '案卷统计
                        ArchiveCount.Text = IIf(IsDBNull(.Item("ArchiveCount")), 0, .Item("ArchiveCount"))             '文件统计
                        FileCount.Text = IIf(IsDBNull(.Item("FileCount")), 0, .Item("FileCount"))                       '附属文件统计
                        Pages.Text = IIf(IsDBNull(.Item("Pages")), 0, .Item("Pages"))                                   '页数统计
                        Size.Text = IIf(IsDBNull(.Item("Size")), 0, .Item("Size"))                                      '卷内文件大小

                        ' The raw byte count is read back from the label. The unit is chosen by
                        ' size: 5,000,000 is at least 1048576 but below Integer.MaxValue, so it
                        ' shows as 5000000/1048576 = 4.77 MB.
                        Dim tmp As Long = CLng(Size.Text)
                        If tmp < 1024 Then
                            Size.Text = tmp & " Byte"
                        ElseIf tmp < 1048576 Then       'Byte->KB留两位小数 | 1KB=1024Byte
                            Size.Text = Math.Round(CDbl(tmp / 1024), 2) & " KB"
                        ElseIf tmp < Integer.MaxValue Then  '小于Integer.MaxValue时以MB显示,留两位小数 | 1MB=1024KB
                            Size.Text = Math.Round(CDbl(tmp / (1024 * 1024)), 2) & " MB"
                        Else                                 '其余以GB显示,留两位小数 | 1GB=1024MB
                            Size.Text = Math.Round(CDbl(tmp / (1024 * 1024 * 1024)), 2) & " GB"
                        End If

                    End With
                End If
            End If
            Finally
                ' Runs whether or not reading the category fails, so the connection is closed on
                ' every path.
                Cnn.Close()
            End Try
        End With

        '// 改变 Radiobutton 的样式
        RadioButton3.Attributes.Add("onclick", "Setdisabled()")
        RadioButton4.Attributes.Add("onclick", "Setdisabled()")
        RadioButton5.Attributes.Add("onclick", "Setdisabled()")

        ' 首次载入页面显示默认信息
        If Not Page.IsPostBack Then
            ' These defaults are set only on the first load, so dates the user types are kept
            ' across postbacks.
            Text2.Value = Now.AddYears(-1).ToShortDateString
            Text3.Value = Now.ToShortDateString

            '显示计算者姓名
            Dim RC As New UserConn.UserConn
            TextBox1.Text = RC.UserCName
        End If
    End Sub

    Protected Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' 统计条件
        Dim LngCID As Long
        LngCID = CLng(Request.QueryString("CID"))

        Dim Cnn As System.Data.SqlClient.SqlConnection
        Dim dt As DataTable
        Dim RC As New UserConn.UserConn

        Dim total As New ClTo_A.Cls_AutoTotalF

        total.CID = LngCID
        total.OperationUid = RC.UserUID
        total.Password = RC.UserPsw
        total.CreatorF = ""
        ' These wide defaults apply unless RadioButton5 is checked, which replaces them with the
        ' creator and dates the user typed.
        total.Sdate = Now.AddYears(-100)    ' 默认最小日期
        total.Edate = Now                   ' 默认的最大日期为今天

        ' 统计类型
        If RadioButton1.Checked Then
            total.TP = CShort("1")       '统计类型(1表目录,2表案卷,3表档案盒,4表文件,5表附属文件,6表页数) 1|2
        Else
            total.TP = CShort("2")
        End If

        ' 统计方式
        If RadioButton3.Checked Then
            total.TM = CShort("2")      '统计方式(1密级,2保管期限,3时间相关)
            Label1.Text = "按保管期限分年度统计结果"
        ElseIf RadioButton4.Checked Then
            total.TM = CShort("1")
            Label1.Text = "按密级分年度统计结果"
        ElseIf RadioButton5.Checked Then
            total.TM = CShort("3")

            Label1.Text = "按创建者和创建日期统计结果"

            ' 设置条件
            total.CreatorF = TextBox1.Text
            Try
                total.Sdate = CDate(Text2.Value)
                ' Adding 23:59:59 lets records from any time on the end day match.
                total.Edate = CDate(Text3.Value & " 23:59:59")
            Catch ex As Exception
                ' If either date fails to parse, an alert is written and the handler exits before
                ' any database call.
                Response.Write("<script>alert(" & """" & "输入的日期格式不正确!" & """" & ");</script>")
                Exit Sub
            End Try
        End If

        Cnn = RC.GetSqlDBconn

        ' 调用统计
        dt = total.AutoTotalF(Cnn)
        ' The connection is closed once the table is returned, because the grid binds from the
        ' DataTable in memory.
        Cnn.Close()
        ' An empty result shows an alert, but the empty table is still bound, so any earlier rows
        ' are cleared.
        If dt.Rows.Count = 0 Then
            Response.Write("<script>alert(" & """" & "没找到任何统计信息!" & """" & ");</script>")
        End If
        DataGrid1.DataSource = dt
        DataGrid1.DataBind()

    End Sub

    Protected Sub DataGrid1_ItemDataBound(ByVal sender As System.Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles DataGrid1.ItemDataBound
        ' Only Item and AlternatingItem rows get a number, so the header and footer are left out.
        If (e.Item.ItemType = ListItemType.Item Or _
           e.Item.ItemType = ListItemType.AlternatingItem) And _
           (e.Item.ItemType <> ListItemType.EditItem) Then
            Dim Item_Index As New System.Web.UI.HtmlControls.HtmlGenericControl
            ' ItemIndex starts at zero, so the third data row (index 2) shows 3.
            Item_Index.InnerHtml = e.Item.ItemIndex + 1
            e.Item.Cells(0).Controls.Add(Item_Index)
        End If
    End Sub
End Class
