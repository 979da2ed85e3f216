Imports System.Data.SqlClient

Partial Public Class Property_mireMexCardsTest
    Inherits System.Web.UI.Page

    Private clpub As New ClsPub

    Private cnn As SqlConnection

    Protected sv As String
    Protected db As String
    Protected DefDisp As Byte
    Protected Kind As Byte
    Protected newCID As Long

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


        ' A postback only re-links the hidden ID field to the property card and returns, so no
        ' connection is opened and Page_Unload finds cnn still Nothing.
        If Page.IsPostBack Then ' 1997/9/2 是Property.aspx再度回传自己的话
            MyProCard.PutCID = Me.PutCID

            Exit Sub

        End If

        ' A missing ItemID converts to 0 and takes the create branch below; a non-numeric value
        ' raises a conversion error instead.
        Dim CID As Long = Request.QueryString.Item("ItemID")
        Dim ClsDD As New ZaltaTro.ClTo_P.Cls_PropDispInfo ' Get the DefDisp
        cnn = clpub.cnQuatatix

        ' 以下CID是不为0的
        sv = ClsPub.SV
        db = ClsPub.DB

        Dim DTCatalog As DataTable

        ' With no item ID, a new entry is created inside the folder given by PID, and CID is
        ' replaced by the new row's ID before the shared display code below runs.
        If CID = 0 Then '没有ItemID，是新建的话，需要创建条目

            '1)  Create the Item

            Dim PID As Long = Request.QueryString.Item("PID")    ' 1997/8/14 add

            If PID = 0 Then
                Exit Sub
            End If

            ' The parent folder's catalog row supplies Kind, Mode and the default archive fields
            ' copied into the new entry.
            clpub.Gca.CID = PID
            DTCatalog = clpub.Gca.GetCatalog(cnn)
            If DTCatalog Is Nothing Then
                Exit Sub
            End If
            If DTCatalog.Rows.Count = 0 Then
                Exit Sub

            End If
            Dim clsA As New ZaltaTro.ClTo_A.Cls_AddFile
            With clsA
                .Kind = DTCatalog.Rows(0).Item("Kind")
                .Mode = DTCatalog.Rows(0).Item("Mode")
                ' Mode 81 creates only a template, and Mode 82 leaves Subject and Suffix unset.
                ' Any other mode picks a subject label from Kind 1 to 4, and every other Kind gets
                ' the file label.
                Select Case .Mode
                    Case 81   ' 1997/8/13 add只新建一个模板文件
                        .Subject = "新建附加属性模板"
                        .Suffix = "#OTHERFIELDTEMPLATE"
                    Case 82   ' 新建一个文件，跟新建属性无关
                    Case Else
                        .Subject = "新建" & IIf(.Kind = 1, "人员", IIf(.Kind = 2, "单位", IIf(.Kind = 3, "资产", IIf(.Kind = 4, "物品", "文件"))))  ' 此时，不能按照IIf(.mode>30,就是命令方式来生成标题，而应该看IsFolder=true
                        ' Only a folder whose Kind is 0 or below, with a non-empty Suf parameter,
                        ' keeps the caller's suffix. For example, Kind 0 with Suf ".doc" gives
                        ' ".doc", while Kind 2 always gives ".htm".
                        If DTCatalog.Rows(0).Item("Kind") > 0 Or Request.QueryString.Item("Suf") = "" Then
                            .Suffix = ".htm"
                        Else
                            .Suffix = Request.QueryString.Item("Suf")
                        End If
                End Select

                .Operation = "新建"

                .ToFolderID = PID

                .FileDate = IIf(Request.QueryString.Item("Date") = "", Now.ToShortDateString, Request.QueryString.Item("Date"))

                ' Only Kind 0 entries record the current user as author.
                .Author = IIf(.Kind = 0, ClsPub.curCName, "")

                .State = 3

                ' Null columns in the folder row fall back to defaults: empty text for the
                ' emergency level and QZH, and 1 for MjID, BGQX and ArchiveNO.
                .Emergency = IIf(IsDBNull(DTCatalog.Rows(0).Item("Emergency")), "", DTCatalog.Rows(0).Item("Emergency"))    ' 警急程度
                .MjID = IIf(IsDBNull(DTCatalog.Rows(0).Item("MjID")), 1, DTCatalog.Rows(0).Item("MjID"))     ' 密级,设置为低密的1
                .BGQX = IIf(IsDBNull(DTCatalog.Rows(0).Item("BGQX")), 1, DTCatalog.Rows(0).Item("BGQX"))   '保管期限
                .QZH = IIf(IsDBNull(DTCatalog.Rows(0).Item("QZH")), "", DTCatalog.Rows(0).Item("QZH"))
                .Pages = 0   '页数
                .Quantity = 0      ' 卷的页数
                .ArchiveNO = IIf(IsDBNull(DTCatalog.Rows(0).Item("ArchiveNO")), 1, DTCatalog.Rows(0).Item("ArchiveNO"))  ' 归档次数

                ' AddFile returns the inserted row, whose ID becomes the new CID. A null or empty
                ' result stops the page before anything is displayed.
                DTCatalog = .AddFile(cnn)
                If DTCatalog Is Nothing Then
                    Exit Sub
                End If
                If DTCatalog.Rows.Count = 0 Then
                    Exit Sub
                End If

                CID = DTCatalog.Rows(0).Item("ID")    ' 取得ItemID数值
                Dim clsF As New GARRAVEX.DbFun.DrFile
                ' When the file-system switch is on, the new entry's file list is written out.
                If clsF.FileSysSW = True Then
                    Dim clsE As New GARRAVEX.DbFun.DrEdit
                    clsE.WirteTo(clsE.GetFileList_Db(CID))
                End If
                ' Setting IsTl to 3 here also keeps the query string's IsTL from overriding it
                ' further down.
                Me.MyProCard.IsTl = 3     '-1为新建个人，0为新建部门, 1为首页, 2为个人, 3为目录, 4为Item,  私有属性应当针对条目而发生，所以，选择目录新建才为真，所以新建的是IsTL=3，私有属性才可以生效, 否则为0
            End With
            ' The parent folder's other-field references are applied to the new entry. Every
            ' branch below sets FromCID to PID, so the lookup result does not change the source.
            Dim clsPAll As New ZaltaTro.ClTo_G.Cls_GetOtherFieldRefer
            Dim clsU As New ZaltaTro.ClTo_U.Cls_UpdateOtherFieldRefers
            clsPAll.CID = PID
            DTCatalog = clsPAll.GetOtherFieldRefer(cnn)
            With clsU
                .CID = CID
                .FromDatabaseName = ClsPub.DB
                .FromServerName = ClsPub.SV
                If Not DTCatalog Is Nothing Then
                    If DTCatalog.Rows.Count > 0 Then
                        If IsDBNull(DTCatalog.Rows(0).Item("fromcid")) Then
                            .FromCID = PID
                        Else
                            .FromCID = PID

                        End If
                    Else
                        .FromCID = PID
                    End If
                Else
                    .FromCID = PID
                End If
                .UpdateOtherFieldRefers(cnn)
            End With

        End If ' 此时，CID才是有效的

        ' From here CID is either the requested item or the newly created one.
        newCID = CID
        clpub.Gca.CID = CID
        ' If the item has no catalog row, none of the card's properties or hidden fields are set.
        DTCatalog = clpub.Gca.GetCatalog(cnn)    ' 1997/6/25 检查条目是否存在于SLOTRUSTEE数据库中，因为是直接输入URL的（Explorer Bar）的话会造成错误
        If Not DTCatalog Is Nothing AndAlso DTCatalog.Rows.Count > 0 Then

            ClsDD.CID = CID
            ClsDD.Operation = "GetDisp"
            Dim DTDD As DataTable = ClsDD.PropDispInfo(cnn)

            If Not DTDD Is Nothing Then
                If DTDD.Rows.Count > 0 Then
                    ' DefDisp stays 0 when no display row exists.
                    DefDisp = DTDD.Rows(0).Item("DefDisp")
                End If
            End If

            Dim s As String = DTCatalog.Rows(0).Item("Suffix").ToString

            ' Kind is read only for suffixes starting with a dot; otherwise it stays 0.
            If s.IndexOf(Chr(46)) = 0 Then    ' 是"."
                '新建的文件
                Kind = DTCatalog.Rows(0).Item("Kind")

            End If

            ' The hidden field carries CID across postbacks, where the postback branch hands it
            ' back to the card.
            Me.PutCID.Value = CID

            Me.MyProCard.PutCID = Me.PutCID


            Me.MyProCard.cnQuatatix = cnn

            ' 1997/7/14
            Me.MyProCard.DefDisp = DefDisp
            ' IsTl is still 0 only when no new entry was created; a missing IsTL parameter
            ' converts to 0.
            If Me.MyProCard.IsTl = 0 Then
                Me.MyProCard.IsTl = Request.QueryString.Item("IsTL")
            End If

            Me.IsTV.Value = Request.QueryString.Item("IsTV") '1997/7/3

            ' The entry's suffix is exposed to the client through the lang attribute of the IsTV
            ' field.
            Me.IsTV.Attributes.Add("lang", DTCatalog.Rows(0).Item("Suffix").ToString)

        End If
    End Sub


    ''' <summary>
    ''' This closes the connection taken in Page_Load. On postbacks, or when a missing PID ends
    ''' Page_Load early, cnn may be Nothing, and the close is skipped.
    ''' </summary>
    Private Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        If Not cnn Is Nothing Then
            cnn.Close()

        End If
    End Sub

#Region " Web 窗体设计器生成的代码 "

    Protected WithEvents Head1 As System.Web.UI.HtmlControls.HtmlHead
    Protected WithEvents MyProCard As Property_PropertyTest
    Protected WithEvents PutCID As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents IsTV As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

#End Region

End Class
