Imports GARRAVEXLibrary
Imports ZaltaTro.ClToMod
Imports System.Data.SqlClient
Imports System.Text

Partial Public Class MisFrame_info
    Inherits System.Web.UI.UserControl
    ''' <summary>
    ''' Shared instance whose connection and lookup methods feed CreateDataSource; the guest session
    ''' values themselves go into shared ClsPub fields.
    ''' </summary>
    Dim clPub As New ClsPub
    ''' <summary>
    ''' Opened in CreateDataSource, reused by GetFileText for each file body, and closed and
    ''' disposed in Page_Unload.
    ''' </summary>
    Dim cnn As SqlConnection


    ''' <summary>
    ''' Binds only on the first request; a postback leaves the list untouched here, and a Nothing
    ''' source leaves it unbound.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then
            Dim dvSource As DataView = CreateDataSource()
            If Not dvSource Is Nothing Then
                DataList1.DataSource = dvSource
                DataList1.DataBind()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads a key from SysInitVal.ini in the application root; for a physical path of C:\site\ the
    ''' FileInfo directory is C:\site, giving C:\site\SysInitVal.ini.
    ''' </summary>
    Public Function GetSignInInfo(ByVal loginType As String, ByVal SignInPara As String) As String
        Dim iniPath As String
        Dim SignInInfo As String
        Dim dirInfo As New IO.FileInfo(System.Web.HttpContext.Current.Request.PhysicalApplicationPath)
        iniPath = dirInfo.DirectoryName
        iniPath = iniPath + "\SysInitVal.ini"

        SignInInfo = sGetINI(iniPath, loginType, SignInPara, "")
        GetSignInInfo = SignInInfo
    End Function

    Private Function CreateDataSource() As DataView
        ' Server, database and role credentials are placed in the shared ClsPub fields before the
        ' connection is taken further down.
        ClsPub.SV = GetSignInInfo("login", "ServerName")
        ClsPub.DB = GetSignInInfo("login", "DataBaseName")
        ClsPub.RolePwd = GetSignInInfo("login", "RolePassWord")
        ClsPub.RoleUsr = GetSignInInfo("login", "RoleName")

        ' The page always runs as the guest identity, so only what the guest may see is listed.
        ClsPub.curCName = "游客"
        ClsPub.curName = "AnyOne"
        ClsPub.curSV = ClsPub.SV
        ClsPub.curDB = ClsPub.DB

        Dim dt As DataTable
        cnn = clPub.cnQuatatix
        '获取游客的用户ID标识
        Dim GuestPsw As String = "D41D8CD98F00B204E9800998ECF8427E"
        ' The guest's user ID and password are stored in shared fields so later ClsPub calls act
        ' as that user.
        Dim tID As Integer = clPub.getDBUID(cnn, "Anyone", GuestPsw)
        ClsPub.OperationUid = tID
        ClsPub.Password = GuestPsw

        Dim gAID As String = ClsPub.getSysP(cnn, "gAID")
        ' Without a gAID system setting there is no category to list, and Page_Load skips binding.
        If gAID = "" Then Return Nothing

        dt = clPub.getCategory(cnn, tID, GuestPsw, Integer.Parse(gAID), 0)
        If Not dt Is Nothing Then
            ' No row filter; rows are ordered newest first by filedate.
            Return New DataView(dt, "", "filedate desc", DataViewRowState.CurrentRows)
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Compares short date strings, so a file dated today at 09:00 gets the new icon, while
    ''' yesterday's gets an empty string.
    ''' </summary>
    Public Function ItemState(ByVal Mydate As System.DateTime) As String
        Dim img As String = ""
        If Mydate.ToShortDateString = Now.ToShortDateString() Then
            img = "<img border='0' src='images/new.gif'>"
        End If
        Return img
    End Function


    ''' <summary>
    ''' Wraps the summary in a div whose hover handlers recolour it and pause the Objmarq marquee.
    ''' When the summary is null or empty, the file body is loaded only if the suffix is found
    ''' inside ".html.htm" (".htm" is found at index 5). Otherwise an empty string is returned.
    ''' </summary>
    Public Function SubString(ByVal stringToSub As Object, ByVal suffix As String, ByVal id As Integer, ByVal length As Integer) As String
        Dim regex As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("[一-龥]+", System.Text.RegularExpressions.RegexOptions.Compiled)
        Dim sb As StringBuilder = New StringBuilder()
        Dim nonChineseCount As Integer = 0
        Dim Chincount As Integer = 0

        Dim newstoSub As String = ""
        If Convert.IsDBNull(stringToSub) Or stringToSub.ToString = "" Then
            If ".html.htm".IndexOf(suffix) > -1 Then
                stringToSub = GetFileText(id)
                newstoSub = "<Div style=""font-size: 13px;color:#707070;line-height:100%; padding-left:28px;word-break:break-all;width:282px;"" onmousemove=""try{this.style.color='#ff0000';Objmarq.stop()}catch(e){}"" onmouseout=""try{this.style.color='#000000';Objmarq.start()}catch(e){}"">" & stringToSub & "</div>"
            End If
        Else
            newstoSub = "<Div style=""font-size: 13px;color:#707070;line-height:100%; padding-left:28px;word-break:break-all;width:282px;"" onmousemove=""try{this.style.color='#ff0000';Objmarq.stop()}catch(e){}"" onmouseout=""try{this.style.color='#000000';Objmarq.start()}catch(e){}"">" + stringToSub.ToString() + "</div>"
        End If
        Return newstoSub
    End Function


    ''' <summary>
    ''' Reads the Content bytes of the first row and decodes them as GB2312. An empty table makes
    ''' Rows(0) throw, which the Catch turns into an empty string.
    ''' </summary>
    Public Function GetFileText(ByVal CID As Integer) As String
        Dim str As String = ""
        Dim dbl As New GARRAVEXLibrary.GARRAVEX_Public
        Dim objFile As New ZaltaTro.ClTo_G.Cls_GetFileContent
        objFile.CID = CID
        objFile.TableName = "FIles"
        Dim dt As DataTable
        Try
            dt = objFile.GetFileContent(cnn)

            If Not dt Is Nothing AndAlso Not IsDBNull(dt.Rows(0)("Content")) Then
                Dim thecontent() As Byte = CType(dt.Rows(0)("Content"), Byte())
                Dim chinese As System.Text.Encoding = Encoding.GetEncoding("gb2312")
                str = chinese.GetString(thecontent)
            End If
        Catch e As Exception
            str = ""
            Return str
        End Try
        ' Closed after each successful read; Page_Unload still closes and disposes it.
        cnn.Close()
        Return str
    End Function

    Public Function GetFileImg(ByVal suffix As String) As String
        Dim ico As New GARRAVEX.ICO.GetCreat
        ' Asks for the 16-pixel icon path for the file extension.
        Return ico.GetSufImgPath(suffix, 0, 0, 0, "", "16", False)
    End Function

    Private Sub Page_Unload(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Unload
        If Not cnn Is Nothing Then
            cnn.Close()
            cnn.Dispose()
        End If
    End Sub

End Class
