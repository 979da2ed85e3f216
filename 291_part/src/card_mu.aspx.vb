' Serves a property card page for one catalog node: on load it disables caching, registers its
' Ajax methods, wires client script handlers to the radio buttons and checks the radio button that
' matches the node's Suffix. The browser then calls the Ajax methods to read the node path, the
' display-name styles and two field lists, and to add, edit or delete display-name entries.
' Display-name work goes through Disp. Disp fills a Cls_PropDispInfo instance with an Operation
' string, the ids and the user's credentials, opens a connection, runs PropDispInfo and closes the
' connection.
Imports GARRAVEX.UserConn
Imports GARRAVEX.Catalog
Imports ZaltaTro.ClToMod
Imports Ajax

Partial Public Class Property_Card_Mu
    Inherits System.Web.UI.Page


    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Response.Buffer = True

        Response.ExpiresAbsolute = System.DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")

        'Ajax初始化
        Utility.RegisterTypeForAjax(GetType(Property_Card_Mu))
        '选择未完成设定时改变值
        CustomSet.Attributes.Add("onclick", "StarSet();")
        ' The handlers named here (StarSet, NoSet, Pageload, SetName) must exist in the page's
        ' client script, because only the function name is emitted.
        DefaultSet.Attributes.Add("onclick", "NoSet();")
        '切换单选按钮时改变值
        Rb_catelog.Attributes.Add("onclick", "Pageload();")
        Rb_file.Attributes.Add("onclick", "Pageload();")
        Rb_Archive.Attributes.Add("onclick", "Pageload();")
        Rb_folder.Attributes.Add("onclick", "Pageload();")

        Ser0.Attributes.Add("onclick", "SetName();")

        Dim oCatalogObject As New CatalogBase
        ' The node's Suffix picks the radio button. Because of ToLower, "#Archive" and "#ARCHIVE"
        ' both check Rb_Archive.
        Dim Suffix As String = oCatalogObject.Get_Catalog_Columns_Value(Request.QueryString("CID"), "Suffix")
        Select Case Suffix.ToLower
            Case "#archive"
                Rb_Archive.Checked = True
            Case "#folder"
                Rb_folder.Checked = True
            Case Else
                ' Any other Suffix that begins with '#' counts as a catalog, and anything else
                ' counts as a file. For example "#abc" checks Rb_catelog, while ".doc" or an empty
                ' Suffix (IndexOf gives -1) checks Rb_file.
                If Suffix.IndexOf("#"c) = 0 Then
                    Rb_catelog.Checked = True
                Else
                    Rb_file.Checked = True
                End If

        End Select


    End Sub
    'Page Location 节点属性
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetPath(ByVal id As Long) As String
        Dim o As New GARRAVEX.Catalog.CatalogBase
        Dim Path As String
        Path = o.GetPath(id)
        Return Path


    End Function
    '获取显示名样式信息
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetDisp(ByVal id As Long, ByVal Type As String) As DataTable
        ' An empty Type is derived from the node's Suffix with the same rules as Page_Load and
        ' turned into one of "#Archive", "#Folder", "#" or ".". For example a Suffix of "#FOLDER"
        ' gives "#Folder".
        If Type = "" Then
            Dim oCatalogObject As New CatalogBase
            Dim Suffix As String = oCatalogObject.Get_Catalog_Columns_Value(id, "Suffix")
            Select Case Suffix.ToLower
                Case "#archive"
                    Type = "#Archive"
                Case "#folder"
                    Type = "#Folder"
                Case Else
                    If Suffix.IndexOf("#"c) = 0 Then
                        Type = "#"
                    Else
                        Type = "."
                    End If
            End Select
        End If
        Dim o As New Disp
        Dim dt As DataTable = o.GetDisp(id, Type)
        Return dt
    End Function
    '更新转折字段所引用字段信息
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Sub Chanfrom_Of(ByVal fromID As Integer, ByVal CID As Long)
        ' The source server and database come from the current connection, so fromID is treated as
        ' a node in the same database as CID.
        Dim ClsUp As New ZaltaTro.ClTo_U.Cls_UpdateOtherFieldRefers
        Dim o As New GARRAVEX.UserConn.UserConn
        Dim SqlConn As SqlClient.SqlConnection = o.GetSqlDBconn()
        ClsUp.CID = CID
        ClsUp.FromServerName = SqlConn.DataSource
        ClsUp.FromDatabaseName = SqlConn.Database
        ClsUp.FromCID = fromID

        ClsUp.UpdateOtherFieldRefers(SqlConn)
        SqlConn.Close()

    End Sub
    '获取其他字段数据表
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetListBZ(ByVal id As Long) As DataTable
        Dim dt As DataTable

        '获取标注名
        Dim o As New GARRAVEX.Catalog.CatalogBase
        ' Kind is stored in a Short, and strWich turns it into a comma-separated list of field
        ' names. The list is split below into one row per field.
        Dim Kin As Short = o.Get_Catalog_Columns_Value(id, "Kind")
        Dim Wich As String = ZaltaTro.ClToMod.Cls_ProName.strWich(Kin)
        Dim ysz() As String = Wich.Split(",")

        Dim OProName As New ZaltaTro.ClToMod.Cls_ProName
        Dim SqlConn As SqlClient.SqlConnection = o.GetSqlDBconn
        ' reshName must run before the loop, because GetTName is called later with the same mode 2
        ' and is not given a connection of its own, after this connection is closed.
        OProName.reshName(Kin, CInt(id), SqlConn, 2)
        SqlConn.Close()

        dt = New DataTable
        dt.Columns.Add("text")  '——其他字段名—Name二次命名
        dt.Columns.Add("value")
        dt.Columns.Add("Name")
        Dim str As String
        ' An empty field list still gives one row with an empty value, because Split returns a
        ' single empty element.
        For Each str In ysz
            Dim row As DataRow = dt.NewRow
            ' The text column shows "display name-field". For example, field "F1" named "Title"
            ' gives "Title-F1".
            row("text") = OProName.GetTName(str, 2) & "-" & str
            row("value") = str
            row("Name") = OProName.GetTName(str, 2)
            dt.Rows.Add(row)
        Next
        ' A fixed path row is always added last, so the list is never empty.
        Dim row11 As DataRow = dt.NewRow
        row11("text") = "分类路径-sPath"
        row11("value") = "sPath"
        row11("Name") = "分类路径"
        dt.Rows.Add(row11)
        Return dt
    End Function
    '获取OF表
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetListOF(ByVal id As Long) As DataTable
        Dim dtSource As New DataTable
        dtSource.Columns.Add("text")  '——转折字段名—Name二次命名
        dtSource.Columns.Add("value") '——转折字段名
        dtSource.Columns.Add("Name")
        '初期化获取所有的指定字段
        Dim o As New GARRAVEX.UserConn.UserConn
        Dim oGetOtherField As New ZaltaTro.ClTo_G.Cls_GetOtherField
        Dim SqlConn As SqlClient.SqlConnection = o.GetSqlDBconn()
        oGetOtherField.CID = id
        ' The caller's user id and password are passed so that GetOtherField runs under the
        ' current user.
        oGetOtherField.OperationUid = o.UserUID
        oGetOtherField.Password = o.UserPsw
        Dim dtOF As DataTable
        dtOF = oGetOtherField.GetOtherField(SqlConn)
        SqlConn.Close()


        Dim newRow As DataRow
        Dim row As DataRow
        ' All three columns get the same Name, unlike GetListBZ where text combines the display
        ' name and the field.
        For Each row In dtOF.Rows
            newRow = dtSource.NewRow
            newRow("text") = row("Name")
            newRow("value") = row("Name")
            newRow("Name") = row("Name")
            dtSource.Rows.Add(newRow)
        Next
        Return dtSource
    End Function


    '删除
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Sub DelDisp(ByVal Id As Integer)
        ' A new Disp, and so a new Cls_PropDispInfo, is created for every call, so nothing carries
        ' over between requests.
        Dim o As New Disp
        o.DelDisp(Id)
    End Sub
    '编辑
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Sub EditDisp(ByVal Id As Integer, ByVal Cid As Long, ByVal FieldName As String, ByVal DispName As String, ByVal DefDisp As Short, ByVal SorO As Short)
        Dim o As New Disp
        o.EditDisp(Id, Cid, FieldName, DispName, DefDisp, SorO)
    End Sub
    '增加
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Sub AddDisp(ByVal CId As Integer, ByVal FieldName As String, ByVal DispName As String, ByVal DefDisp As Short, ByVal SorO As Short)
        Dim o As New Disp
        o.AddDisp(CId, FieldName, DispName, DefDisp, SorO)
    End Sub

End Class
''' <summary>
''' 获取显示名
''' </summary>
''' <remarks></remarks>
Public Class Disp
    Inherits UserConn
    ''' <summary>
    ''' One Cls_PropDispInfo is shared by all methods of this object. Each method overwrites the
    ''' properties it uses, and properties it does not set keep their last values.
    ''' </summary>
    Public Sl_Disp As New ZaltaTro.ClTo_P.Cls_PropDispInfo
    ''' <summary>
    ''' 获取显示名样式信息
    ''' </summary>
    ''' <param name="Cid"></param>
    ''' <param name="type"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDisp(ByVal Cid As Long, ByVal type As String) As DataTable
        Sl_Disp.CID = Cid
        Sl_Disp.Description = type
        Sl_Disp.OperationUid = Me.UserUID
        Sl_Disp.Password = Me.UserPsw
        ' The Operation string chooses what PropDispInfo does: "GetDisp" here, "Delete", "Update"
        ' and "Add" below. The Description property carries the type class worked out by the page.
        Sl_Disp.Operation = "GetDisp"
        Dim SqlConn As SqlClient.SqlConnection = Me.GetSqlDBconn()
        Dim dt As DataTable = Sl_Disp.PropDispInfo(SqlConn)
        SqlConn.Close()
        Return dt
    End Function
    ''' <summary>
    ''' 删除Disp
    ''' </summary>
    ''' <param name="id"></param>
    ''' <remarks></remarks>
    Public Sub DelDisp(ByVal id As Integer)
        ' A delete identifies the entry by ID alone, so CID is zeroed.
        Sl_Disp.CID = 0
        Sl_Disp.ID = id
        Sl_Disp.Operation = "Delete"
        Dim SqlConn As SqlClient.SqlConnection = Me.GetSqlDBconn()
        Dim dt As DataTable = Sl_Disp.PropDispInfo(SqlConn)
        SqlConn.Close()
    End Sub
    ''' <summary>
    ''' 编辑Disp属性
    ''' </summary>
    ''' <param name="Id"></param>
    ''' <param name="Cid"></param>
    ''' <param name="FieldName"></param>
    ''' <param name="DispName"></param>
    ''' <param name="DefDisp"></param>
    ''' <param name="SorO"></param>
    ''' <remarks></remarks>
    Public Sub EditDisp(ByVal Id As Integer, ByVal Cid As Long, ByVal FieldName As String, ByVal DispName As String, ByVal DefDisp As Short, ByVal SorO As Short)
        ' An update sends the ID, the owning CID and every editable field, so the stored entry is
        ' replaced by these values.
        Sl_Disp.CID = Cid
        Sl_Disp.ID = Id
        Sl_Disp.DefDisp = DefDisp
        Sl_Disp.SorO = SorO
        Sl_Disp.Operation = "Update"
        Sl_Disp.FieldName = FieldName
        Sl_Disp.DispName = DispName
        Sl_Disp.OperationUid = Me.UserUID
        Sl_Disp.Password = Me.UserPsw
        Dim SqlConn As SqlClient.SqlConnection = Me.GetSqlDBconn()
        Dim dt As DataTable = Sl_Disp.PropDispInfo(SqlConn)
        SqlConn.Close()
    End Sub
    ''' <summary>
    ''' 新增Disp
    ''' </summary>
    ''' <param name="CId"></param>
    ''' <param name="FieldName"></param>
    ''' <param name="DispName"></param>
    ''' <param name="DefDisp"></param>
    ''' <param name="SorO"></param>
    ''' <remarks></remarks>
    Public Sub AddDisp(ByVal CId As Long, ByVal FieldName As String, ByVal DispName As String, ByVal DefDisp As Short, ByVal SorO As Short)
        Sl_Disp.CID = CId
        ' ID is 0 because a new entry does not have one yet. The CId received from the page as an
        ' Integer widens to Long here.
        Sl_Disp.ID = 0
        Sl_Disp.Operation = "Add"
        Sl_Disp.DefDisp = DefDisp
        Sl_Disp.SorO = SorO
        Sl_Disp.FieldName = FieldName
        Sl_Disp.DispName = DispName
        Sl_Disp.OperationUid = Me.UserUID
        Sl_Disp.Password = Me.UserPsw
        Dim SqlConn As SqlClient.SqlConnection = Me.GetSqlDBconn()
        Dim dt As DataTable = Sl_Disp.PropDispInfo(SqlConn)
        SqlConn.Close()
    End Sub

End Class
