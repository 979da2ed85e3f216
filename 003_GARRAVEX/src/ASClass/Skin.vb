' Builds ASP.NET pages from XML skin files under the application's web folder. A registry file
' maps a skin name to a folder. AddControl(Page, Var, PageName) reads that folder's page file,
' loads each listed user control into the page control it names, and sets the control's members
' through SetProperty. AddControl(Page) instead swaps form-level HTML elements marked with a
' Classtype attribute for generated controls. GetXmlDocument resolves every path against the
' physical application root, and the two handlers forward requests to pages under web by
' Server.Execute, carrying the query string along.
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Xml
Imports System.Reflection
Imports System.IO
Namespace ASClass
Public Class Skin
    Public Sub New()
    End Sub
    Public Function GetSkinPath(ByVal Var As String) As String
        ' Each lookup rereads the registry file from disk, and nothing is cached between calls, so
        ' edits to the file apply on the next request.
        Dim Xml As XmlDocument = GetXmlDocument("Web\Skin.xml")
        If Xml Is Nothing Then
            Return String.Empty
        End If
        ' Scans the children of the document's second top-level node and takes the first element
        ' whose var attribute equals Var. No match gives an empty string, as does a missing or
        ' unreadable file.
        For Each item As XmlElement In Xml.ChildNodes(1)
            If item.Attributes("var").InnerXml = Var Then
                Return item.Attributes("Path").InnerXml

            End If
        Next
        Return String.Empty
    End Function
    Public Function GetSkinValue(ByVal var As String, ByVal key As String) As String
        Dim Xml As XmlDocument = GetXmlDocument("Web\Skin.xml")
        If Xml Is Nothing Then
            Return String.Empty
        End If
        For Each item As XmlElement In Xml.ChildNodes(1)
            If item.Attributes("var").InnerXml = var Then
                ' key selects any attribute of the matching element, so one entry can carry more
                ' values than Path.
                Return item.Attributes(key).InnerXml
            End If
        Next
        Return String.Empty
    End Function

    Public Function GetXmlDocument(ByVal oPath As String) As XmlDocument
        ' Backslashes become the platform separator. A path that does not already contain the
        ' physical application root is combined with it, so web\x.xml is looked up under the
        ' application folder.
        oPath = oPath.Replace("\"c, Path.DirectorySeparatorChar)
        If oPath.IndexOf(HttpContext.Current.Request.PhysicalApplicationPath) = -1 Then
            oPath = Path.Combine(HttpContext.Current.Request.PhysicalApplicationPath, oPath)
        End If
        ' A missing file and a load error both come back as Nothing, so callers only need to test
        ' for Nothing.
        If Not File.Exists(oPath) Then
            Return Nothing
        Else
            Dim Doc As New XmlDocument
            ' With no resolver, Load does not fetch external DTDs or entities that the file refers
            ' to.
            Doc.XmlResolver = Nothing
            Try
                Doc.Load(oPath)
            Catch ex As Exception
                Doc = Nothing
            End Try
            Return Doc
        End If
    End Function
    Public Sub AddControl(ByRef oPage As Page, ByVal Var As String, ByVal PageName As String)
        ' For example, a skin whose Path is Skin/Blue with PageName Index gives
        ' web\Skin/Blue/Index.xml, which GetXmlDocument then roots at the application folder. An
        ' unknown skin gives web\/Index.xml.
        Dim path As String = GetSkinPath(Var) & "/" & PageName & ".xml"
        Dim Xml As XmlDocument = GetXmlDocument("web\" & path)
        If Xml Is Nothing Then
            Exit Sub
        End If
        ' If the document has only one top-level node, ChildNodes(1) is Nothing and no control is
        ' added.
        If Xml.ChildNodes(1) Is Nothing Then
            Exit Sub
        End If
        For Each item As XmlElement In Xml.ChildNodes(1)
            If item Is Nothing Then
                Continue For
            End If
            ' id names the target control already on the page and path names the user control file
            ' to load. The loaded control's members are set before it is added to the control
            ' tree.
            Dim oControl As Control = oPage.FindControl(item.Attributes("id").InnerXml)
            Dim Clcontrol As Control = oPage.LoadControl(item.Attributes("path").InnerXml)
            ' And evaluates both sides, and the control is added only when both the target and the
            ' loaded control exist.
            If Not oControl Is Nothing And Not Clcontrol Is Nothing Then
                SetProperty(Clcontrol, item.ChildNodes)
                oControl.Controls.Add(Clcontrol)
            End If
        Next
    End Sub
    Public Sub AddControl(ByRef oPage As Page)
        If oPage.Form Is Nothing Then
            Exit Sub
        End If
        ' The form's controls are copied to an array first because the loop inserts into and
        ' removes from the live collection, which would disturb enumerating it directly.
        Dim ControlArr(oPage.Form.Controls.Count - 1) As Control
        oPage.Form.Controls.CopyTo(ControlArr, 0)
        For Each item As Control In ControlArr
            Dim oHtmlControl As HtmlControls.HtmlControl = Nothing
            Try
                ' Children that are not an HtmlControl, such as literal text, throw here. The
                ' exception is swallowed, oHtmlControl stays Nothing and the item is skipped.
                oHtmlControl = CType(item, HtmlControls.HtmlControl)
            Catch ex As Exception

            End Try
            If Not oHtmlControl Is Nothing Then
                ' A matching element is replaced in place. The generated control is inserted at
                ' the element's index, which pushes the element one slot later, and the element is
                ' then removed, so document order is kept. The attribute keeps its value after
                ' replacement, so at most one of the three branches matches.
                If oHtmlControl.Attributes("Classtype") = "DataControl" Then
                    Dim oDataControl As New DataControl(oPage, oHtmlControl)
                    oPage.Form.Controls.AddAt(oPage.Form.Controls.IndexOf(oHtmlControl), oDataControl.GetHtmlControl)
                    oPage.Form.Controls.Remove(oHtmlControl)
                End If
            End If

            If Not oHtmlControl Is Nothing Then
                If oHtmlControl.Attributes("Classtype") = "DataReFileControl" Then
                    Dim oDataControl As New DataReFileControl(oPage, oHtmlControl)
                    oPage.Form.Controls.AddAt(oPage.Form.Controls.IndexOf(oHtmlControl), oDataControl.GetHtmlControl)
                    oPage.Form.Controls.Remove(oHtmlControl)
                End If
            End If

            If Not oHtmlControl Is Nothing Then    '添加客服中心
                If oHtmlControl.Attributes("Classtype") = "OnlineService" Then
                    Dim oDataControl As New OnlineService(oPage, oHtmlControl)
                    oPage.Form.Controls.AddAt(oPage.Form.Controls.IndexOf(oHtmlControl), oDataControl.GetHtmlControl)
                    oPage.Form.Controls.Remove(oHtmlControl)
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Each child element names a public field or property in "key" and gives its "value", converted
    ''' to the member's type. If both a field and a property have that name, both are set.
    ''' </summary>
    Public Sub SetProperty(ByRef oControl As Control, ByRef XmlNodes As XmlNodeList)
        For Each Xml As XmlElement In XmlNodes
            Dim Field As FieldInfo = oControl.GetType.GetField(Xml.Attributes("key").InnerXml)
            Dim Property_ As PropertyInfo = oControl.GetType.GetProperty(Xml.Attributes("key").InnerXml)

            If Not Field Is Nothing Then
                ' Convert.ChangeType needs a convertible target type. A value of "10" for an
                ' Integer member becomes 10, while text that cannot convert throws and the
                ' remaining entries are not applied.
                Field.SetValue(oControl, Convert.ChangeType(Xml.Attributes("value").InnerXml, Field.FieldType))
            End If
            If Not Property_ Is Nothing Then
                Property_.SetValue(oControl, Convert.ChangeType(Xml.Attributes("value").InnerXml, Property_.PropertyType), Nothing)
            End If
        Next
    End Sub
End Class
Class Handler
    Implements System.Web.IHttpHandler, IRequiresSessionState

    ''' <summary>
    ''' Maps a request such as /app/news.html to the pageName news and runs web/Default.aspx within
    ''' the same request, with the original query followed by &amp;pageName=news. Without a query
    ''' the URL becomes Default.aspx?&amp;pageName=news.
    ''' </summary>
    Public Sub ProcessRequest(ByVal Context As HttpContext) Implements System.Web.IHttpHandler.ProcessRequest
        Dim req As HttpRequest = Context.Request
        Dim url As String = req.Url.AbsolutePath
        ' A path with no dot, or whose last dot comes before the last slash, gives a negative
        ' length and Substring throws.
        Dim pagename As String = url.Substring(url.LastIndexOf("/") + 1, url.LastIndexOf(".") - url.LastIndexOf("/") - 1)
        url = req.Url.AbsoluteUri
        ' Everything after the last question mark is forwarded as it stands, without re-encoding.
        Dim para As String = IIf(url.LastIndexOf("?") = -1, "", url.Substring(url.LastIndexOf("?") + 1))
        Context.Server.Execute(req.ApplicationPath & "/web/Default.aspx?" & para & "&pageName=" & pagename)
    End Sub

    Public ReadOnly Property IsReusable() As Boolean Implements System.Web.IHttpHandler.IsReusable
        Get
            ' False makes ASP.NET create a new handler instance for each request instead of
            ' pooling one.
            Return False
        End Get
    End Property

End Class
Class Handler_getImgData
    Implements System.Web.IHttpHandler, IRequiresSessionState

    Public Sub ProcessRequest(ByVal Context As HttpContext) Implements System.Web.IHttpHandler.ProcessRequest
        Dim req As HttpRequest = Context.Request
        Dim url As String = req.Url.AbsolutePath
        url = req.Url.AbsoluteUri
        Dim para As String = IIf(url.LastIndexOf("?") = -1, "", url.Substring(url.LastIndexOf("?") + 1))
        ' Forwards the same way as Handler but to getImgData.aspx and without a pageName.
        ' IRequiresSessionState gives the executed page session access.
        Context.Server.Execute(req.ApplicationPath & "/Web/getImgData.aspx?" & para)
    End Sub

    Public ReadOnly Property IsReusable() As Boolean Implements System.Web.IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

End Class
End Namespace
