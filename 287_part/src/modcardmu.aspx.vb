Imports Microsoft.VisualBasic
Imports System.Web.UI

Imports GARRAVEX

Imports System.Data
Imports System.Data.SqlClient

Imports ZaltaTro


Partial Class Property_Card_Mu
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Sends no-cache headers, wires client-side click handlers and preselects the radio button
    ''' that matches the kind of the catalog node given in the query string.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '防止浏览器缓存
        Response.Buffer = True
        ' An absolute expiry one second in the past, together with Expires = 0 and the no-cache
        ' headers, keeps browsers and proxies from reusing an old copy of the page.
        Response.ExpiresAbsolute = DateTime.Now.AddSeconds(-1)
        Response.Expires = 0
        Response.CacheControl = "No-Cache"
        Response.AddHeader("Pragma", "No-Cache")
        
        ' Registration exposes the methods marked AjaxMethod on this page type to client script,
        ' which calls them without a full postback.
        Ajax.Utility.RegisterTypeForAjax(GetType(Property_Card_Mu))

        rb_catelog.Attributes.Add("onclick", "Pageload();") '移动设置一个属性“onClick(客户端运行的事件)”值为一个JavaScript方法“Pageload();”
        Rb_file.Attributes.Add("onclick", "Pageload();")
        Rb_Archive.Attributes.Add("onclick", "Pageload();")
        Rb_folder.Attributes.Add("onclick", "Pageload();")
        Rb_self.Attributes.Add("onclick", "Pageload();")
        Ser0.Attributes.Add("onclick", "SetName();")


        Dim kd As String
        ' The CID query value is implicitly converted to Long for GetCatType, the same method the
        ' client can call through Ajax.
        kd = GetCatType(Request.QueryString("CID"))

        ' GetCatType returns exactly one of these four strings, so one of the four radio buttons
        ' is always checked; Rb_self is never preselected here.
        If kd = "#Archive" Then
            rb_Archive.Checked = True

        ElseIf kd = "#Folder" Then
            rb_Folder.Checked = True
        ElseIf kd = "#" Then
            rb_catelog.Checked = True
        ElseIf kd = "." Then
            rb_file.Checked = True
        End If
    End Sub

    '异步方法1
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Function GetCatType(Cid As Long) As String
        Dim DC As New GARRAVEX.Catalog.CatalogBase
        Dim re As String
        Dim suffix As String = DC.Get_Catalog_Columns_Value(Cid, "Suffix")
        ' The match ignores case, so "#ARCHIVE" gives "#Archive". Any other suffix starting with
        ' "#" (for example "#abc") gives "#", and anything else, such as ".doc" or an empty
        ' string, gives ".".
        Select Case suffix.ToLower
            Case "#archive"
                re = "#Archive"
            Case "#folder"
                re = "#Folder"
            Case Else
                If suffix.IndexOf("#"c) = 0 Then
                    re = "#"
                Else
                    re = "."
                End If
        End Select
        GetCatType = re
    End Function

    '异步方法2
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Function GetPath(id As Long) As String
        Dim DC As New GARRAVEX.Catalog.CatalogBase
        Dim dt As DataTable = DC.GetCatalog(id)
        Dim re As String = DC.GetPath(id)
        ' Only file nodes, whose suffix starts with ".", get the file name added: for example,
        ' path "A\B", subject "report" and suffix ".txt" give "A\B\report.txt".
        If dt.Rows(0).Item("Suffix").ToString.Substring(0, 1) = "." Then
            re = re & "\" & dt.Rows(0).Item("Subject").ToString & dt.Rows(0).Item("Suffix").ToString
        End If
        GetPath = re
    End Function
    '异步方法3  得到显示属性
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Function GetDisp(id As Long, Type As String) As DataTable
        ' When the client sends no type, it is derived from the node's suffix with the same
        ' mapping that GetCatType uses.
        If Type = "" Then
            Dim DC As New GARRAVEX.Catalog.CatalogBase
            Dim suffix As String = DC.Get_Catalog_Columns_Value(id, "Suffix")
            Select Case suffix.ToLower
                Case "#archive"
                    Type = "#Archive"
                Case "#folder"
                    Type = "#Folder"
                Case Else
                    If suffix.IndexOf("#"c) = 0 Then
                        Type = "#"
                    Else
                        Type = "."
                    End If
            End Select
        End If
        ' A new Disp is created for each request, so its shared Sl_Disp state never carries over
        ' between Ajax calls.
        Dim dis As New Disp
        GetDisp = dis.GetDisp(id, Type)
    End Function
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Function GetListBZ(id As Long) As DataTable
        Dim DC As New GARRAVEX.Catalog.CatalogBase
        Dim dt1 As DataTable = DC.GetCatalog(id)
        Dim suffix As String = dt1.Rows(0).Item("suffix").ToString
        Dim Kind As Short = 0
        ' Kind stays 0 unless the suffix begins with ".", and it selects both the column list and
        ' the names that reshName loads.
        If suffix.IndexOf(".") = 0 Then
            Kind = dt1.Rows(0).Item("Kind")
        End If
        Dim ColList() As String = ClToMod.Cls_ProName.strWich(Kind).Split(","c)


        Dim pn As New ClToMod.Cls_ProName
        Dim sqlconn As SqlConnection = DC.GetSqlDBconn
        ' The display names must be loaded by reshName before GetTName is used; the connection is
        ' closed right after loading, so GetTName works without it.
        pn.reshName(Kind, id, sqlconn, 2)
        sqlconn.Close()

        Dim dt As New DataTable
        dt.Columns.Add("text")
        dt.Columns.Add("value")
        dt.Columns.Add("Name")
        Dim dtr As DataRow

        For Each col As String In ColList
            dtr = dt.NewRow
            ' Each entry shows its name and column code, so name "Title" with column "F1" gives
            ' the text "Title-F1" and the value "F1".
            dtr.Item("text") = pn.GetTName(col, 2) & "-" & col
            dtr.Item("value") = col
            dtr.Item("Name") = pn.GetTName(col, 2)
            dt.Rows.Add(dtr)

        Next
        GetListBZ = dt
    End Function
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Function GetListOF(id As Long) As DataTable
        Dim dt As New DataTable

        dt.Columns.Add("text")
        dt.Columns.Add("value")
        dt.Columns.Add("Name")
        Dim dtr As DataRow
        Dim uc As New GARRAVEX.UserConn.UserConn

        Dim getFieldare As New ZaltaTro.ClTo_G.Cls_GetOtherField
        Dim sqlconn As SqlConnection = uc.GetSqlDBconn
        getFieldare.CID = id
        getFieldare.OperationUid = uc.UserUID
        getFieldare.Password = uc.UserPsw
        Dim dtcs As DataTable = getFieldare.GetOtherField(sqlconn)
        sqlconn.Close()
        ' Every field that GetOtherField returns becomes one row whose text, value and Name
        ' columns all hold the field's Name, matching the shape of GetListBZ.
        For Each dtc As DataRow In dtcs.Rows
            dtr = dt.NewRow
            dtr.Item("text") = dtc("Name")
            dtr.Item("value") = dtc("Name")
            dtr.Item("Name") = dtc("Name")
            dt.Rows.Add(dtr)
        Next
        GetListOF = dt
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Sub DelDisp(Id As Integer)
        Dim dis As New Disp
        dis.DelDisp(Id)
    End Sub

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Sub EditDisp(Id As Integer, Cid As Long, FieldName As String, DispName As String, DefDisp As Short, SorO As Short)
        Dim dis As New Disp
        dis.EditDisp(Id, Cid, FieldName, DispName, DefDisp, SorO)

    End Sub
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Sub AddDisp(CId As Integer, FieldName As String, DispName As String, DefDisp As Short, SorO As Short)
        Dim dis As New Disp
        dis.AddDisp(CId, FieldName, DispName, DefDisp, SorO)
    End Sub
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Sub AddDisp_Pr(CId As Integer, FieldName As String, DispName As String, DefDisp As Short, SorO As Short)
        Dim dc As New GARRAVEX.Catalog.CatalogBase
        Dim dt1 As DataTable = dc.GetCatalog(CId)
        Dim dis As New Disp
        ' Unlike AddDisp, the entry is attached to the parent node: the Pid column of the first
        ' row returned by GetCatalog for CId.
        dis.AddDisp(dt1.Rows(0).Item("Pid"), FieldName, DispName, DefDisp, SorO)
    End Sub
    ''从此复制其他区域属性
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Sub Chanfrom_Of(fromID As Integer, CID As Long)
        ' 功能	: 复制继承属性

        Dim fromOF As New ZaltaTro.ClTo_U.Cls_UpdateOtherFieldRefers

        Dim uc As New GARRAVEX.UserConn.UserConn

        Dim Condb As SqlClient.SqlConnection

        Condb = uc.GetSqlDBconn

        fromOF.CID = CID
        ' The source server and database are read from the same connection that runs the update,
        ' so properties are copied from node fromID to CID within this database.
        fromOF.FromServerName = Condb.DataSource
        fromOF.FromDatabaseName = Condb.Database
        fromOF.FromCID = fromID
        fromOF.UpdateOtherFieldRefers(Condb)
        Condb.Close()
    End Sub

    '------------------修改其他区域属性的继承 判断新建权限--------------------

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Function OFtao_right(CID As Long) As Boolean
        Dim uc As New GARRAVEX.UserConn.UserConn
        Dim Condb As SqlClient.SqlConnection = uc.GetSqlDBconn

        Dim getr As New ZaltaTro.ClTo_G.Cls_GetRight
        getr.ID = CID '节点ID
        getr.GetRight(Condb)
        Condb.Close()
        ' Only bit 15 of RightCode (value 32768) is tested: for example, 32769 returns True and
        ' 16384 returns False.
        If (getr.RightCode And 32768) <> 32768 Then
            Return False
        End If
        Return True
    End Function

End Class
