Imports System.Web

Imports System.Xml
Imports GARRAVEX.Catalog
Imports GARRAVEX.ICO
Imports GARRAVEX.UserConn.UserConn
Imports ZaltaTro.ClTo_G
Imports ZaltaTro.ClTo_D
Imports ZaltaTro.ClTo_P
Imports ZaltaTro.ClToMod
Imports ZaltaTro.ClTo_M
Imports GARRAVEXLibrary.UserConfig
Imports System.Data.SqlClient

Partial Class File_FileList_FileList
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' ChSession runs at Init, so any server or database switch requested on the query string is
    ''' applied before Page_Load builds the page.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ChSession()
    End Sub

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function IsUseBigICO() As Boolean
        ' Returns the Line setting of the user configuration. GetPageSize and HtmlDt use it to
        ' choose between 40 px and 20 px rows and between 32 px and 16 px icons.
        Dim uC As New GARRAVEXLibrary.UserConfig
        IsUseBigICO = uC.Line
    End Function
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Function IsShowMuneBar() As Boolean
        Dim uC As New GARRAVEXLibrary.UserConfig
        ' Reads the "MisBar" setting. False is the default when the setting is absent.
        IsShowMuneBar = uC.GetValue("MisBar", False)
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetRightCode(ByVal id As Long) As Boolean
        ' The connection is closed in the Finally block even when GetRight throws. Only the
        ' CanBorrow flag of the loaded rights object is returned to the client.
        Dim CGR As New ZaltaTro.ClTo_G.Cls_GetRight
        Dim DC As New GARRAVEX.UserConn.UserConn
        Dim MyConnDB As SqlClient.SqlConnection = DC.GetSqlDBconn()
        Try
            CGR.ID = id
            CGR.GetRight(MyConnDB)
        Finally
            MyConnDB.Close()
        End Try
        GetRightCode = CGR.CanBorrow
    End Function

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Registers this page type so that its methods marked with the Ajax attribute can be
        ' called from client script.
        Ajax.Utility.RegisterTypeForAjax(GetType(File_FileList_FileList))
        Me.OtherLoad()
        ' Emits a script block that defines the global uid variable for client code. It holds
        ' OperationUid as a bare number literal.
        Java.Text = "<Script>var uid=" & ClsPub.OperationUid & "</Script>"
    End Sub

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function GetDate(ByVal CId As Long) As DataTable
        ' Opens the category with 0 as the second argument and an empty order string, unlike
        ' openCatlog, which computes both.
        Dim C As New CatalogBase
        Return C.OpenCategory(CId, 0, "")

    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Function ReSetSession(ByVal sv As String, ByVal db As String) As Integer
        ' Re-points the user connection at the given server and database. It returns the user id
        ' as it stands after the reset.
        Dim Con As New GARRAVEX.UserConn.UserConn
        Con.ReSet(sv, db)
        Return Con.UserUID
    End Function

    Public Sub ChSession()
        Dim C As New GARRAVEXLibrary.GARRAVEX_UserConn
        ' The switch happens only when both SV and DB are non-empty and at least one of them
        ' differs from the current server or database name. Repeat visits to the same pair
        ' therefore do not reset the connection.
        If Request.QueryString("SV") <> "" And Request.QueryString("DB") <> "" AndAlso (Request.QueryString("SV") <> C.SerSVName Or Request.QueryString("DB") <> C.SerDBName) Then
            C.U_ReSet(Request.QueryString("SV"), Request.QueryString("DB"))
        End If
    End Sub


    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Function GetUid() As Integer
        ' Returns the user id as seen through a fresh CatalogBase.
        Dim C As New CatalogBase
        Return C.UserUID
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Function GetPath(ByVal type As String, ByVal Cid As String) As String
        Dim C As New CatalogBase
        ' Search results have no catalog path, so "Search", "SearchSP" or an empty Cid yields "".
        ' Any other Cid must be numeric, or CLng throws.
        If type <> "Search" And Cid <> "" And type <> "SearchSP" Then
            Return C.GetPath(CLng(Cid))
        Else
            Return ""
        End If

    End Function
    '============function=============
    '// 函数名：OtherLoad
    '// 部分：  其他操作
    Public Sub OtherLoad()
        ' Configures the batch-update button and shows exactly one of CategoryPicTR and fileTitle,
        ' depending on the user's CategoryPic setting.
        Dim C As New CatalogBase

        ' The random value appended to the dialog URL makes each request distinct, so the browser
        ' does not reuse a cached copy of BatchUpdate.aspx.
        BatchUp.Attributes.Add("Onclick", "callDialog1('../file/BatchUpdate.aspx?'+Math.random(),550,520);")

        Dim uC As New GARRAVEXLibrary.UserConfig
        If Not uC.CategoryPic Then
            CategoryPicTR.Style.Add("display", "none")
            fileTitle.Style.Add("display", "")
        Else
            CategoryPicTR.Style.Add("display", "")
            fileTitle.Style.Add("display", "none")
        End If
    End Sub


    ''' <summary>
    ''' Loads the field-name and display-name lists for catalog Cid using the "GetNextT" operation,
    ''' under the current user's id and password. It opens and closes its own connection.
    ''' </summary>
    Public Function GetDisp(ByVal Cid As Long) As DataTable
        Dim DC As New GARRAVEX.UserConn.UserConn
        Dim DIC As New Cls_PropDispInfo
        DIC.CID = Cid
        DIC.Description = ""
        DIC.OperationUid = DC.UserUID
        DIC.Password = DC.UserPsw
        DIC.Operation = "GetNextT"
        Dim MyConnDB As SqlClient.SqlConnection = DC.GetSqlDBconn()
        Try
            GetDisp = DIC.PropDispInfo(MyConnDB)
        Finally
            MyConnDB.Close()
        End Try
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Function GetXml(ByVal CId As Long, ByVal Kind As Integer) As DataTable
        Dim xmlStr As String = String.Empty
        ' Each Kind from 0 to 4 maps to its own column-definition XML file under FileList/XML. Any
        ' other Kind leaves xmlStr empty.
        Select Case Kind
            Case 0
                xmlStr = "FileList_Columns.xml"
            Case 1
                xmlStr = "FileList_R.xml"
            Case 2
                xmlStr = "FileList_D.xml"
            Case 3
                xmlStr = "FileList_Z.xml"
            Case 4
                xmlStr = "FileList_W.xml"
        End Select
        Dim Que As System.Web.HttpRequest = HttpContext.Current.Request
        Dim Theme_BaseDS As New DataSet
        Theme_BaseDS.ReadXml(Que.PhysicalApplicationPath + "/FileList/XML/" + xmlStr)

        Dim uc As New GARRAVEX.UserConn.UserConn
        Dim MyConnDB As SqlClient.SqlConnection = uc.GetSqlDBconn()
        ' Typ is 2 only for the root catalog (CId 0) in the default column set (Kind 0). Every
        ' other combination gets 1.
        Dim Typ As Int16 = CType(IIf(CId = 0 And Kind = 0, 2, 1), Int16)
        Dim Cn As New ZaltaTro.ClToMod.Cls_ProName
        Try
            ' Errors while loading the display names are swallowed, so Cn keeps its default Fcn
            ' and Dcn and reshName still runs.
            Dim DispDt As DataTable = GetDisp(CId)
            If DispDt.Rows.Count <> 0 Then
                Cn.Fcn = DispDt.Rows(0)("FieldName").ToString.Split(CType(",", Char))
                Cn.Dcn = DispDt.Rows(0)("DispName").ToString.Split(CType(",", Char))
            End If
        Catch ex As Exception
        End Try
        Try
            ' The connection opened above is used only here and is closed in Finally. GetDisp uses
            ' a separate connection of its own.
            Cn.reshName(CShort(Kind), CInt(CId), MyConnDB, Typ)
        Finally
            MyConnDB.Close()
        End Try

        Dim RowTmp As DataRow
        Dim HeaderName As String
        ' For each column row in the XML, a non-empty name from GetTName, looked up by
        ' SortExpression, replaces HeaderText. An empty name keeps the header text from the XML
        ' file.
        For Each RowTmp In Theme_BaseDS.Tables(0).Rows
            HeaderName = Cn.GetTName(CStr(RowTmp("SortExpression")), 2)
            RowTmp("HeaderText") = IIf(HeaderName <> "", HeaderName, RowTmp("HeaderText"))
        Next
        Return Theme_BaseDS.Tables(0)
    End Function


    ''' <param name="Id">CID</param>
    ''' <param name="OrderBy">OrderBy</param>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Function openCatlog(ByVal Id As Long, ByVal OrderBy As String) As DataTable
        Dim C As New CatalogBase
        Dim Fie As String
        Dim s As String = String.Empty
        Dim list As String()
        Fie = "ID;Subject;Suffix;Tag;Size;Path;Operation;UpdateUser;UpdateTime;Owner;FileNO;FileDate;Author;MjID;Emergency;Quantity;Pages;GeogID;ZTC;FLH;Description;QZH;Mode;ArchiveNO;Tier;Tier_Sequence;Children;BGQX;GDBH;StartDate;EndDate;Frequency;Category_No;Kind;Prop;State;Rela"
        ' Only the first space-separated word of OrderBy is checked, lowercased and trimmed.
        ' "Subject desc" yields "subject", and an empty OrderBy yields "".
        list = Split(OrderBy, " ")
        If list.Length > 0 Then
            s = list(0).ToLower.Trim
        End If

        ' i stays -888 unless the first word is non-empty and does not occur anywhere in the
        ' lowercased field list, in which case i is 0. The check is a substring search, so "sub"
        ' counts as found. "Foo asc" gives 0, while "Subject desc" keeps -888.
        Dim i As Integer = -888
        If s <> String.Empty And Fie.ToLower.IndexOf(s) = -1 Then
            i = 0
        End If

        Return C.OpenCategory(Id, i, OrderBy)
    End Function


    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Function openSearchCatlog(ByVal Id As Long, ByVal OrderBy As String) As DataTable
        ' Uses the same order-word check as openCatlog. The only difference is the extra Short
        ' argument of 1 passed to OpenCategory.
        Dim C As New CatalogBase
        Dim Fie As String
        Dim s As String = String.Empty
        Dim list As String()
        Fie = "ID;Subject;Suffix;Tag;Size;Path;Operation;UpdateUser;UpdateTime;Owner;FileNO;FileDate;Author;MjID;Emergency;Quantity;Pages;GeogID;ZTC;FLH;Description;QZH;Mode;ArchiveNO;Tier;Tier_Sequence;Children;BGQX;GDBH;StartDate;EndDate;Frequency;Category_No;Kind;Prop;State;Rela"
        list = Split(OrderBy, " ")
        If list.Length > 0 Then
            s = list(0).ToLower.Trim
        End If

        Dim i As Integer = -888
        If s <> String.Empty And Fie.ToLower.IndexOf(s) = -1 Then
            i = 0
        End If

        Return C.OpenCategory(Id, i, OrderBy, CType(1, Short))
    End Function

    '' <summary>
    '' OPEN Original Category.
    '' </summary>
    '' <returns>Original Category.</returns>
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Function openOrgCatlog() As DataTable
        ' Returns the catalog table produced by CatalogBase.GetOrgCatalog.
        Dim C As New CatalogBase
        Return C.GetOrgCatalog
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Function Search(ByVal OrderBy As String) As DataTable
        Dim S_S As New GARRAVEX.Catalog.Search_Super
        Dim SA As New GARRAVEX.Catalog.SearchValue

        ' An empty OrderBy falls back to the sort order stored in SearchValue, if one is set. Any
        ' error while reading that value is ignored and the empty order is kept.
        If OrderBy = "" Then
            Try
                If Not SA.OrderBy Is Nothing Then
                    OrderBy = SA.OrderBy
                End If
            Catch ex As Exception
            End Try
        End If

        ' Every search criterion comes from the SearchValue object rather than from the caller.
        ' Only OrderBy is a parameter, and -888 is passed as the final Short.
        Search = S_S.SuperSearch(SA.CID, SA.SearKey, SA.OnlyArchive, SA.OnlyNOArchive, SA.OtherField, SA.CateGory, SA.Entry, SA.FullText, SA.T1, SA.T2, OrderBy, CShort(-888))
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Function SearchSP() As DataTable
        ' All criteria come from a new ProcessStatesValue, so this method takes no parameters.
        Dim SA As New ProcessStatesValue
        Dim PS As New GARRAVEX.Catalog.Search_processStates
        SearchSP = PS.ProcessStates(SA.CID, SA.Jyed, SA.Jying, SA.CateGory, SA.Entry, SA.Pzed, SA.Pzing, SA.CName, SA.StartDate, SA.EndDate)
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Function GetPageSize(ByVal Size As Integer) As Integer
        Dim PageSize As Integer
        Dim height As Integer
        ' The raw pixel height is kept in session under "HeightPixel" before the row count is
        ' derived from it.
        Session("HeightPixel") = Size
        Dim S As New GARRAVEXLibrary.UserConfig
        ' Large icons reserve 245 px and use 40 px rows, while small icons reserve 220 px and use
        ' 20 px rows. A shown category picture takes another 80 px. With Size 800, large icons and
        ' a picture: 800-245-80 = 475, and 475/40 = 11.875, which rounds to 12.
        If IsUseBigICO() = True Then
            height = Size - 245
            If S.CategoryPic = True Then
                height = height - 80
            End If
            PageSize = CInt(Math.Round(height / 40))
        Else
            height = Size - 220
            If S.CategoryPic = True Then
                height = height - 80
            End If
            ' The same 800 px with small icons and a picture gives 800-220-80 = 500, and 500/20 =
            ' 25 rows.
            PageSize = CInt(Math.Round(height / 20))
        End If
        ' The result is clamped between FileMix and FileMax. FileMax is applied first, so FileMix
        ' wins if the two overlap.
        If PageSize > S.FileMax Then
            PageSize = S.FileMax
        End If
        If PageSize < S.FileMix Then
            PageSize = S.FileMix
        End If
        Return PageSize
    End Function
    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Function GetCatlog(ByVal Cids As String, ByVal XmlCol() As String) As DataTable
        Dim CatDS As New DataSet
        Dim C As New CatalogBase
        Dim SV As String = String.Empty
        Dim CatDt As DataTable
        Dim GC As New ZaltaTro.ClTo_G.Cls_GetCatalogFromCID
        Dim Uc As New GARRAVEX.UserConn.UserConn
        Dim MyConnDB As SqlClient.SqlConnection = Uc.GetSqlDBconn()
        ' CIDs is passed through as the caller's string, together with the current user's id and
        ' password.
        GC.CIDs = Cids
        GC.OperationUid = Uc.UserUID
        GC.Password = Uc.UserPsw
        Try
            CatDt = GC.GetCatalogFromCID(MyConnDB)
        Finally
            MyConnDB.Close()
        End Try
        ' The raw catalog rows are reshaped for display by HtmlDt, which keeps the fixed columns
        ' plus those named in XmlCol.
        Return HtmlDt(CatDt, XmlCol)
    End Function

    Function HtmlDt(ByVal Dtt As DataTable, ByVal Col() As String) As DataTable
        ' Eleven fixed string columns are always present, whatever the caller asks for.
        Dim Dt As New DataTable
        Dt.Columns.Add(New DataColumn("HtmlDate", System.Type.GetType("System.String")))
        Dt.Columns.Add(New DataColumn("SuffImg", System.Type.GetType("System.String")))
        Dt.Columns.Add(New DataColumn("SV", System.Type.GetType("System.String")))
        Dt.Columns.Add(New DataColumn("DB", System.Type.GetType("System.String")))
        Dt.Columns.Add(New DataColumn("Style", System.Type.GetType("System.String")))
        Dt.Columns.Add(New DataColumn("ID", System.Type.GetType("System.String")))
        Dt.Columns.Add(New DataColumn("Kind", System.Type.GetType("System.String")))
        Dt.Columns.Add(New DataColumn("Suffix", System.Type.GetType("System.String")))
        Dt.Columns.Add(New DataColumn("HtmlSubject", System.Type.GetType("System.String")))
        Dt.Columns.Add(New DataColumn("Des", System.Type.GetType("System.String")))
        Dt.Columns.Add(New DataColumn("GDBH", System.Type.GetType("System.String")))

        ' Column names requested by the client are added only if not already present, so
        ' duplicates, or names matching a fixed column, are skipped.
        For Each Str As String In Col
            If Not Dt.Columns.Contains(Str) Then
                Dt.Columns.Add(New DataColumn(Str, System.Type.GetType("System.String")))
            End If
        Next

        Dim GC As New GARRAVEX.ICO.GetCreat
        Dim DI As DataRow
        Dim Dr As DataRow
        Dim DC As New GARRAVEX.UserConn.UserConn
        Dim DTC As DataColumn
        Dim Ic As Boolean = IsUseBigICO()
        ' Every row of Dtt must have FileDate, Mode, Suffix, Children, Kind, GDBH, Rela and State
        ' columns, because they are read by name below. Children and Kind must hold text
        ' convertible to Int16.
        For Each Dr In Dtt.Rows
            DI = Dt.NewRow
            For Each DTC In Dt.Columns
                ' Values are copied only for columns present in both tables. The computed columns
                ' set afterwards overwrite anything copied into them.
                If Dtt.Columns.Contains(DTC.ColumnName) Then
                    DI(DTC.ColumnName) = Dr(DTC.ColumnName)
                End If
            Next
            ' Every row is stamped with the current server and database names, so client-side
            ' links can target the right source.
            DI("SV") = DC.SerSVName
            DI("DB") = DC.SerDBName
            ' A null FileDate leaves both HtmlDate and HtmlSubject unset. Otherwise HtmlSubject
            ' receives the "new" image markup from IsNew, or "".
            If Not IsDBNull(Dr("FileDate")) Then
                Dim da As Date = CType(Dr("FileDate"), DateTime)
                DI("HtmlDate") = da.ToShortDateString
                DI("HtmlSubject") = IsNew(da)
            End If

            ' A null Mode is treated as 0 for the icon lookup.
            Dim Mode As Int16 = 0
            If Not IsDBNull(Dr("Mode")) Then
                Mode = CType(Dr("Mode"), Int16)
            End If

            ' The icon size string is "32" with large icons and "16" otherwise. It is computed
            ' once per call through Ic.
            If Ic = True Then
                DI("SuffImg") = GC.GetSufImgPath(CStr(Dr("Suffix")), Mode, CType(Dr("Children").ToString, Int16), CType(Dr("Kind").ToString, Int16), Dr("GDBH").ToString, "32", False)
            Else
                DI("SuffImg") = GC.GetSufImgPath(CStr(Dr("Suffix")), Mode, CType(Dr("Children").ToString, Int16), CType(Dr("Kind").ToString, Int16), Dr("GDBH").ToString, "16", False)
            End If
            ' The style is the relation colour followed by the state colour. When both apply, the
            ' later color rule, the state one, takes effect in CSS.
            DI("Style") = GetRelaStyle(Dr) + GetStateStyle(Dr)
            Dt.Rows.Add(DI)
        Next
        Return Dt
    End Function

    Private Function IsNew(ByVal [Date] As Date) As String
        ' Marks an item as new when its date plus one day is still later than now. This covers
        ' dates within the last 24 hours and any future date.
        If [Date].AddDays(1).CompareTo(Now) > 0 Then
            Return "<img border='0' src='images/new.gif'>"
        Else
            Return ""
        End If
    End Function
    Function GetRelaStyle(ByVal Row As DataRow) As String
        ' Only "#"-suffixed rows whose Rela has more than one character are coloured. Its first
        ' character picks the colour: Rela "12" gives #990000, while a single-character "1" gives
        ' "".
        If Row("Suffix").ToString.StartsWith("#") And (Row("Rela").ToString.Length > 1) Then
            Select Case Row("Rela").ToString.Substring(0, 1)
                Case "1"
                    Return "color:#990000;"
                Case "2"
                    Return "color:#000099;"
            End Select
        End If
        Return ""
    End Function
    Function GetStateStyle(ByVal Row As DataRow) As String
        ' An empty State counts as 0. Non-numeric text makes the Integer conversion throw.
        Dim State As Integer = CType(IIf(Row("State").ToString = "", 0, Row("State").ToString), Integer)
        Select Case State
            ' State 91 is the only value that colours the row red.
            Case 91
                Return "color:#ff0000;"		'预借阅
            Case Else
                Return ""
        End Select
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Function GetCatName(ByVal type As String, ByVal CID As String) As String
        Dim D As New GARRAVEXLibrary.GARRAVEX_File
        ' Both search types share one fixed title meaning "search results", without any database
        ' lookup.
        If type = "Search" Or type = "SearchSP" Then
            Return "查找结果"
        ElseIf CID <> "" And CID <> "0" Then
            Dim DT As DataTable = D.P_GetCatalog(CLng(CID))
            ' The recycle bin is titled with the user's display name followed by the suffix
            ' meaning "'s recycle bin". Every other catalog uses its Subject.
            If DT.Rows(0)("Suffix").ToString = "#RecycleBin" Then
                Return D.UserCName & "的回收站"
            Else
                Return CStr(DT.Rows(0)("Subject"))
            End If
        Else
            ' For an empty CID or "0", the root title is the database description.
            Dim st As String
            Dim DTtemp As DataTable
            Dim C As New ZaltaTro.ClTo_G.Cls_GetDbName
            Dim MyConnDB As SqlClient.SqlConnection = D.U_GetSqlDBconn()
            C.OperationUid = D.UserUID
            C.Password = D.UserPsw
            C.ServerName = D.SerSVName
            C.DatabaseName = D.SerDBName
            Try
                DTtemp = C.GetDbName(MyConnDB)
            Finally
                MyConnDB.Close()
            End Try
            st = ""
            ' The description is used only when the lookup returned a row with a non-null
            ' Description.
            If Not DTtemp Is Nothing AndAlso DTtemp.Rows.Count > 0 AndAlso Not IsDBNull(DTtemp.Rows(0)("Description")) Then
                st = CStr(DTtemp.Rows(0)("Description"))
            End If
            ' When no description was found, the database name is used instead.
            Return CType(IIf(st = String.Empty, D.SerDBName, st), String)
        End If

    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Function AllFind(ByVal Id As Long, ByVal Key As String) As Boolean
        ' Fills a SearchValue for a search of catalog Id that covers category, entry, full-text
        ' and other fields, with no archive filter and no sort order.
        Dim S As New SearchValue
        S.CateGory = True
        S.CID = Id
        S.OrderBy = ""
        S.Entry = True
        S.FullText = True
        S.OnlyArchive = False
        S.OnlyNOArchive = False
        S.OtherField = True
        S.SearKey = Key
        ' The time window runs from 1900-01-01 up to now, both written as text in the server's
        ' culture format.
        Dim Min As New Date(1900, 1, 1)
        S.T1 = CStr(Min)
        S.T2 = CStr(Now)
        ' Returns True once the properties are assigned.
        Return True
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Function Goback(ByVal CId As Long, ByVal type As String) As String
        ' At the root the back target is the database page. Its description is URL-encoded because
        ' it is placed in a query string.
        If CId = 0 Then

            Dim DbUc As New GARRAVEXLibrary.GARRAVEX_UserConn
            Dim GetDbName As New ZaltaTro.ClTo_G.Cls_GetDbName
            Dim MyConnDB As SqlClient.SqlConnection = DbUc.U_GetSqlDBconn()
            GetDbName.OperationUid = DbUc.UserUID
            GetDbName.Password = DbUc.UserPsw
            GetDbName.ServerName = DbUc.SerSVName
            GetDbName.DatabaseName = DbUc.SerDBName
            Dim DTtemp As DataTable = GetDbName.GetDbName(MyConnDB)
            MyConnDB.Close()
            Dim st As String = ""
            If Not DTtemp Is Nothing AndAlso DTtemp.Rows.Count > 0 AndAlso Not IsDBNull(DTtemp.Rows(0)("Description")) Then
                st = CStr(DTtemp.Rows(0)("Description"))
            End If
            st = HttpUtility.UrlEncode(st)
            Return "../MisFrame/misDataBase.aspx?DbDesc=" & st & "&SV=" & DbUc.SerSVName & "&Db=" & DbUc.SerDBName
        ElseIf type = "Search" Then
            Return "FileList.aspx?CID=" & CId
        Else
            ' Otherwise the parent is found through pid and then loaded a second time to read its
            ' Kind, which goes into the URL. A catalog with a null pid goes back to the root,
            ' CID=0, of the current server and database.
            Dim D As New GARRAVEXLibrary.GARRAVEX_File
            Dim DT As DataTable = D.P_GetCatalog(CId)
            Dim pId As Long
            If Not IsDBNull(DT.Rows(0)("pid")) Then
                pId = CLng(DT.Rows(0)("pid"))
                DT = D.P_GetCatalog(pId)
                Return "FileList.aspx?SV=" & D.SerSVName & "&DB=" & D.SerDBName & "&CID=" & pId & "&Type=" & type & "&Kind=" & DT.Rows(0)("Kind").ToString
            Else
                Return "FileList.aspx?SV=" & D.SerSVName & "&DB=" & D.SerDBName & "&CID=0"
            End If
        End If
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Function AddNewFile(ByVal Id As Long) As Long
        ' Creates a new catalog entry by copying the non-null properties of entry Id. Null fields
        ' are left at the AddFile defaults, and Dt must contain at least one row.
        Dim C As New CatalogBase
        Dim AddF As New AddFile
        Dim Dt As DataTable = C.GetCatalog(Id)
        If Not IsDBNull(Dt.Rows(0)("Author")) Then
            AddF.Catalog.Author = CStr(Dt.Rows(0)("Author"))
        End If
        If Not IsDBNull(Dt.Rows(0)("BGQX")) Then
            AddF.Catalog.BGQX = CType(Dt.Rows(0)("BGQX"), Short)
        End If
        If Not IsDBNull(Dt.Rows(0)("Description")) Then
            AddF.Catalog.Description = CStr(Dt.Rows(0)("Description"))
        End If
        If Not IsDBNull(Dt.Rows(0)("Emergency")) Then
            AddF.Catalog.Emergency = CStr(Dt.Rows(0)("Emergency"))
        End If
        If Not IsDBNull(Dt.Rows(0)("FileDate")) Then
            AddF.Catalog.FileDate = CStr(Dt.Rows(0)("FileDate"))
        End If
        If Not IsDBNull(Dt.Rows(0)("FLH")) Then
            AddF.Catalog.FLH = CStr(Dt.Rows(0)("FLH"))
        End If
        If Not IsDBNull(Dt.Rows(0)("GeogID")) Then
            AddF.Catalog.GeogID = CStr(Dt.Rows(0)("GeogID"))
        End If
        If Not IsDBNull(Dt.Rows(0)("Kind")) Then
            AddF.Catalog.Kind = CType(Dt.Rows(0)("Kind"), Short)
        End If
        If Not IsDBNull(Dt.Rows(0)("MjID")) Then
            AddF.Catalog.MjID = CType(Dt.Rows(0)("MjID"), Short)
        End If
        If Not IsDBNull(Dt.Rows(0)("Mode")) Then
            AddF.Catalog.Mode = CType(Dt.Rows(0)("Mode"), Short)
        End If
        If Not IsDBNull(Dt.Rows(0)("Pages")) Then
            AddF.Catalog.Pages = CType(Dt.Rows(0)("Pages"), Short)
        End If
        If Not IsDBNull(Dt.Rows(0)("Quantity")) Then
            AddF.Catalog.Quantity = CType(Dt.Rows(0)("Quantity"), Short)
        End If
        If Not IsDBNull(Dt.Rows(0)("QZH")) Then
            AddF.Catalog.QZH = CStr(Dt.Rows(0)("QZH"))
        End If
        If Not IsDBNull(Dt.Rows(0)("Rela")) Then
            AddF.Catalog.Rela = CStr(Dt.Rows(0)("Rela"))
        End If
        If Not IsDBNull(Dt.Rows(0)("State")) Then
            AddF.Catalog.State = CType(Dt.Rows(0)("State"), Short)
        End If
        If Not IsDBNull(Dt.Rows(0)("Subject")) Then
            ' The copied subject gets the suffix "(新建文件)", meaning "(new file)", so the new entry
            ' can be told apart from its source.
            AddF.Catalog.Subject = CStr(Dt.Rows(0)("Subject") & "(新建文件)")
        End If
        If Not IsDBNull(Dt.Rows(0)("Suffix")) Then
            AddF.Catalog.Suffix = CStr(Dt.Rows(0)("Suffix"))
        End If
        If Not IsDBNull(Dt.Rows(0)("Tag")) Then
            AddF.Catalog.Tag = CStr(Dt.Rows(0)("Tag"))
        End If
        If Not IsDBNull(Dt.Rows(0)("Tier")) Then
            AddF.Catalog.Tier = CType(Dt.Rows(0)("Tier"), Short)
        End If
        If Not IsDBNull(Dt.Rows(0)("pid")) Then
            ' Setting ToFolderID to the source's pid places the new entry in the same parent
            ' folder as the source.
            AddF.Catalog.ToFolderID = CType(Dt.Rows(0)("pid"), Long)
        End If


        If Not IsDBNull(Dt.Rows(0)("ZTC")) Then
            AddF.Catalog.ZTC = CType(Dt.Rows(0)("ZTC"), String)
        End If
        ' Returns the value from Add_Catalog.
        Return AddF.Add_Catalog
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Function GetMeg(ByVal Id As Long) As String
        ' Builds the HTML info panel for entry Id. Any exception, such as a missing row or an
        ' empty Suffix, makes the result "".
        Try
            Dim C As New CatalogBase
            Dim Dt As DataTable = C.GetCatalog(Id)
            Dim Da As DataTable = C.GetFile_List(Id)
            Dim CatPath As String = C.GetPath(Id)
            ' Any suffix starting with "#" (categories, folders, archives and the like) uses the
            ' generic panel.
            If Dt.Rows(0)("Suffix").ToString.Substring(0, 1) = "#" Then
                Return GetFileMegStr(Id, Dt, CatPath)
            Else
                Dim suffix As String = Dt.Rows(0)("Suffix").ToString
                Dim kind As Integer = CInt(Dt.Rows(0)("Kind"))
                ' Non-"#" entries are dispatched on Kind: 0 uses the generic panel, 1 to 4 use
                ' their own panel builders, and any other Kind returns "".
                If suffix.ToUpper <> "#CATEGORY" Then
                    Select Case kind
                        Case 0
                            Return GetFileMegStr(Id, Dt, CatPath)
                        Case 1
                            Return Kind1Str(Id, Dt, CatPath)
                        Case 2
                            Return Kind2Str(Id, Dt, CatPath)
                        Case 3
                            Return Kind3Str(Id, Dt, CatPath)
                        Case 4
                            Return Kind4Str(Id, Dt, CatPath)
                        Case Else
                            Return ""
                    End Select
                Else
                    Return ""
                End If

            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Function Kind1Str(ByVal Id As Long, ByVal CatDt As DataTable, ByVal PathS As String) As String
        ' Every panel builder emits the same nesting: an outer FileMeg div, a head div holding the
        ' FileMeg_Title span, one or more FileMeg_body divs, and a final path div.
        Dim C As New CatalogBase
        'person
        Dim SW As New System.IO.StringWriter
        Dim H As New System.Web.UI.HtmlTextWriter(SW)
        ' Each AddAttribute applies to the next RenderBeginTag, and each RenderEndTag closes the
        ' most recently opened tag. Keeping these pairs in order is what keeps the markup nested
        ' correctly.
        H.AddAttribute("class", "FileMeg")
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Div)
        H.AddAttribute("class", "FileMeg_head")
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Div)
        H.AddAttribute("class", "FileMeg_Title")
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Span)
        ' The title label means "person". Catalog values are HTML-encoded before being written.
        H.Write("人员：" & HttpUtility.HtmlEncode(CatDt.Rows(0)("Subject").ToString))
        H.RenderEndTag()
        H.RenderEndTag()

        H.AddAttribute("class", "FileMeg_body")
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Div)
        ' For Kind 1, Author, GeogID and FLH are shown as work unit, unit address and mobile
        ' phone.
        H.Write("工作单位：" & HttpUtility.HtmlEncode(CatDt.Rows(0)("Author").ToString) & "<br />")
        H.Write("单位地址：" & HttpUtility.HtmlEncode(CatDt.Rows(0)("GeogID").ToString) & "<br />")
        H.Write("移动电话：" & HttpUtility.HtmlEncode(CatDt.Rows(0)("FLH").ToString) & "<br />")
        H.RenderEndTag()
        H.AddAttribute("class", "FileMeg_body")
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Div)
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Span)
        H.Write("路径:")
        H.RenderEndTag()
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Span)
        ' PathS is written exactly as GetPath returned it, without encoding.
        H.Write(PathS)
        H.RenderEndTag()
        H.RenderEndTag()


        ' Closes the outer FileMeg div opened at the start.
        H.RenderEndTag()



        Return SW.ToString
    End Function

    Public Function Kind2Str(ByVal Id As Long, ByVal CatDt As DataTable, ByVal PathS As String) As String
        Dim C As New CatalogBase
        Dim SW As New System.IO.StringWriter
        Dim H As New System.Web.UI.HtmlTextWriter(SW)
        H.AddAttribute("class", "FileMeg")
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Div)
        H.AddAttribute("class", "FileMeg_head")
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Div)
        H.AddAttribute("class", "FileMeg_Title")
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Span)
        ' The title label means "unit".
        H.Write("单位：" & HttpUtility.HtmlEncode(CatDt.Rows(0)("Subject").ToString))
        H.RenderEndTag()
        H.RenderEndTag()

        H.AddAttribute("class", "FileMeg_body")
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Div)
        ' For Kind 2, ZTC is shown as the unit address and FLH as the phone number.
        H.Write("单位地址：" & HttpUtility.HtmlEncode(CatDt.Rows(0)("ZTC").ToString) & "<br />")
        H.Write("联系电话：" & HttpUtility.HtmlEncode(CatDt.Rows(0)("FLH").ToString) & "<br />")
        H.RenderEndTag()
        H.AddAttribute("class", "FileMeg_body")
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Div)
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Span)
        H.Write("路径:")
        H.RenderEndTag()
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Span)
        H.Write(PathS)
        H.RenderEndTag()
        H.RenderEndTag()

        H.RenderEndTag()

        Return SW.ToString
    End Function

    Public Function Kind3Str(ByVal Id As Long, ByVal CatDt As DataTable, ByVal PathS As String) As String
        Dim C As New CatalogBase
        Dim SW As New System.IO.StringWriter
        Dim H As New System.Web.UI.HtmlTextWriter(SW)
        H.AddAttribute("class", "FileMeg")
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Div)
        H.AddAttribute("class", "FileMeg_head")
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Div)
        H.AddAttribute("class", "FileMeg_Title")
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Span)
        ' The title label means "asset".
        H.Write("资产：" & HttpUtility.HtmlEncode(CatDt.Rows(0)("Subject").ToString))
        H.RenderEndTag()
        H.RenderEndTag()

        H.AddAttribute("class", "FileMeg_body")
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Div)
        ' For Kind 3, ZTC is the model, Author the manufacturer and Quantity the count. Quantity
        ' is written unencoded.
        H.Write("型号规格：" & HttpUtility.HtmlEncode(CatDt.Rows(0)("ZTC").ToString) & "<br />")
        H.Write("生产厂家：" & HttpUtility.HtmlEncode(CatDt.Rows(0)("Author").ToString) & "<br />")
        H.Write("数量：" & CatDt.Rows(0)("Quantity").ToString & "<br />")
        H.RenderEndTag()
        H.AddAttribute("class", "FileMeg_body")
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Div)
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Span)
        H.Write("路径:")
        H.RenderEndTag()
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Span)
        H.Write(PathS)
        H.RenderEndTag()
        H.RenderEndTag()


        H.RenderEndTag()


        Return SW.ToString
    End Function

    Public Function Kind4Str(ByVal Id As Long, ByVal CatDt As DataTable, ByVal PathS As String) As String
        Dim C As New CatalogBase
        Dim SW As New System.IO.StringWriter
        Dim H As New System.Web.UI.HtmlTextWriter(SW)
        H.AddAttribute("class", "FileMeg")
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Div)
        H.AddAttribute("class", "FileMeg_head")
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Div)
        H.AddAttribute("class", "FileMeg_Title")
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Span)
        ' The title label means "item".
        H.Write("物品：" & HttpUtility.HtmlEncode(CatDt.Rows(0)("Subject").ToString))
        H.RenderEndTag()
        H.RenderEndTag()

        H.AddAttribute("class", "FileMeg_body")
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Div)
        H.Write("型号规格：" & HttpUtility.HtmlEncode(CatDt.Rows(0)("ZTC").ToString) & "<br />")
        H.Write("生产厂家：" & HttpUtility.HtmlEncode(CatDt.Rows(0)("Author").ToString) & "<br />")
        ' Uses the same fields as Kind3Str, but Quantity is labelled as stock on hand.
        H.Write("存量：" & CatDt.Rows(0)("Quantity").ToString & "<br />")
        H.RenderEndTag()
        H.AddAttribute("class", "FileMeg_body")
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Div)
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Span)
        H.Write("路径:")
        H.RenderEndTag()
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Span)
        H.Write(PathS)
        H.RenderEndTag()
        H.RenderEndTag()


        H.RenderEndTag()


        Return SW.ToString
    End Function

    Public Function GetFileMegStr(ByVal Id As Long, ByVal CatDt As DataTable, ByVal PathS As String) As String
        ' Generic panel. A suffix not starting with "." gets a type label and the subject. A
        ' "."-suffixed entry gets a heading meaning "body and attachments" followed by a list of
        ' its files.
        Dim C As New CatalogBase
        Dim SW As New System.IO.StringWriter
        Dim H As New System.Web.UI.HtmlTextWriter(SW)
        H.AddAttribute("class", "FileMeg")
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Div)
        H.AddAttribute("class", "FileMeg_head")
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Div)
        H.AddAttribute("class", "FileMeg_Title")

        ' The class attribute set just above is attached to whichever span the branch opens first.
        If CatDt.Rows(0)("Suffix").ToString.Substring(0, 1) <> "." Then
            Dim KindText As String = "类型"
            ' The label starts as "类型" (type) and is replaced for known "#" suffixes. The
            ' comparison is case-insensitive because the suffix is lowercased.
            Select Case CatDt.Rows(0)("Suffix").ToString.ToLower
                Case "#archive"
                    KindText = "案卷"
                Case "#orgcategory"
                    KindText = "大类"
                Case "#category"
                    KindText = "类型"
                Case "#folder"
                    KindText = "文件夹"
                Case "#tpls"
                    KindText = "模板类型"
                Case "#otherfieldtpls"
                    KindText = "附加属性模板类型"
                Case "#filetpls"
                    KindText = "正文模板类型"
                Case "#categorytpls"
                    KindText = "分类模板类型"
                Case "#rpttpls"
                    KindText = "打印格式模板类型"
                Case "#recyclebin"
                    KindText = "回收站"
                Case "#OTHERFIELDTEMPLATE".ToLower()
                    KindText = "附加属性模板"
            End Select
            ' A matching GDBH code overrides any label chosen from the suffix, because this Select
            ' runs second.
            Select Case CatDt.Rows(0)("GDBH").ToString.ToLower
                Case "mireMexMyArt".ToLower
                    KindText = "我的文章类"
                Case "mireMexMyPhoto".ToLower
                    KindText = "我的照片类"
                Case "mireMexMyTab".ToLower
                    KindText = "我的文摘类"
                Case "mireMexDiary".ToLower
                    KindText = "我的日记类"
                Case "mireMexMyComm".ToLower
                    KindText = "互动空间类"
                Case "mireMexSearch".ToLower
                    KindText = "搜索类"
                Case "mireMexOrg".ToLower
                    KindText = "组织"
                Case "mireMexCM".ToLower
                    KindText = "客户"
                Case "mireMexOrgComm".ToLower
                    KindText = "组织论坛"
                Case "mireMexOrgNews".ToLower
                    KindText = "组织咨讯"

            End Select

            H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Span)
            H.Write(KindText & "：" & HttpUtility.HtmlEncode(CatDt.Rows(0)("Subject").ToString))
            H.RenderEndTag()
        Else
            H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Span)
            H.Write("正文与附件:")
            H.RenderEndTag()
        End If

        H.RenderEndTag()

        ' The attachment list is rendered only for "."-suffixed entries, inside a body div with a
        ' 10 px indented inner div.
        If CatDt.Rows(0)("Suffix").ToString.Substring(0, 1) = "." Then
            H.AddAttribute("class", "FileMeg_body")
            H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Div)
            H.AddStyleAttribute("padding-left", "10px")
            H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Div)

            Dim G As New GetCreat
            Dim Dc As New GARRAVEX.UserConn.UserConn
            ' One 20 px line is rendered per row of GetFile_List, each with an icon, an open link
            ' and a download link.
            Dim Dt As DataTable = C.GetFile_List(Id)
            Dim DR As DataRow
            For Each DR In Dt.Rows
                H.AddStyleAttribute("height", "20px")
                H.AddAttribute("class", "FileMeg_Ext")
                H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Div)
                ' The attachment icon is always looked up at 16 px, with mode, children and kind
                ' set to 0.
                H.AddAttribute("src", G.GetSufImgPath(CStr(DR("Suffix")), CType(0, Int16), CType(0, Int16), CType(0, Int16), "", "16", False))
                H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Img)
                H.RenderEndTag()
                H.Write("&nbsp;&nbsp;")
                ' A null size is shown as 0 Byte.
                Dim Size As Long = 0
                If Not IsDBNull(DR("size")) Then
                    Size = CType(DR("size"), Long)
                End If
                ' The open link passes the server, database, "Id|Sequence" and the suffix to the
                ' client openfile function. Sequence and Suffix are escaped for JavaScript
                ' strings.
                H.AddAttribute("href", "javascript:void(openfile('" & Dc.SerSVName & "','" & Dc.SerDBName & "','" & Id & "|" & HttpUtility.JavaScriptStringEncode(DR("Sequence").ToString) & "','" & HttpUtility.JavaScriptStringEncode(DR("Suffix").ToString) & "',window))")
                H.AddAttribute("Title", DR("Subject").ToString & DR("Suffix").ToString & "(Size:" & SizeToString(Size) & ")")
                H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.A)
                H.Write(HttpUtility.HtmlEncode(DR("Subject").ToString() & DR("Suffix").ToString))
                H.Write("&nbsp;&nbsp;(Size:" & SizeToString(Size) & ")")
                H.RenderEndTag()
                H.AddAttribute("target", "_self")
                ' Download link for the same attachment, addressed by catalog id and sequence.
                ' target=_self keeps the download in the current frame.
                H.AddAttribute("href", "../file/Download.aspx?Cid=" & Id.ToString & "&Sequence=" & DR("Sequence").ToString)
                H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.A)
                H.Write("下载")
                H.RenderEndTag()
                H.RenderEndTag()
            Next

            H.RenderEndTag()
            H.RenderEndTag()
        End If


        ' The path section closes every panel, whichever branch ran above.
        H.AddAttribute("class", "FileMeg_body")
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Div)
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Span)
        H.Write("路径:")
        H.RenderEndTag()
        H.RenderBeginTag(System.Web.UI.HtmlTextWriterTag.Span)
        H.Write(PathS)
        H.RenderEndTag()
        H.RenderEndTag()

        ' Closes the outer FileMeg div.
        H.RenderEndTag()


        Return SW.ToString
    End Function
    Public Function GetStateStyle_meg(ByVal Row As DataRow) As String
        ' An empty State counts as 0. Any value from 1 to 98 is bold, and anything else gets no
        ' style.
        Dim State As Integer = CType(IIf(Row("State").ToString = "", 0, Row("State").ToString), Integer)
        Select Case State
            Case 1 To 98
                Return "font-weight:bold;"
            Case Else
                Return ""
        End Select
    End Function


    Function SizeToString(ByVal Size As Long) As String
        ' Values below 1024 are shown in bytes, values below 1 MiB in KB, and larger ones in MB.
        If Size < 1024 Then
            Return Size.ToString & " Byte"
        ElseIf Size < 1048576 Then
            ' CInt rounds half to even, so 1536 gives 1.5, which becomes 2 KB, while 2560 gives
            ' 2.5, which becomes 2 KB.
            Size = CInt(Size / 1024)
            Return Size.ToString & " KB"
        Else
            ' Uses the same rounding, so 3145728 becomes 3 MB.
            Size = CInt(Size / 1048576)
            Return Size.ToString & " MB"
        End If
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)> _
    Public Function MenuRight(ByVal Cid As Long, ByVal Para As String) As DataTable
        ' Loads the menu rights for catalog Cid as a plain table, with IsTV 0 and RightCode 0.
        Dim CMR As New Cls_MenuRight
        Dim DC As New GARRAVEX.UserConn.UserConn
        Dim MyConnDB As SqlClient.SqlConnection = DC.GetSqlDBconn

        CMR.CID = Cid
        CMR.IsTV = 0
        CMR.OperationUid = DC.UserUID
        CMR.Para = Para
        CMR.Password = DC.UserPsw
        CMR.RightCode = 0

        ' If MenuRight throws, the exception propagates after the connection is closed, so nothing
        ' is returned.
        Dim DT As DataTable = Nothing
        Try
            DT = CMR.MenuRight(MyConnDB)
        Finally
            MyConnDB.Close()
        End Try
        Return DT
    End Function

    <Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)>
    Public Function MenuBar(ByVal Cid As Long, ByVal Para As String) As DataTable

        Dim Que As System.Web.HttpRequest = HttpContext.Current.Request
        Dim Theme_BaseDS As New DataSet
        ' The menu definitions come from FileList/MenuItem.xml. Their mEnable and mVisible flags
        ' are raised to 1 according to the rights rows.
        Theme_BaseDS.ReadXml(Que.PhysicalApplicationPath + "/FileList/MenuItem.xml")


        Dim DT As DataTable = Theme_BaseDS.Tables(0)

        Dim CMR As New Cls_MenuRight
        Dim DC As New GARRAVEX.UserConn.UserConn
        Dim MyConnDB As SqlClient.SqlConnection = DC.GetSqlDBconn()


        CMR.CID = Cid
        ' IsTV is 2 here, unlike the 0 used by MenuRight, so the rights are requested in another
        ' mode for the same catalog.
        CMR.IsTV = 2
        CMR.OperationUid = DC.UserUID
        CMR.Para = Para
        CMR.Password = DC.UserPsw
        CMR.RightCode = 0

        Dim R As DataTable = Nothing
        Try
            R = CMR.MenuRight(MyConnDB)
        Finally
            MyConnDB.Close()
        End Try

        Dim DR As DataRow
        ' Each menu item is matched to a rights row whose No equals the item's id, so id must be
        ' numeric text for the Select filter. Items without a matching row keep the flags from the
        ' XML.
        For Each DR In DT.Rows
            Dim No As String = CStr(DR("id"))
            Dim DRS() As DataRow = R.Select("No=" & No)
            If DRS.Length > 0 Then
                Dim Enable As Boolean = CType(DRS(0)("Enable"), Boolean)
                Dim Visible As Boolean = CType(DRS(0)("Visible"), Boolean)
                ' Item 32 is forced enabled whenever something is held in the session "clipBoard",
                ' whatever its rights row says.
                If No = 32 AndAlso Session("clipBoard") IsNot Nothing Then
                    Enable = True
                End If
                ' Flags are only ever raised to 1 here. A rights row with Enable or Visible set to
                ' False leaves the XML value unchanged.
                If Enable Then
                    DR("mEnable") = 1
                End If
                If Visible Then
                    DR("mVisible") = 1
                End If
            End If

        Next
        Return DT
    End Function

    Sub test()
        ' Loads MenuItem.xml and replaces DBNull in mImg, mBold, mEnable, mVisible and mWidth with
        ' "" or 0.
        Dim Que As System.Web.HttpRequest = HttpContext.Current.Request
        Dim Theme_BaseDS As New DataSet
        Theme_BaseDS.ReadXml(Que.PhysicalApplicationPath + "/FileList/MenuItem.xml")
        Dim DT As DataTable = Theme_BaseDS.Tables(0)

        Dim DR As DataRow
        For Each DR In DT.Rows
            If IsDBNull(DR("mImg")) Then
                DR("mImg") = String.Empty
            End If
            If IsDBNull(DR("mBold")) Then
                DR("mBold") = 0
            End If
            If IsDBNull(DR("mEnable")) Then
                DR("mEnable") = 0
            End If
            If IsDBNull(DR("mVisible")) Then
                DR("mVisible") = 0
            End If
            If IsDBNull(DR("mWidth")) Then
                DR("mWidth") = 0
            End If

        Next


        ' Writes the normalized table back over the same MenuItem.xml file, so every later read
        ' sees the filled-in values.
        Theme_BaseDS.WriteXml(Que.PhysicalApplicationPath + "/FileList/MenuItem.xml")
    End Sub
End Class
