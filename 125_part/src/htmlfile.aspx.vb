Imports System.IO
Imports System.Web
Imports GARRAVEXLibrary.GARRAVEX_Table
Imports GARRAVEXLibrary.GARRAVEX_Public
Imports GARRAVEX.UserConn
Imports ZaltaTro.ClToMod.ClsAcNew
Imports ZaltaTro.ClTo_G.Cls_GetFileContent
Imports ZaltaTro.ClToMod.ClsAcNec
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports ZaltaTro.ClToMod
Imports ZaltaTro.ClTo_W.Cls_WriteFile

Partial Public Class _HtmlFile
    Inherits System.Web.UI.Page
    Public content As String
    Public cid As Integer
    Public path As String
    Public subject As String
    Public Function GetFileContent(ByVal CID As Long, ByVal Sequence As Integer) As DataTable
        Dim cn_Quatatix As SqlConnection
        Dim tmpDataTable As DataTable
        Dim Cls_GetFileContent As ZaltaTro.ClTo_G.Cls_GetFileContent = New ZaltaTro.ClTo_G.Cls_GetFileContent
        Dim ConnServiceLayer As New GARRAVEX.UserConn.UserConn
        Cls_GetFileContent.CID = CID
        Cls_GetFileContent.ID = Sequence
        Cls_GetFileContent.OperationUid = ConnServiceLayer.UserUID
        Cls_GetFileContent.Password = ConnServiceLayer.UserPsw
        ' Sequence 0 reads the main "Files" table, and any other sequence reads "Files_Ext".
        Cls_GetFileContent.TableName = CStr(IIf(Sequence = 0, "Files", "Files_Ext"))
        cn_Quatatix = ConnServiceLayer.GetSqlDBconn
        tmpDataTable = Cls_GetFileContent.GetFileContent(cn_Quatatix)
        ' The connection is closed as soon as the table is filled, so callers get a detached
        ' DataTable and need no connection of their own.
        cn_Quatatix.Close()
        Return tmpDataTable
    End Function

#Region " Web 窗体设计器生成的代码 "
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property
#End Region
    ''' <summary>
    ''' The button's client click runs AttachSubmit(), then the postback for Button1's Click, then
    ''' disables the button and relabels it, so a second click cannot post the same content twice.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置初始化页面的用户代码

        Button1.Attributes.Add("onclick", "AttachSubmit();" & _
            Page.ClientScript.GetPostBackEventReference(Button1, "Click") & _
            ";this.disabled=true; this.value='提交中...';")

        ' The stored HTML is loaded into the editor only on the first request, so a postback keeps
        ' whatever the user edited.
        If (Not Page.IsPostBack) Then
            Dim tmpDataTable As DataTable
            ' CLng fails on a missing or non-numeric CID, and sequence 0 selects the "Files"
            ' table.
            tmpDataTable = GetFileContent(CLng(Request.QueryString("CID")), 0)
            ' An empty result or a NULL Content leaves the editor at its default content.
            If tmpDataTable.Rows.Count > 0 AndAlso Not IsDBNull(tmpDataTable.Rows(0).Item("Content")) Then
                EditControl1.content_innerHTML = Cstring(tmpDataTable.Rows(0).Item("Content"))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Decodes the bytes as gb2312 text, and an empty array gives "".
    ''' </summary>
    Function Cstring(ByRef by() As Byte) As String
        Dim tmpChar() As Char
        If by.Length > 0 Then
            Dim gbEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding("gb2312")
            tmpChar = gbEncoding.GetChars(by, 0, by.Length)
            Dim strTmp As New String(tmpChar)
            Return strTmp
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Returns the Title query value unchanged, but as side effects it fills the page fields cid,
    ''' path, subject and content from the catalog and the "Files" table.
    ''' </summary>
    Function GetTitle() As String
        Dim StrTitle As String = Request.QueryString("Title")
        cid = CInt(Request.QueryString("cid"))
        Dim garravex As New GARRAVEXLibrary.GARRAVEX_Table
        path = garravex.P_GetPath(CLng(cid))
        Dim cls As ClsPub = New ClsPub
        Dim OperationUid As Integer = ClsPub.OperationUid
        Dim Cpwd As String = ClsPub.Password
        cls.Gca.CID = CLng(cid)
        Dim ds As DataTable = cls.Gca.GetCatalog(cls.cnQuatatix)
        If ds IsNot Nothing AndAlso ds.Rows.Count > 0 Then
            ' subject keeps its previous value (Nothing on a fresh page) when the catalog has no
            ' row.
            subject = CStr(ds.Rows(0).Item("subject"))
        End If
        ds = cls.getFileInfo(cls.cnQuatatix, OperationUid, Cpwd, "Files", cid, 0)
        If ds IsNot Nothing AndAlso ds.Rows.Count > 0 Then
            If Not IsDBNull(ds.Rows(0).Item("ConTent")) Then
                Dim bytes As Byte() = CType(ds.Rows(0).Item("ConTent"), Byte())
                Dim [Char] As System.Text.Encoding = System.Text.Encoding.GetEncoding("gb2312")
                ' Uses the same gb2312 decoding as Cstring, via GetString.
                Me.content = [Char].GetString(bytes)
            End If
        End If
        Return StrTitle
    End Function
    Public Function repImg(ByVal str As String, ByVal tempCon As SqlConnection, ByVal fls As HttpFileCollection, ByVal cid As Int32, ByVal uid As Int32) As String
        Dim mypat As String = "<img src=([""'])?(?<src>file://localhost/[^""']*)([""'])?>"
        Dim mypat2 As String = "<img src=([""'])?(?<src>getImgData.aspx\?[^""']*)([""'])?>"

        '正则匹配对象,matches=<img src=file://localhost/D:\CCC.jpg />
        Dim mc As MatchCollection = Regex.Matches(str, mypat, RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        Dim mc2 As MatchCollection = Regex.Matches(str, mypat2, RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        ' Numbering starts after the images already converted. With two getImgData tags present,
        ' the new images become DBRmtimgNo.2, DBRmtimgNo.3 and so on.
        Dim b As Int32 = CInt(IIf(mc2.Count = 0, 0, mc2.Count))
        Dim m As Match, bid As Int32, imgF As System.IO.Stream = Nothing
        ' Rnd is in [0,1), so bid falls in 1000..9998, and the one value is shared as the batch ID
        ' by every image stored in this call.
        bid = Int(8999 * Rnd() + 1000)
        Dim sqlTmp As String = "", imgID As String = "", imgurl As String = "", imgName As String = ""
        For Each m In mc
            imgID = m.Groups("src").Value 'file://localhost/服务端图片的全路径(D:\CCC.jpg)
            ' For "D:\CCC.jpg", the suffix is ".jpg" and imgName is "\CCC.jpg", keeping the
            ' backslash that filesNO also prefixes.
            sqlTmp = imgID.Substring(imgID.LastIndexOf(".")) '.jpg
            imgName = imgID.Substring(imgID.LastIndexOf("\")) '\CCC.jpg
            Dim fNo As Int32 = filesNO(imgName)
            ' An image with no matching upload keeps its local src and does not consume a number
            ' from b.
            If fNo < 0 Then Continue For
            imgF = Request.Files.Item(fNo).InputStream
            rsToBin2(imgF, cid, uid, sqlTmp, "DAYBOOKIMG", tempCon, "DBRmtimgNo." & CStr(b), bid)
            imgurl = "getImgData.aspx?SV=" & tempCon.DataSource & "&DB=" & tempCon.Database & "&dayBookID=" & cid & "&BID=" & bid & "&Xtype=ReadDBImg&ImgID=DBRmtimgNo." & CStr(b)
            ' String.Replace rewrites every occurrence of this path, so repeated tags pointing to
            ' the same local file all get the same URL.
            str = str.Replace(imgID, imgurl)
            Randomize()
            b += 1
        Next
        Return str
    End Function
    ''' <summary>
    ''' Returns the index of the first upload whose name after its last backslash, prefixed with
    ''' "\", equals strImg, or -1 if none matches. "C:\x\CCC.jpg" becomes "\CCC.jpg", and a name
    ''' without a backslash is used whole.
    ''' </summary>
    Public Function filesNO(ByVal strImg As String) As Int32
        Dim i As Int32 = 0
        While (i < Request.Files.Count)
            Dim f As String = Request.Files.Item(i).FileName
            f = "\" & f.Substring(f.LastIndexOf("\") + 1)
            If strImg = f Then Return i
            i = i + 1
        End While
        Return -1
    End Function
    ''' <summary>
    ''' Inserts one "filetemp" row with the stream's bytes and metadata, then calls Cls_WriteFile
    ''' with the same CID, target table and batch. The stream is closed at the end, so callers
    ''' cannot reuse it.
    ''' </summary>
    Public Sub rsToBin2(ByVal iFile As System.IO.Stream, ByVal iID As Integer, ByVal iUid As Integer, ByVal Suffix As String, ByVal fileTable As String, ByVal cn_Quatatix As SqlConnection, ByVal temp As String, ByVal BatChID As Int32)
        Dim by() As Byte
        Dim tempTable As DataTable
        Dim FileCls As New ZaltaTro.ClTo_W.Cls_WriteFile
        Dim tmpAdapter As System.Data.SqlClient.SqlDataAdapter
        tempTable = New DataTable
        Randomize()
        tmpAdapter = ZaltaTro.ClToMod.ConnectToTable(cn_Quatatix, "filetemp")
        ' Filling first gives tempTable the columns that NewRow needs, and Update then inserts
        ' only the added row.
        tmpAdapter.Fill(tempTable)
        Dim tmpRow As DataRow = tempTable.NewRow
        tmpRow.Item("id") = iID
        tmpRow.Item("uid") = iUid
        tmpRow.Item("size") = iFile.Length
        ' An empty suffix is stored as ".".
        tmpRow.Item("Suffix") = IIf(Suffix = "", ".", Suffix)
        tmpRow.Item("Batch") = BatChID
        tmpRow.Item("temp") = temp
        ' A zero-length stream leaves content unset on the row.
        If iFile.Length > 0 Then
            ReDim by(iFile.Length - 1)
            iFile.Position = 0
            iFile.Read(by, 0, iFile.Length)
            tmpRow.Item("content") = by
        End If
        tempTable.Rows.Add(tmpRow)
        tmpAdapter.Update(tempTable)
        FileCls.CID = iID
        FileCls.TableName = fileTable
        ' The batch is read back from the row so Cls_WriteFile gets the same value that was just
        ' inserted.
        FileCls.Batch = CShort(CInt(tmpRow.Item("Batch")))
        FileCls.WriteFile(cn_Quatatix)
        iFile.Close()
    End Sub
    ''' <summary>
    ''' Encodes the editor's HTML, including its images, as gb2312 and saves it for this cid with
    ''' suffix ".htm" into "files". It then closes the window, or for other XType values first
    ''' resubmits the form of the window that opened the dialog.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim by() As Byte
        Dim cls As ClsPub = New ClsPub
        cid = CType(Request.QueryString("cid"), Int32)
        Dim cnQuatatix As SqlClient.SqlConnection
        Dim OperationUid As Integer = ClsPub.OperationUid
        cnQuatatix = cls.cnQuatatix
        Dim path = New GARRAVEXLibrary.GARRAVEX_Public
        Dim innerHtml As String = Me.EditControl1.GetInnerHTML_hasImg(CLng(cid)) '包含截屏图片及外网图片
        Dim gbEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding("gb2312")
        by = gbEncoding.GetBytes(innerHtml)
        rsToBin(by, cid, OperationUid, ".htm", "files", cnQuatatix, "", 0)
        If Not cnQuatatix Is Nothing Then
            cnQuatatix.Close()
        End If
        ' Only XType "usm" skips resubmitting the opener's form.
        If Request.QueryString("XType") = "usm" Then
            Response.Write("<script>window.close();</script>")
        Else
            Response.Write("<script>window.dialogArguments.document.forms[0].submit();" + vbLf + vbCr)
            Response.Write("window.close();</script>")
        End If
    End Sub

End Class
