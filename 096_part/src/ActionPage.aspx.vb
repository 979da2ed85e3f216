Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports System.Web
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.SessionState

Partial Public Class Web_ActionPage
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    Public ManagementDatabase As String


    Public ManagementOtherPID As Long
    Public ManagementOtherUID As Integer
    Public ManagementSalesPID As Long
    Public ManagementSalesUID As Integer
    Public ManagementTechPID As Long
    Public ManagementTechUID As Integer
    Private ActionType As String = String.Empty


    ''' <summary>
    ''' Page_Load runs on every request. It first loads the management settings, then dispatches on
    ''' ActionType, so every handler sees the folder and user IDs already filled in. A missing or
    ''' unknown ActionType matches no case, and the page renders without a message.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim SysPara As New ASClass.GetSysPara
        ManagementDatabase = SysPara.GetSysPara("ManagementDatabase")
        ' The IDs rely on implicit conversion of whatever GetSysPara returns. A value that does
        ' not convert to Long or Integer throws here, before any handler runs.
        ManagementOtherPID = SysPara.GetSysPara("ManagementOtherPID")
        ManagementOtherUID = SysPara.GetSysPara("ManagementOtherUID")
        ManagementSalesPID = SysPara.GetSysPara("ManagementSalesPID")
        ManagementSalesUID = SysPara.GetSysPara("ManagementSalesUID")
        ManagementTechPID = SysPara.GetSysPara("ManagementTechPID")
        ManagementTechUID = SysPara.GetSysPara("ManagementTechUID")

        ' Request(...) searches the query string, form, cookies and server variables in turn, so
        ' ActionType may arrive by any of these routes.
        ActionType = Request("ActionType")
        Select Case ActionType

            Case "OnlineBuy"
                OnlineBuy()
            Case "Jianyiandfankui"
                Jianyiandfankui()
            Case "OnlineSerice"
                OnlineSerice()
            Case "ZMhuodong"
                ZMhuodong()

        End Select


    End Sub

    ''' <summary>
    ''' Handles a name submission. The stored procedure MingChengInfo is called with Action "GET" to
    ''' look the name up, and is called again with "ADD" only when the lookup returns no rows. A
    ''' duplicate name gets an error message instead.
    ''' </summary>
    Sub ZMhuodong()

        ' Trim is called directly on the request value. If the field is absent, this throws before
        ' any Try block in this method.
        Dim MingChengName As String = Request("textfield").Trim()
        Dim MingChengYY As String = Request("textarea2")
        Dim MingChengNiansheng As Short = 0
        ' The age is converted implicitly to Short. Input that is non-numeric or out of range,
        ' such as "abc" or "99999", is swallowed and leaves the age at 0.
        Try
            MingChengNiansheng = Request("textfield4")
        Catch ex As Exception
        End Try
        Dim MingChengXingming As String = Request("textfield2")
        Dim MingChengXingbie As String = Request("radio")
        Dim MingChengZhiye As String = Request("textfield5")
        Dim MingChengWenhua As String = Request("textfield3")
        Dim MingChengSheng As String = Request("textfield8")
        Dim MingChengDizhi As String = Request("textfield7")
        Dim MingChengYoubian As String = Request("textfield9")
        Dim MingChengDianhua As String = Request("textfield6")
        Dim MingChengEmail As String = Request("textfield10")

        Dim MingChengReg As String = Request("cheakbox1")
        Dim ip As String = Request.UserHostAddress
        ' The checkbox must post exactly "OK". This check comes first, so the rules message takes
        ' priority over any field errors.
        If (MingChengReg <> "OK") Then
            Mess(Ico.Err, "参加本次活动必须接受全部活动规则与条款 ！")
            Exit Sub
        End If

        ' Length is counted after trimming, so " A " becomes "A" with length 1 and is rejected. An
        ' empty name is also stopped here.
        If (MingChengName.Length <= 1) Then

            Mess(Ico.Err, "名字太短啦！")
            Exit Sub
        End If
        ' In VB, comparing Nothing with String.Empty using = gives True. Fields that are absent
        ' from the post therefore count as empty. Or evaluates every operand, which is harmless
        ' here because nothing can throw.
        If (MingChengName = String.Empty Or MingChengYY = String.Empty Or MingChengXingming = String.Empty Or MingChengDizhi = String.Empty Or MingChengDianhua = String.Empty Or MingChengEmail = String.Empty) Then

            Mess(Ico.Err, "请填写好相关信息！")
            Exit Sub
        End If

        ' The server and role come from the shared connection settings, but the database name is
        ' fixed to "MingCheng" rather than taken from ManagementDatabase.
        Dim CeShiDoc As New ZaltaTro.ClTo_C.Cls_ConnectDb
        Dim temp_SqlConn As New SqlClient.SqlConnection
        CeShiDoc.ServerName = ASClass.DbConn.SvName
        'MingCheng
        CeShiDoc.DatabaseName = "MingCheng"
        CeShiDoc.User_uid = ASClass.DbConn.RoleName
        CeShiDoc.User_Pwd = ASClass.DbConn.RolePsw
        temp_SqlConn = CeShiDoc.Connect(Nothing)
        ' The Finally block closes the connection on every path, including the Exit Sub after a
        ' successful ADD. The earlier Close calls simply repeat it, and closing an already closed
        ' SqlConnection does nothing.
        Try

        Dim CeShiCmd As New SqlClient.SqlCommand
        CeShiCmd.CommandText = "MingChengInfo"
        CeShiCmd.CommandType = CommandType.StoredProcedure
        CeShiCmd.Connection = temp_SqlConn
        ' All fourteen parameters are declared once, and the same command is reused for both GET
        ' and ADD. On GET only @Action and @MingCheng get values. String values longer than a
        ' declared Size are cut to that size by SqlClient. For example, a 12-character name is
        ' sent to both GET and ADD as its first 10 characters.
        CeShiCmd.Parameters.Add(New SqlParameter("@Action", SqlDbType.VarChar, 255))
        CeShiCmd.Parameters.Add(New SqlParameter("@MingCheng", SqlDbType.VarChar, 10))
        CeShiCmd.Parameters.Add(New SqlParameter("@XingMing", SqlDbType.Char, 10))
        CeShiCmd.Parameters.Add(New SqlParameter("@ShuoMing", SqlDbType.VarChar, 255))
        ' @NianLing is TinyInt, so only ages 0 to 255 fit. A Short outside that range fails when
        ' the command executes, and the Catch reports it.
        CeShiCmd.Parameters.Add(New SqlParameter("@NianLing", SqlDbType.TinyInt))
        CeShiCmd.Parameters.Add(New SqlParameter("@XingBie", SqlDbType.VarChar, 2))
        CeShiCmd.Parameters.Add(New SqlParameter("@ZhiYe", SqlDbType.VarChar, 20))
        CeShiCmd.Parameters.Add(New SqlParameter("@WenHuaChengDu", SqlDbType.VarChar, 10))
        CeShiCmd.Parameters.Add(New SqlParameter("@SuoZaiShengFen", SqlDbType.VarChar, 10))
        CeShiCmd.Parameters.Add(New SqlParameter("@LianXiDiZhi", SqlDbType.VarChar, 50))
        CeShiCmd.Parameters.Add(New SqlParameter("@YouZhengBianMa", SqlDbType.Char, 6))
        CeShiCmd.Parameters.Add(New SqlParameter("@LianXiDianHua", SqlDbType.VarChar, 50))
        CeShiCmd.Parameters.Add(New SqlParameter("@DianZiYouXiang", SqlDbType.VarChar, 50))
        CeShiCmd.Parameters.Add(New SqlParameter("@TiJiaoIP", SqlDbType.VarChar, 50))

        CeShiCmd.Parameters("@Action").Value = "GET"
        CeShiCmd.Parameters("@MingCheng").Value = MingChengName

        Dim CeShiDA As New SqlDataAdapter
        CeShiDA.SelectCommand = CeShiCmd
        Dim CeShiDT As New DataTable
        ' Fill opens the connection itself if it is closed and returns it to the state it found it
        ' in.
        CeShiDA.Fill(CeShiDT)

        ' Zero rows means the name is not taken yet. Any returned row is treated as a duplicate.
        If CeShiDT.Rows.Count = 0 Then

            CeShiCmd.Parameters("@Action").Value = "ADD"

            CeShiCmd.Parameters("@MingCheng").Value = MingChengName
            CeShiCmd.Parameters("@ShuoMing").Value = MingChengYY
            CeShiCmd.Parameters("@XingMing").Value = MingChengXingming

            CeShiCmd.Parameters("@NianLing").Value = MingChengNiansheng
            CeShiCmd.Parameters("@XingBie").Value = MingChengXingbie
            CeShiCmd.Parameters("@ZhiYe").Value = MingChengZhiye
            CeShiCmd.Parameters("@WenHuaChengDu").Value = MingChengWenhua
            CeShiCmd.Parameters("@SuoZaiShengFen").Value = MingChengSheng
            CeShiCmd.Parameters("@LianXiDiZhi").Value = MingChengDizhi
            CeShiCmd.Parameters("@YouZhengBianMa").Value = MingChengYoubian
            CeShiCmd.Parameters("@LianXiDianHua").Value = MingChengDianhua
            CeShiCmd.Parameters("@DianZiYouXiang").Value = MingChengEmail
            CeShiCmd.Parameters("@TiJiaoIP").Value = Request.UserHostAddress

            CeShiCmd.ExecuteNonQuery()
            Mess(Ico.OK, "你的申请已提交！")
            temp_SqlConn.Close()
            Exit Sub
        End If


        Mess(Ico.Err, "提交名称已重复！")

        temp_SqlConn.Close()
        Catch ex As Exception
            ' The exception text is shown to the visitor as it is.
            Mess(Ico.Err, ex.Message)
        Finally
            temp_SqlConn.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Handles a technical-support request. It stores the description as an HTML catalog file in
    ''' the ManagementTechPID folder, creates a mail item for that file and routes it to the user
    ''' named by ManagementOtherUID. It then records a day-book entry with the same body.
    ''' </summary>
    Sub OnlineSerice()

        Dim OnlineSericeName As String = Request("textfield7")
        Dim OnlineSericeDes As String = Request("textarea")

        ' Only the name and the description are required.
        If (OnlineSericeName = String.Empty Or OnlineSericeDes = String.Empty) Then
            Mess(Ico.Err, "请填写好相关信息！")
            Exit Sub
        End If
        ' UserLoad runs before the Try block. ClsPub and the user connection are therefore set up
        ' as "Anyone" before any catalog or mail object is created. Exceptions thrown inside
        ' UserLoad are not caught here.
        UserLoad("Anyone")

        Try

            '上传文件
            '在线客服数据库
            Dim AddFileFile As New GARRAVEX.Catalog.AddFile
            Dim outID As Long


            AddFileFile.Cat_ToFolderID = ManagementTechPID
            AddFileFile.Cat_Suffix = ".htm"
            ' The subject combines the tag, the name as typed and the client IP. Only the body is
            ' HTML-encoded.
            AddFileFile.Cat_Subject = "[技术支持]" & OnlineSericeName & "[IP:" & Request.UserHostAddress & "]"
            AddFileFile.Catalog.Description = OnlineSericeDes
            ' HtmlEncode makes any markup in the description display as text. Uploaded files from
            ' the post are passed along with it. The returned ID ties the catalog file to the mail
            ' records created below.
            outID = AddFileFile.NewFile_Html(HttpUtility.HtmlEncode(OnlineSericeDes), Request.Files)


            Dim newMailList() As String
            Dim ObjNewMail As New GARRAVEX.ProcessMail.NewMail
            ' Three elements of the returned array are used. Element 0 is passed as a key to
            ' GetMailTo, AddMailTo and NewDayBook. Element 1 is offset by one for the recipient
            ' entry. Element 2 goes only to NewDayBook.
            newMailList = ObjNewMail.AddNewMail(outID, 12, 24, 0, "平件")


            Dim ObjMailBase As New GARRAVEX.ProcessMail.MailBase
            Dim ObjUserFunction As New GARRAVEX.UserConn.UserFunction

            Dim ZFrightStr As String
            ' The Tel column of the first recipient row seeds the rights string. If GetMailTo
            ' returns no rows, Rows(0) throws and the Catch shows the message.
            ZFrightStr = ObjMailBase.GetMailTo(outID, newMailList(0)).Rows(0).Item("Tel")

            Dim ZFrightArray As New GARRAVEX.DbFun.ArrayValue(ZFrightStr)
            ZFrightArray.Add("ZFright", 0)
            ' The two entries are added to the parsed value, and the result is serialized with
            ' WiteTo and passed to AddMailTo.
            ZFrightArray.Add("Readed", False)

            ' newMailList(1) is a string. Under VB's late conversion, + with an Integer adds
            ' numerically: "3" + 1 gives 4 rather than "31".
            ObjMailBase.AddMailTo(outID, newMailList(0), newMailList(1) + 1, "null", 0, 12, "校对", ObjUserFunction.CTo_CName(ManagementOtherUID), 0, 0, "", 0, "", "", ZFrightArray.WiteTo, "")
            Dim newDaybook As Long
            ' The day book uses the unincremented newMailList(1). The body below is recorded with
            ' the same encoded description as the catalog file.
            newDaybook = ObjMailBase.NewDayBook(outID, newMailList(0), newMailList(1), newMailList(2))

            ObjMailBase.DayBookFile(newDaybook, HttpUtility.HtmlEncode(OnlineSericeDes), "")


            ' Success is shown only after every call returns. Nothing here undoes earlier calls if
            ' a later one throws.
            Mess(Ico.OK, "你的申请已提交！")
        Catch ex As Exception
            Mess(Ico.Err, ex.Message)
        End Try



    End Sub

    ''' <summary>
    ''' Handles feedback. It fills the Jianyiandfankui.htm template with the posted fields and files
    ''' the result in the ManagementOtherPID folder. It then mails that result to the user named by
    ''' ManagementOtherUID and records the same text in the day book.
    ''' </summary>
    Sub Jianyiandfankui()
        Dim Jianyiname As String = Request("textfield")
        Dim Jianyisex As String = Request("radio")
        Dim Jianyicomname As String = Request("textfield2")
        Dim Jianyihangye As String = Request("textfield3")
        Dim Jianyizhiwu As String = Request("textfield4")
        Dim Jianyitel As String = Request("textfield5")
        Dim Jianyiemail As String = Request("textfield6")
        Dim Jianyiaddress As String = Request("textfield7")
        Dim Jianyides As String = Request("textarea")
        ' Only the name is required. All other fields may be absent.
        If (Jianyiname = String.Empty) Then
            Mess(Ico.Err, "请填写好相关信息！")
            Exit Sub
        End If

        UserLoad("Anyone")

        Try

            '上传文件
            Dim AddFileFile As New GARRAVEX.Catalog.AddFile
            Dim outID As Long

            ' Replace substitutes every occurrence and is case-sensitive, so the template must use
            ' exactly "{hangye}", "{zhiwu}" and the other tokens as written here. HtmlEncode of an
            ' absent field gives Nothing, and Replace with Nothing removes the placeholder
            ' entirely. A missing template file throws, and the Catch reports it.
            Dim Des As String = JianyiandfankuiStr()
            Des = Des.Replace("{Name}", HttpUtility.HtmlEncode(Jianyiname))
            Des = Des.Replace("{Sex}", HttpUtility.HtmlEncode(Jianyisex))
            Des = Des.Replace("{ComName}", HttpUtility.HtmlEncode(Jianyicomname))
            Des = Des.Replace("{hangye}", HttpUtility.HtmlEncode(Jianyihangye))
            Des = Des.Replace("{zhiwu}", HttpUtility.HtmlEncode(Jianyizhiwu))
            Des = Des.Replace("{Tel}", HttpUtility.HtmlEncode(Jianyitel))
            Des = Des.Replace("{Email}", HttpUtility.HtmlEncode(Jianyiemail))
            Des = Des.Replace("{Address}", HttpUtility.HtmlEncode(Jianyiaddress))
            Des = Des.Replace("{Des}", HttpUtility.HtmlEncode(Jianyides))
            ' The date uses the server culture's short date and time formats, and is inserted
            ' without encoding.
            Des = Des.Replace("{Date}", Now.ToShortDateString() & " " & Now.ToShortTimeString())
            AddFileFile.Cat_ToFolderID = ManagementOtherPID
            AddFileFile.Cat_Suffix = ".htm"
            AddFileFile.Cat_Subject = "[意见反馈][IP:" & Request.UserHostAddress & "]"
            ' The catalog description receives the raw text, while the stored body carries the
            ' encoded template.
            AddFileFile.Catalog.Description = Jianyides
            outID = AddFileFile.NewFile_Html(Des, Request.Files)


            Dim newMailList() As String
            Dim ObjNewMail As New GARRAVEX.ProcessMail.NewMail
            newMailList = ObjNewMail.AddNewMail(outID, 12, 24, 0, "平件")


            Dim ObjMailBase As New GARRAVEX.ProcessMail.MailBase
            Dim ObjUserFunction As New GARRAVEX.UserConn.UserFunction

            Dim ZFrightStr As String
            ZFrightStr = ObjMailBase.GetMailTo(outID, newMailList(0)).Rows(0).Item("Tel")

            Dim ZFrightArray As New GARRAVEX.DbFun.ArrayValue(ZFrightStr)
            ZFrightArray.Add("ZFright", 0)
            ZFrightArray.Add("Readed", False)

            ObjMailBase.AddMailTo(outID, newMailList(0), newMailList(1) + 1, "null", 0, 12, "校对", ObjUserFunction.CTo_CName(ManagementOtherUID), 0, 0, "", 0, "", "", ZFrightArray.WiteTo, "")
            Dim newDaybook As Long
            newDaybook = ObjMailBase.NewDayBook(outID, newMailList(0), newMailList(1), newMailList(2))

            ObjMailBase.DayBookFile(newDaybook, Des, "")

            Mess(Ico.OK, "你的申请已提交！")
        Catch ex As Exception
            Mess(Ico.Err, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Handles a purchase request. It fills the Onlinebuy.htm template and files the result in the
    ''' ManagementSalesPID folder. It then mails the result to the user named by ManagementSalesUID
    ''' and records it in the day book.
    ''' </summary>
    Sub OnlineBuy()

        Dim OnlineBuyName As String = Request("textfield")
        Dim OnlineBuySex As String = Request("radio")
        Dim OnlineBuyComName As String = Request("textfield2")
        Dim OnlineBuyChanpin As String = Request("select")
        Dim OnlineBuyNum As String = Request("textfield4")
        Dim OnlineBuyTel As String = Request("textfield5")
        Dim OnlineBuyEmail As String = Request("textfield6")
        Dim OnlineBuyAddress As String = Request("textfield7")
        Dim OnlineBuyDes As String = Request("textarea")
        ' Five fields are required. Email, address, description and sex may be empty.
        If (OnlineBuyName = String.Empty Or OnlineBuyComName = String.Empty Or OnlineBuyChanpin = String.Empty Or OnlineBuyNum = String.Empty Or OnlineBuyTel = String.Empty) Then
            Mess(Ico.Err, "请填写好相关信息！")
            Exit Sub
        End If
        UserLoad("Anyone")

        Try

            '上传文件
            '销售数据库
            Dim AddFileFile As New GARRAVEX.Catalog.AddFile
            Dim outID As Long

            Dim Des As String = OnlineBuyStr()
            Des = Des.Replace("{Name}", HttpUtility.HtmlEncode(OnlineBuyName))
            Des = Des.Replace("{Sex}", HttpUtility.HtmlEncode(OnlineBuySex))
            Des = Des.Replace("{ComName}", HttpUtility.HtmlEncode(OnlineBuyComName))
            Des = Des.Replace("{Chanpin}", HttpUtility.HtmlEncode(OnlineBuyChanpin))
            Des = Des.Replace("{Shuliang}", HttpUtility.HtmlEncode(OnlineBuyNum))
            Des = Des.Replace("{Tel}", HttpUtility.HtmlEncode(OnlineBuyTel))
            Des = Des.Replace("{Email}", HttpUtility.HtmlEncode(OnlineBuyEmail))
            Des = Des.Replace("{Address}", HttpUtility.HtmlEncode(OnlineBuyAddress))
            Des = Des.Replace("{Des}", HttpUtility.HtmlEncode(OnlineBuyDes))
            Des = Des.Replace("{Date}", Now.ToShortDateString() & " " & Now.ToShortTimeString())

            AddFileFile.Cat_ToFolderID = ManagementSalesPID
            AddFileFile.Cat_Suffix = ".htm"
            ' For product "X" and quantity "5", the subject reads "[在线购买]X（5套）[IP:…]". The
            ' quantity goes in as typed and is not checked as a number.
            AddFileFile.Cat_Subject = "[在线购买]" & OnlineBuyChanpin & "（" & OnlineBuyNum & "套）[IP:" & Request.UserHostAddress & "]"
            AddFileFile.Catalog.Description = OnlineBuyDes
            outID = AddFileFile.NewFile_Html(Des, Request.Files)


            Dim newMailList() As String
            Dim ObjNewMail As New GARRAVEX.ProcessMail.NewMail
            newMailList = ObjNewMail.AddNewMail(outID, 12, 24, 0, "平件")


            Dim ObjMailBase As New GARRAVEX.ProcessMail.MailBase
            Dim ObjUserFunction As New GARRAVEX.UserConn.UserFunction

            Dim ZFrightStr As String
            ZFrightStr = ObjMailBase.GetMailTo(outID, newMailList(0)).Rows(0).Item("Tel")

            Dim ZFrightArray As New GARRAVEX.DbFun.ArrayValue(ZFrightStr)
            ZFrightArray.Add("ZFright", 0)
            ZFrightArray.Add("Readed", False)

            ObjMailBase.AddMailTo(outID, newMailList(0), newMailList(1) + 1, "null", 0, 12, "校对", ObjUserFunction.CTo_CName(ManagementSalesUID), 0, 0, "", 0, "", "", ZFrightArray.WiteTo, "")
            Dim newDaybook As Long
            newDaybook = ObjMailBase.NewDayBook(outID, newMailList(0), newMailList(1), newMailList(2))

            ObjMailBase.DayBookFile(newDaybook, Des, "")

            Mess(Ico.OK, "你的申请已提交！")
        Catch ex As Exception
            Mess(Ico.Err, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the whole purchase template from web/ActionModel under the application's physical path
    ''' on every call. File.OpenText decodes as UTF-8 unless a byte order mark says otherwise.
    ''' </summary>
    Function OnlineBuyStr() As String
        Dim app_path As String
        app_path = HttpContext.Current.Request.PhysicalApplicationPath
        Dim s_File As String = "Onlinebuy.htm"
        Dim s_Dir As String = app_path & "/web/" & "ActionModel/"
        Dim sr As StreamReader
        sr = File.OpenText(Path.Combine(s_Dir, s_File))

        Dim sb As New StringBuilder()

        sb.Append(sr.ReadToEnd())
        sr.Close()

        Return sb.ToString()
    End Function
    ''' <summary>
    ''' The same as OnlineBuyStr, but for the feedback template.
    ''' </summary>
    Function JianyiandfankuiStr() As String
        Dim app_path As String
        app_path = HttpContext.Current.Request.PhysicalApplicationPath
        Dim s_File As String = "Jianyiandfankui.htm"
        Dim s_Dir As String = app_path & "/web/" & "ActionModel/"
        Dim sr As StreamReader
        sr = File.OpenText(Path.Combine(s_Dir, s_File))

        Dim sb As New StringBuilder()

        sb.Append(sr.ReadToEnd())
        sr.Close()

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Sets the status icon and label text. The last call in a request decides what is shown. An
    ''' Ico value outside the three cases leaves the image unchanged.
    ''' </summary>
    Sub Mess(ByVal IcoPic As Ico, ByVal MessString As String)
        Select Case IcoPic
            Case Ico.Err
                Img.Src = "Images/Security_Firewall_OFF64.png"
            Case Ico.OK
                Img.Src = "Images/Security_Firewall_ON64.png"
            Case Ico.Qu
                Img.Src = "Images/Security_Question64.png"
        End Select
        Label1.Text = MessString
    End Sub

    ''' <summary>
    ''' Prepares the user connection and the shared ClsPub settings for the management database,
    ''' then looks up UserName. If the lookup returns UID 0, it retries as "Anyone". All three
    ''' callers here pass "Anyone".
    ''' </summary>
    Private Sub UserLoad(ByVal UserName As String)
        Dim SvName As String = ASClass.DbConn.SvName
        Dim DbName As String = ManagementDatabase
        Dim RoleName As String = ASClass.DbConn.RoleName
        Dim RolePsw As String = ASClass.DbConn.RolePsw

        Dim ObjUserConn As New GARRAVEX.UserConn.UserConn
        ObjUserConn.SerDBName = DbName
        ObjUserConn.SerRoleName = RoleName
        ObjUserConn.SerRolePsw = RolePsw
        ObjUserConn.SerSVName = SvName
        ObjUserConn.curSV = SvName
        ObjUserConn.curDB = DbName

        ' ClsPub receives trimmed values, while ObjUserConn above receives the values untrimmed.
        ClsPub.SV = Trim(SvName)
        ClsPub.DB = Trim(DbName)
        ClsPub.curSV = Trim(SvName)
        ClsPub.curDB = Trim(DbName)
        ClsPub.RoleUsr = Trim(RoleName)
        ClsPub.RolePwd = Trim(RolePsw)
        ClsPub.curName = UserName

        Dim ObjIsUserName As New ZaltaTro.ClTo_I.Cls_IsUserName
        Dim UserSqlConn As SqlConnection = ObjUserConn.GetSqlDBconn()
        ObjIsUserName.UserName = UserName
        ObjIsUserName.Password = ""
        ' RPW is given the MD5 hex digest of a fixed string before the first lookup.
        ObjIsUserName.RPW = FormsAuthentication.HashPasswordForStoringInConfigFile("<MASTER_PASSWORD>", "MD5")
        ' The code treats a returned UID of 0 as "user not found". UPW is read after the call,
        ' once IsUserName has had a chance to set it.
        Dim UserUID As Integer = ObjIsUserName.IsUserName(UserSqlConn)
        Dim UserPsw As String = ObjIsUserName.UPW
        ' The fallback sets Password to the MD5 digest of an empty string and looks the user up
        ' again. It does not use the UPW from the first attempt.
        If UserUID = 0 Then
            ObjIsUserName.UserName = "Anyone"
            ObjIsUserName.Password = FormsAuthentication.HashPasswordForStoringInConfigFile("", "MD5")
            UserUID = ObjIsUserName.IsUserName(UserSqlConn)
            UserPsw = FormsAuthentication.HashPasswordForStoringInConfigFile("", "MD5")
        End If

        ObjUserConn.UserUID = UserUID
        ' UserName keeps the requested name even when the fallback lookup supplied the UID. The
        ' display name is always fixed.
        ObjUserConn.UserName = UserName
        ObjUserConn.UserPsw = UserPsw
        ObjUserConn.UserCName = "来访者"
    End Sub

    ''' <summary>
    ''' Chooses which icon Mess shows.
    ''' </summary>
    Public Enum Ico As Integer
        Err = 1
        OK = 2
        Qu = 3
    End Enum
End Class
