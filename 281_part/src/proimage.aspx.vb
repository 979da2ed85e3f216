Imports System.Web.UI.WebControls
Imports ZaltaTro.ClToMod

Partial Class Property_ProImage
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Item identifier taken from the ItemID query string. A zero value sends Page_Load down the
    ''' early-return branch that shows the deleted-item icon.
    ''' </summary>
    Private CID As Long
    ''' <summary>
    ''' Page_Load sets this connection and Page_Unload closes it, so every data call in between uses
    ''' the same connection.
    ''' </summary>
    Private cnn As SqlClient.SqlConnection
    Private iGARRAVEX As GARRAVEX.ICO.GetCreat = New GARRAVEX.ICO.GetCreat
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The query-string text is converted implicitly to Long, so an absent ItemID key gives 0.
        CID = Request.QueryString.Item("ItemID")
        Dim _Belnezo As ClsPub = New ClsPub
        cnn = _Belnezo.cnQuatatix
        Dim _GR As ZaltaTro.ClTo_G.Cls_GetRight
        ' A form post with XType set to DEL removes the item before any lookup runs, so the rest
        ' of the page renders whatever remains for the same CID.
        If Not Request.Form.Item("XType") Is Nothing Then
            If Request.Form.Item("XType").ToString = "DEL" Then
                Dim _D As New ZaltaTro.ClTo_D.Cls_DelFile
                _D.CID = CID
                _D.DelFile(cnn)
            End If
        End If
        ' With no item to show, only the fallback icon, a generic label and a zero size are set,
        ' and no catalog query is made.
        If CID = 0 Then
            Image1.ImageUrl = "images\del.ico"
            LabSuffix.Text = "文件"
            LabSize.Text = "0 Byte"
            Return
        End If
        ' Setting the ID here does not load permissions. GetRight is called only in the
        ' ordinary-file branch further down.
        _GR = New ZaltaTro.ClTo_G.Cls_GetRight
        _GR.ID = CInt(CID)
        '获取文件扩展名、文件夹分类标志和类别编号
        _Belnezo.Gca.CID = CID
        Dim _Grd As DataTable = _Belnezo.Gca.GetCatalog(cnn)
        ' Only the first catalog row is read. The Kind 4 branch reads Quantity and Pages from this
        ' same row later.
        Dim _Row As DataRow = _Grd.Rows(0)
        Dim szExt As String, iKind As Byte, iMdl As Short, szGDBH As String
        szExt = _Row.Item("Suffix")
        iKind = _Row.Item("Kind")
        iMdl = _Row.Item("Mode")
        szGDBH = IIf(IsDBNull(_Row.Item("GDBH")), "", _Row.Item("GDBH"))
        ' Size is shown only for a plain item, meaning its extension contains no "#" and Kind is
        ' 0. Container entries such as "#Folder" keep whatever size text the markup holds.
        If szExt.IndexOf("#"c) = -1 And iKind = 0 Then
            Dim iSize As Integer = _Row.Item("Size")
            If iSize < 1024 Then
                LabSize.Text = CStr(iSize) & " Byte"
            ElseIf iSize < 1048576 Then
                ' Division gives a Double and Left keeps at most eight characters. For example,
                ' 1536 bytes gives "1.5 KB", and 3000000 bytes gives 2.86102294921875, cut to
                ' "2.861022 MB".
                LabSize.Text = Left(CStr(iSize / 1024), 8) & " KB"
            Else
                LabSize.Text = Left(CStr(iSize / 1048576), 8) & " MB"
            End If
        End If
        _Row = Nothing
        ' Extensions starting with "#" mark catalog containers and templates, and each one picks a
        ' fixed label. Inside the first three cases, Kind picks the family, and Mode below 50
        ' versus 50 or above picks between the two label sets.
        Select Case szExt
            Case "#OrgCategory"
                Select Case iKind
                    Case 0
                        If iMdl < 50 Then
                            ' The GDBH marker singles out special built-in categories that
                            ' override the label chosen by Kind.
                            If szGDBH = "mireMexOrg" Then
                                LabSuffix.Text = "组织大类"
                            Else
                                LabSuffix.Text = "基本大类"
                            End If
                        Else
                            LabSuffix.Text = "档案大类"
                        End If
                    Case 1
                        LabSuffix.Text = "人员大类"
                    Case 2
                        LabSuffix.Text = "单位大类"
                    Case 3
                        LabSuffix.Text = "资产大类"
                    Case 4
                        LabSuffix.Text = "物品大类"
                End Select
            Case "#Category"
                Select Case iKind
                    Case 0
                        If iMdl < 50 Then
                            If szGDBH = "mireMexOrg" Then
                                LabSuffix.Text = "组织类"
                            ElseIf szGDBH = "mireMexUser" Then
                                LabSuffix.Text = "信息保管箱"
                            Else
                                LabSuffix.Text = "基本类"
                            End If
                        Else
                            LabSuffix.Text = "基本档案类"
                        End If
                    Case 1
                        LabSuffix.Text = IIf(iMdl < 50, "人员类", "人员档案类")
                    Case 2
                        LabSuffix.Text = IIf(iMdl < 50, "单位类", "单位档案类")
                    Case 3
                        LabSuffix.Text = IIf(iMdl < 50, "资产类", "资产档案类")
                    Case 4
                        LabSuffix.Text = IIf(iMdl < 50, "物品类", "物品档案类")
                End Select
            Case "#Folder"
                Select Case iKind
                    Case 0
                        LabSuffix.Text = IIf(iMdl < 50, "基本文件夹", "基本档案文件夹")
                    Case 1
                        LabSuffix.Text = IIf(iMdl < 50, "人员文件夹", "人员档案文件夹")
                    Case 2
                        LabSuffix.Text = IIf(iMdl < 50, "单位文件夹", "单位档案文件夹")
                    Case 3
                        LabSuffix.Text = IIf(iMdl < 50, "资产文件夹", "资产档案文件夹")
                    Case 4
                        LabSuffix.Text = IIf(iMdl < 50, "物品文件夹", "物品档案文件夹")
                End Select
            Case "#Archive"
                LabSuffix.Text = "案卷/类目"
            Case "#RecycleBin"
                LabSuffix.Text = "回收站"
            Case "#Tpls"
                LabSuffix.Text = "模板"
            Case "#OtherFieldTpls"
                LabSuffix.Text = "附加属性模板"
            Case "#FileTpls"
                LabSuffix.Text = "正文模板"
            Case "#CategoryTpls"
                LabSuffix.Text = "分类模板"
            Case "#RptTpls"
                LabSuffix.Text = "打印格式模板"
            Case "#OTHERFIELDTEMPLATE"
                LabSuffix.Text = "附加属性"
            ' Any other extension is a real entry, and Kind decides how it is presented.
            Case Else
                Select Case iKind
                    Case 1
                        LabSuffix.Text = "人员照片"
                        Image1.Height = New Unit("100%")
                        Image1.Width = New Unit(90, UnitType.Pixel)
                        ' If a file was posted through the tfile control, its stream is stored
                        ' against this CID under "personphoto". The extension passed is the text
                        ' from the last "." of the posted name, or an empty string if there is
                        ' none.
                        If tfile.Value <> "" Then
                            Dim iStream As System.IO.Stream
                            iStream = tfile.PostedFile.InputStream
                            rsToBin(iStream, CID, _Belnezo.Gca.OperationUid, If(tfile.Value.LastIndexOf(".") >= 0, tfile.Value.Substring(tfile.Value.LastIndexOf(".")), ""), "personphoto", cnn, "", 0)
                        End If
                        TD_Img.Attributes.Add("onchange", "InPhoto(this)")
                    Case 2
                        LabSuffix.Text = "单位"
                    Case 3
                        LabSuffix.Text = "资产"
                    Case 4
                        LabSuffix.Text = "物品"
                        LabSize.ForeColor = System.Drawing.Color.Red
                        ' Available quantity is Quantity minus Pages, with DBNull counted as 0.
                        ' CShort means the difference must fit in a Short. For example, 10 minus 3
                        ' gives 7.
                        Dim iQty As Short = CShort(Val(IIf(IsDBNull(_Grd.Rows(0).Item("Quantity")), 0, _Grd.Rows(0).Item("Quantity"))) - Val(IIf(IsDBNull(_Grd.Rows(0).Item("Pages")), 0, _Grd.Rows(0).Item("Pages"))))
                        ' 超过上限、下限提示
                        Dim _GmaxQ As New ZaltaTro.ClTo_G.Cls_GetGoodsMaxMin
                        _GmaxQ.CID = CID
                        _Grd = _GmaxQ.GetGoodsMaxMin(cnn)
                        If _Grd IsNot Nothing AndAlso _Grd.Rows.Count > 0 Then
                            ' At most one message is shown, and a quantity inside both limits
                            ' leaves the size text unchanged. For example, 7 against a maximum of
                            ' 5 shows the over-limit label followed by 2.
                            If iQty > Val(_Grd.Rows(0).Item("maxquantity")) Then
                                LabSize.Text = "超过高限:" & CStr(iQty - Val(_Grd.Rows(0).Item("maxquantity")))
                            ElseIf iQty < Val(_Grd.Rows(0).Item("minquantity")) Then
                                LabSize.Text = "少于低限:" & CStr(Val(_Grd.Rows(0).Item("minquantity")) - iQty)
                            End If
                        End If
                    Case Else
                        _GR.GetRight(cnn)
                        If _GR.CanReadFile Then
                            ' An empty extension becomes "." so that Substring(1) produces an
                            ' empty name and the label is just the file suffix text.
                            If szExt = "" Then szExt = "."
                            LabSuffix.Text = IIf(szExt.IndexOf("."c) = 0, szExt.Substring(1).ToUpper, szExt.ToUpper) & "文件"
                            ' ActiveX editing with write permission opens the file for editing.
                            ' Otherwise clicking calls the opener window's openfile, passing the
                            ' server name, database, CID and lower-case extension.
                            If ClsPub.HasActiveX And _GR.CanWrite Then
                                Aclick.HRef = "javascript:Openfile(window.dialogArguments,'" & ClsPub.SV & "','" & ClsPub.DB & "','" & ClsPub.OperationUid & "','" & CID & "',0,0,false)"
                                Image1.ToolTip = "点击编辑正文..."
                            Else
                                Aclick.Attributes.Add("onclick", "dialogArguments.openfile('" & cnn.DataSource & "','" & cnn.Database & "','" & CID & "|" & 0 & "','" & szExt.ToLower & "',window)")
                                Aclick.HRef = ""
                                Aclick.Style.Add("CURSOR", "hand")
                                Image1.ToolTip = "点击打开正文..."
                            End If
                        Else
                            Image1.ToolTip = "你对此文没有阅读权限..."
                            Aclick.HRef = "javascript:alert('你对此文没有阅读权限！')"
                        End If
                End Select
        End Select
        ' This check runs after every branch, so a search marker overrides any label set above.
        If szGDBH = "mireMexSearch" Then
            LabSuffix.Text = "搜索类"
        End If
        ' A photo URL is used only for Kind 1 entries whose extension starts with ".". Every other
        ' case hides the upload control and takes a 32-size icon path derived from extension,
        ' Mode, Kind and marker.
        If iKind = 1 And szExt.IndexOf("."c) = 0 Then
            Image1.ImageUrl = "ImgPhoto.aspx?CID=" & CID & "&TAB=personphoto"
        Else
            tfile.Visible = False
            Image1.ImageUrl = iGARRAVEX.GetSufImgPath(szExt, iMdl, 0, iKind, szGDBH, "32", False)
        End If
    End Sub
    ''' <summary>
    ''' Runs for every request, including ones that returned early, so the connection opened in
    ''' Page_Load is released.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        If Not cnn Is Nothing Then
            cnn.Close()
        End If
    End Sub
End Class
