Imports System.Xml
Imports System.Xml.XPath
Imports ZaltaTro

''' <summary>
''' Builds an XML menu tree filtered by the current user's rights and writes it straight to the
''' response on the first request. Page_Load reads the form fields, picks a database connection
''' (falling back to the ClsPub defaults), gets the rights rows from Cls_MenuRight and copies each
''' allowed MenuItem from MenuData.xml into a new document. gXMLHs must run before that loop,
''' because the loop uses xhs to find each item's parent. SetMenuPara may prefix the session
''' clipboard text to the menu parameter before it is passed on.
''' </summary>
Public Class RightMenu
Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Maps each MenuData node's mId to its parent's mId. gXMLHs fills it and the row loop reads
    ''' it.
    ''' </summary>
    Dim xhs As New Hashtable
    Dim clPubInst As New ClsPub
    Protected Shadows ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return Context.Profile
        End Get
    End Property
    Protected Shadows ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return Context.ApplicationInstance
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            Response.Clear()
            Response.ContentType = "text/xml"
            Response.Charset = "gb2312"
            Dim Cls_MenuRight As New ZaltaTro.ClTo_M.Cls_MenuRight
            Dim dv As DataView = Nothing
            Dim dr As DataRowView
            Dim strmid As String
            Dim mEnable As Integer
            Dim mpara As String
            Dim iCID As Integer
            Dim strDb As String
            Dim istv As String
            Dim blIstv As Boolean
            Dim strSv As String
            Dim mVisible As Integer
            Dim strWhere As String

            Dim sqlconn1 As SqlClient.SqlConnection
            strSv = Request.Form("sv")
            strDb = Request.Form("db")
            strMId = Request.Form("cid")
            mpara = Request.Form("mpara")
            istv = Request.Form("istv")
            ' An empty cid gives 0, and non-numeric text makes CInt throw.
            If strMId <> String.Empty Then
                iCID = CInt(strMId)
            Else
                iCID = 0
            End If

            ' Defaults to True when istv is absent.
            If istv <> String.Empty Then
                blIstv = CBool(istv)
            Else
                blIstv = True
            End If

            ' A negative cid, or a missing server or database, switches to the default server and
            ' database from ClsPub.
            If iCID < 0 Or strSv = "" Or strDb = "" Then
                strSv = ClsPub.curSV
                strDb = ClsPub.curDB
            End If

            Dim UserConn As New GARRAVEX.UserConn.UserConn
            sqlconn1 = UserConn.GetSqlDBconn(strSv, strDb)
            If sqlconn1 IsNot Nothing Then
                UserConn.ReSet(strSv, strDb)
                ' A user id of 0 or -999 is handled like a failed connection: it is closed, the
                ' defaults are used and mpara is forced to "DB,5".
                If UserConn.UserUID = 0 Or UserConn.UserUID = -999 Then
                    sqlconn1.Close()

                    UserConn.ReSet(ClsPub.curSV, ClsPub.curDB)
                    sqlconn1 = UserConn.GetSqlDBconn
                    mpara = "DB,5"
                End If
            Else
                UserConn.ReSet(ClsPub.curSV, ClsPub.curDB)
                sqlconn1 = UserConn.GetSqlDBconn
                mpara = "DB,5"
            End If

            ' Runs after the fallback, so even a forced "DB,5" gets the clipboard prefix when one
            ' is stored.
            SetMenuPara(mpara)

            With Cls_MenuRight
                .CID = iCID
                .IsTreeView = blIstv
                .OperationUid = ClsPub.OperationUid
                .Password = ClsPub.Password
                .RightCode = 0
                .Ver = ClsPub.gIniInfo("login", "SysVerName")
                .Para = mpara

                ' Rights rows with these numbers are never emitted. If mpara contains SEARCH in
                ' any letter case, three more are dropped.
                strWhere = "No <> 999 and No <> 85 and No <> 86 and No <> 87 and No<> 88"
                If mpara.ToUpper.IndexOf("SEARCH") > -1 Then
                    strWhere &= " and No <> 102 and No <> 45 and No <> 46"
                End If
                '此查询用于查用户权限控制
                dv = New DataView(Cls_MenuRight.MenuRight(sqlconn1), strWhere, "", DataViewRowState.CurrentRows)

            End With

            If sqlconn1 IsNot Nothing Then
                sqlconn1.Close()
            End If

            Dim docMenuRight As New XmlDocument
            Dim docMenuData As New XmlDocument
            ' GetElementById only finds mId values declared as ID in the file's DTD, which is why
            ' the document type is imported too.
            docMenuData.Load(Request.MapPath("MenuData.xml"))
            Dim elMenuDataXMLRoot As XmlNode = docMenuData.FirstChild
            Dim elMenuDataDocTypeRoot As XmlNode = docMenuData.DocumentType
            Dim elMenuDataDocElRoot As XmlNode = docMenuData.DocumentElement
            Dim elMenuDataFinMenuItem As XmlNode = docMenuData.SelectSingleNode("Root//MenuItem")
            gXMLHs(elMenuDataFinMenuItem, elMenuDataDocElRoot)

            ' Shallow imports copy nodes without their children. The output starts with only the
            ' declaration, doctype, root and first MenuItem, and other items are added per row.
            Dim elMenuRightXMLRoot As XmlNode = docMenuRight.ImportNode(elMenuDataXMLRoot, False)
            Dim elMenuRightDocTypeRoot As XmlNode = docMenuRight.ImportNode(elMenuDataDocTypeRoot, False)
            Dim elMenuRightDocElRoot As XmlNode = docMenuRight.ImportNode(elMenuDataDocElRoot, False)
            Dim elMenuRightFinMenuItem As XmlNode = docMenuRight.ImportNode(elMenuDataFinMenuItem, False)
            docMenuRight.AppendChild(elMenuRightXMLRoot)
            docMenuRight.AppendChild(elMenuRightDocTypeRoot)
            docMenuRight.AppendChild(elMenuRightDocElRoot)
            elMenuRightDocElRoot.AppendChild(elMenuRightFinMenuItem)
            ' For a row with no 12, strmid is "m12". If xhs maps "m12" to "m3" and m3 is already
            ' in the output, m12 is appended under it. Otherwise m3 is imported first.
            For Each dr In dv
                strmid = "m" & Convert.ToInt32(dr.Item("no"))
                mEnable = Convert.ToByte(dr.Item("enable"))
                mVisible = Convert.ToByte(dr.Item("visible"))
                Dim elMenuRightMenuItem As XmlNode
                Dim elMenuDataMenuItem As XmlNode

                Dim NodeItemPId As String = xhs(strmid)
                Dim RightMenuNodeItem As XmlNode = docMenuRight.GetElementById(NodeItemPId)
                If RightMenuNodeItem Is Nothing Then
                    Dim elTempMenuItem As XmlNode = docMenuData.GetElementById(NodeItemPId)
                    ' The imported parent is attached only when its own parent is already in the
                    ' output. The parent's element must exist in MenuData, or this line throws.
                    Dim NodeItemPPId As String = elTempMenuItem.ParentNode.Attributes("mId").Value
                    RightMenuNodeItem = docMenuRight.ImportNode(elTempMenuItem, False)
                    Dim elPMenuItem As XmlNode = docMenuRight.GetElementById(NodeItemPPId)
                    If Not elPMenuItem Is Nothing Then
                        elPMenuItem.AppendChild(RightMenuNodeItem)
                    End If

                    elMenuDataMenuItem = docMenuData.GetElementById(strmid)
                    elMenuRightMenuItem = docMenuRight.ImportNode(elMenuDataMenuItem, False)
                    RightMenuNodeItem.AppendChild(elMenuRightMenuItem)

                    ' The row's enable and visible values overwrite the copied attributes, so
                    ' these attributes must exist on the MenuData element.
                    elMenuRightMenuItem.Attributes("mEnable").Value = mEnable
                    elMenuRightMenuItem.Attributes("mVisible").Value = mVisible
                Else
                    elMenuDataMenuItem = docMenuData.GetElementById(strmid)
                    elMenuRightMenuItem = docMenuRight.ImportNode(elMenuDataMenuItem, False)
                    RightMenuNodeItem.AppendChild(elMenuRightMenuItem)
                    elMenuRightMenuItem.Attributes("mEnable").Value = mEnable
                    elMenuRightMenuItem.Attributes("mVisible").Value = mVisible
                End If
            Next
            ' Save writes the document, with its XML declaration, directly to the output stream.
            docMenuRight.Save(Response.OutputStream)
            Response.Flush()
        End If
    End Sub
    ''' <summary>
    ''' Recursively records each node's mId against its parent's mId, starting from the first
    ''' MenuItem with the root as its parent. Hashtable.Add throws if a key repeats, so every
    ''' visited node needs a distinct key.
    ''' </summary>
    Public Sub gXMLHs(ByVal xmn As XmlNode, ByVal xmnp As XmlNode)
        Dim xas As XmlAttribute = xmn.Attributes("mId")
        Dim xasp As XmlAttribute = xmnp.Attributes("mId")
        Dim ss As String = trimnothing(xas)
        Dim ssp As String = trimnothing(xasp)
        xhs.Add(ss, ssp)
        If xmn.HasChildNodes Then
            Dim i As Integer
            For i = 0 To xmn.ChildNodes.Count - 1
                Dim xn As XmlNode = xmn.ChildNodes.Item(i)
                Dim xnp As XmlNode = xn.ParentNode
                gXMLHs(xn, xnp)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Nodes without an mId attribute get the key "m0".
    ''' </summary>
    Public Function trimnothing(ByVal xma As XmlAttribute) As String
        If xma Is Nothing Then
            Return "m0"
        Else
            Return xma.Value
        End If
    End Function
    ''' <summary>
    ''' ByRef, so the caller's mpara changes. For any value other than the three listed, stored
    ''' clipboard text is prepended: clipboard "abc" with "DB,5" gives "abcDB,5".
    ''' </summary>
    Public Sub SetMenuPara(ByRef mpara As String)
        Dim mlsflag As Boolean = mpara = "ALLNET,1" Or mpara = "SERVER,1" Or mpara = "DB,1"
        If Not mlsflag Then
            If Not Session("clipBoard") Is Nothing Then
                mpara = Session("clipBoard").ToString + mpara
            End If
        End If
    End Sub

End Class
