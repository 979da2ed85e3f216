Imports GARRAVEXLibrary
Imports ZaltaTro

Partial Public Class CardExt
    Inherits System.Web.UI.Page


    ''打开信息卡
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Registers this page type with the Ajax library so client script can call GetCat and
        ' DeleCat, the two functions marked as Ajax methods.
        Ajax.Utility.RegisterTypeForAjax(GetType(CardExt))

        dim lId as long
        ' With a CID query value, the fields are filled from that record first, and then SetRight
        ' decides whether KehuEdit is shown. A CID that is not a valid Int64 makes Convert.ToInt64
        ' throw.
        If Request.QueryString("CID") <> "" Then
            lid= Convert.ToInt64(Request.QueryString("CID").ToString.Trim())
            BIng(lid)
            Me.SetRight()
        End If

        Ajax.Utility.RegisterTypeForAjax(GetType(CMTreeView))
        ' The tree is rooted at the requested CID when one is given. Otherwise BIngTree reads the
        ' root id from a system parameter.
        If Request.QueryString("CID") <> "" Then
            Me.CidBingTree()
        Else            
            Me.BIngTree()
        End If
        Exit Sub

    End Sub

    ''' <summary>
    ''' Holds the connection open only long enough to read the root id. It then closes it and sets
    ''' up the tree control with the server and database names from the same object.
    ''' </summary>
    Public Sub BIngTree()
        Dim db As New GARRAVEX_Public
        Dim Conn As SqlClient.SqlConnection = db.U_GetSqlDBconn
        Dim Cls As New ClTo_G.Cls_GetSysPara
        Dim cid As Int64
        cls.OperationUid = db.UserUID
        Cls.Password = db.UserPsw
        Cls.SysPara = "mireMexCMid"
        ' The value read here becomes TopId below, so the tree's top node comes from the stored
        ' parameter "mireMexCMid" rather than from the query string.
        cid = Cls.GetSysPara(Conn)
        Conn.Close()

        Me.MisTreeView1.InitSV = db.SerSVName
        Me.MisTreeView1.InitDB = db.SerDBName
        Me.MisTreeView1.TopId = cid
        Me.MisTreeView1.ShowHead = 255
        Me.MisTreeView1.DefaultClick = CMTreeView.CatClickArg.OpenCardByNormal
        Me.MisTreeView1.JavaScript = "Pageload(el.id);"
        ' The child filter and the list filter use the same expression; the existing comment on
        ' the next line says it keeps card nodes out.
        Me.MisTreeView1._NotShowChild = "GDBH<>'mireMexCM'"

        Me.MisTreeView1._NotShowLi = "GDBH<>'mireMexCM'" ' 不显示信息卡节点

        ' An optional ShowCat query value is handed to the tree control unchanged.
        If Request.QueryString("ShowCat") <> "" Then
            Me.MisTreeView1._ShowCat = Request.QueryString("ShowCat")
        End If
    End Sub

    ''' <summary>
    ''' Unlike BIngTree, this uses the CID as both TopId and _ShowCat. It sets no server, database
    ''' or default click handler.
    ''' </summary>
    Public Sub CidBingTree()
        If Request.QueryString("CID") <> "" Then
            Dim cid As Int64
            cid = Convert.ToInt64(Request.QueryString("CID").ToString.Trim())
            Me.MisTreeView1.TopId = cid
            Me.MisTreeView1.ShowHead = 255
            Me.MisTreeView1._ShowCat = cid
            Me.MisTreeView1.JavaScript = "Pageload(el.id);"
            If Request.QueryString("ShowCat") <> "" Then
            End If
        End If
    End Sub

    '设置访问编辑权限
    Public Sub SetRight()
        Dim Cid As Int64 = 0
        ' Cid stays 0 when CID is blank, and the early exit then leaves KehuEdit's visibility
        ' untouched.
        If Request.QueryString("CID").ToString.Trim() <> "" Then
            Cid = Convert.ToInt64(Request.QueryString("CID").ToString.Trim())
        End If
        If Cid = 0 Then Exit Sub
        Dim Cls As New ClTo_G.Cls_GetRight
        Dim Db As New GARRAVEX_UserConn
        Dim Conn As SqlClient.SqlConnection = Db.U_GetSqlDBconn                   '连接数据库
        Cls.ID = Cid
        Cls.OperationUid = db.UserUID
        Cls.Password = db.UserPsw
        ' GetRight fills CanWrite for the current user's id and password against this catalog id.
        ' The connection is closed before the result is read.
        Cls.GetRight(Conn)
        Conn.Close()
        If Cls.CanWrite Then      '有权可以保存
            KehuEdit.Visible = True
        Else
            KehuEdit.Visible = False
        End If
    End Sub

    '编辑目录
    Public Sub BIng(ByVal Id As Long)
        Dim No As New GARRAVEXLibrary.GARRAVEX_File
        Dim Dt As DataTable
        ' Reads the catalog row for Id. A Nothing or empty table returns early and leaves every
        ' field as it was.
        Dt = No.P_GetCatalog(ID)
        If Dt Is Nothing Then Exit Sub
        If Dt.Rows.Count = 0 Then Exit Sub

        ' Nullable columns are copied only when they hold a value, so a DBNull keeps the control's
        ' current text. Subject is copied without that check.
        If IsDBNull(Dt.Rows(0).Item("Tag")) = False Then
            Me.Tag.Text = Dt.Rows(0).Item("Tag")
        End If

        If IsDBNull(Dt.Rows(0).Item("Author")) = False Then
            Me.Author.Text = Dt.Rows(0).Item("Author")
        End If

        Me.Subject.Text = Dt.Rows(0).Item("Subject")

        If IsDBNull(Dt.Rows(0).Item("GeogId")) = False Then
            Me.GeogId.Text = Dt.Rows(0).Item("GeogId")
        End If
        If IsDBNull(Dt.Rows(0).Item("FLH")) = False Then
            Me.FLH.Text = Dt.Rows(0).Item("FLH")
        End If
        If IsDBNull(Dt.Rows(0).Item("ZTC")) = False Then
            Me.Ztc.Text = Dt.Rows(0).Item("ZTC")
        End If
        If IsDBNull(Dt.Rows(0).Item("Description")) = False Then
            Me.Des.Text = Dt.Rows(0).Item("Description")
        End If

        Dt = Nothing
    End Sub

    '修改时管理脚本内的JavaScrpit调用
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetCat(ByVal Id As Long) As String
        Dim No As New GARRAVEXLibrary.GARRAVEX_File
        Dim Dt As DataTable
        Dt = No.P_GetCatalog(ID)
        ' Returns an empty string when no row exists. The client can tell this apart from a found
        ' row, because a row result always contains the separators.
        If Dt Is Nothing OrElse Dt.Rows.Count = 0 Then Return String.Empty

        Dim Name As String = String.Empty
        Dim Tag As String = String.Empty
        Dim Author As String = String.Empty
        Dim GeogId As String = String.Empty
        Dim Emergency As String = String.Empty
        Dim FLH As String = String.Empty
        Dim Ztc As String = String.Empty
        Dim Des As String = String.Empty
        Dim Str As String

        If IsDBNull(Dt.Rows(0).Item("Tag")) = False Then
            Tag = Dt.Rows(0).Item("Tag")
        End If

        If IsDBNull(Dt.Rows(0).Item("Author")) = False Then
            Author = Dt.Rows(0).Item("Author")
        End If

        Name = Dt.Rows(0).Item("Subject")

        If IsDBNull(Dt.Rows(0).Item("GeogId")) = False Then
            GeogId = Dt.Rows(0).Item("GeogId")
        End If
        If IsDBNull(Dt.Rows(0).Item("Emergency")) = False Then
            Emergency = Dt.Rows(0).Item("Emergency")
        End If
        If IsDBNull(Dt.Rows(0).Item("FLH")) = False Then
            FLH = Dt.Rows(0).Item("FLH")
        End If
        If IsDBNull(Dt.Rows(0).Item("ZTC")) = False Then
            Ztc = Dt.Rows(0).Item("ZTC")
        End If
        If IsDBNull(Dt.Rows(0).Item("Description")) = False Then
            Des = Dt.Rows(0).Item("Description")
        End If
        Dt = Nothing
        ' Joins eight fields with "|^%|" in a fixed order: Subject, Tag, Author, GeogId,
        ' Emergency, FLH, ZTC, Description. For example, Subject "A" with every other column null
        ' gives "A" followed by seven separators.
        Str = Name & "|^%|" & Tag & "|^%|" & Author & "|^%|" & GeogId & "|^%|" & Emergency & "|^%|" & FLH & "|^%|" & Ztc & "|^%|" & Des
        GetCat = Str
    End Function

     '修改时管理脚本内的JavaScrpit调用
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function DeleCat(ByVal Id As Long) As String
        Dim DelCat As New ClTo_D.Cls_DeleteCatalog
        Dim No As New GARRAVEXLibrary.GARRAVEX_Public
        Dim Dt As DataTable
        ' The parent id is read before the delete so it can be returned afterwards for the client
        ' to use.
        Dim PID As Long = No.P_GetCatalog(ID).Rows(0).Item("PID")
        Dim Conn As SqlClient.SqlConnection = No.U_GetSqlDBconn
        Dim Rt As New ClTo_G.Cls_GetRight
        Rt.ID = ID
        Rt.OperationUid = No.UserUID
        Rt.Password = No.UserPsw
        Rt.GetRight(Conn)
        ' Without write permission nothing is deleted and "-1" is returned, the same value as a
        ' failed delete.
        If Not Rt.CanWrite Then
            Conn.Close()
            Return "-1"
        End If
        DelCat.CID = ID

        Dt = DelCat.DeleteCatalog(Conn)
        Conn.Close()
        ' A Nothing table from DeleteCatalog is reported as "-1". Otherwise the caller gets the
        ' parent id as a string.
        If Dt Is Nothing Then
            DeleCat = "-1"
        Else
            DeleCat = PID.ToString
        End If
    End Function

End Class
