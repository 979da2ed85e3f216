' Runs per-category start callbacks off the calling thread, and builds icon files and img tags for
' file suffixes. Download hands one callback to the thread pool and reports itself back through
' Move when it is done. DownloadNow keeps a linked chain of DownloadLink nodes and starts one
' background thread on the first node. That thread walks the chain, calls each node's OnStart
' once, and waits for more nodes to be appended. GetCreat maps internal '#' suffixes to fixed
' images under ../images/ICO/, renders other suffixes to PNG files in the internet cache folder on
' first use, and wraps the chosen path in an img tag.
Imports System.IO
Imports System.Drawing
Imports System.Threading
Imports BraneRa
''' <summary>
''' One-shot work item. OnStart and Move must both be assigned before Go, because Start invokes them
''' without a null check.
''' </summary>
Public Class Download
    Public Delegate Sub Down(ByVal Id As Integer)
    Public Delegate Sub Remove(ByVal Thread As Download)
    Public CatId As Integer
    Public OnStart As Down
    Public Move As Remove

    ''' <summary>
    ''' Returns at once, and Start runs later on a thread-pool thread, so the callbacks arrive on a
    ''' different thread from the caller's.
    ''' </summary>
    Public Sub Go()
        System.Threading.ThreadPool.QueueUserWorkItem(AddressOf Start)
    End Sub

    ''' <summary>
    ''' Read once, at the top of Start, so a Cancel that arrives after that check does not stop a
    ''' callback that is already running.
    ''' </summary>
    Private _isCancelled As Boolean = False

    Public Sub Cancel()
        _isCancelled = True
    End Sub
    ''' <summary>
    ''' Move runs whether or not the callback was skipped, so the owner is told to drop this item in
    ''' both cases.
    ''' </summary>
    Private Sub Start(ByVal state As Object)
        If Not _isCancelled Then
            OnStart.Invoke(CatId)
        End If
        Move.Invoke(Me)
    End Sub
End Class
''' <summary>
''' Feeds DownloadLink nodes to a single walker thread. The thread is created only for the first
''' accepted link, and later links are appended to the chain it is already walking.
''' </summary>
Public Class DownloadNow
    Private _Thread As Threading.Thread
    Private Last As DownloadLink
    ''' <summary>
    ''' CatIds already accepted. The list is never cleared, so a CatId is taken at most once for the
    ''' life of this object, and DownloadLink.Start relies on CatIds being distinct.
    ''' </summary>
    Dim DownIds As ArrayList
    Public Sub New(ByVal Link As DownloadLink)
        DownIds = New ArrayList
        AddDownloadLink(Link)
    End Sub
    Sub Cancel()
    End Sub

    Public Sub New()
        DownIds = New ArrayList
    End Sub
    Public Sub AddDownloadLink(ByVal Link As DownloadLink)
        If DownIds.IndexOf(Link.CatId) <> -1 Then Exit Sub
        DownIds.Add(Link.CatId)
        ' The first link points to itself in both directions, which Start reads as having no next
        ' node yet, and it becomes the thread's starting node.
        If Last Is Nothing Then
            Link.BeforeDownload = Link
            Link.NextDownload = Link
            Last = Link
            _Thread = New Threading.Thread(AddressOf Link.Start)
            ' Background thread, so the endless walk in Start does not keep the process alive.
            _Thread.IsBackground = True
            _Thread.Start()
        Else
            ' Append: the new tail points NextDownload at itself, and the old tail's NextDownload
            ' now points at it. Example: for chain A, adding B gives A.Next=B, B.Before=A and
            ' B.Next=B.
            Link.BeforeDownload = Last
            Link.NextDownload = Link
            Last.NextDownload = Link
            Last = Link
        End If
    End Sub
End Class
''' <summary>
''' Chain node. A NextDownload equal to the node itself marks the tail.
''' </summary>
Public Class DownloadLink
    Public Delegate Sub Down(ByVal Id As Integer)
    Public BeforeDownload As DownloadLink
    Public NextDownload As DownloadLink
    Public CatId As Integer
    Public OnStart As Down
    Private Downloaded As Boolean = False

    ''' <summary>
    ''' Walks forward from this node for as long as the thread lives. Each unvisited node gets one
    ''' OnStart call; the walker then advances, or at the tail polls every 100 ms until a node is
    ''' appended.
    ''' </summary>
    Public Sub Start()
        Dim Node As DownloadLink = Me
        Do
            If Node.Downloaded = False Then
                Node.OnStart.Invoke(Node.CatId)
                Node.Downloaded = True
            End If
            ' Detects the tail by CatId, not by reference. This works only because DownloadNow
            ' keeps CatIds distinct, so the only node whose next node has the same CatId is a tail
            ' that points to itself.
            If Node.NextDownload.CatId <> Node.CatId Then
                ' NextNode is read before Close so that the step forward does not depend on
                ' anything Close clears.
                Dim NextNode As DownloadLink = Node.NextDownload
                ' Moving from A to B closes A, since the first node's BeforeDownload is itself.
                ' Moving from B to C closes A again, and C to D closes B, so a node is cleared one
                ' step after the walker leaves it.
                Node.BeforeDownload.Close()
                Node = NextNode
            Else
                System.Threading.Thread.Sleep(100)
            End If
        Loop
    End Sub
    ''' <summary>
    ''' Drops all references and resets state. Calling it twice has the same effect as calling it
    ''' once.
    ''' </summary>
    Public Sub Close()
        BeforeDownload = Nothing
        NextDownload = Nothing
        CatId = 0
        OnStart = Nothing
        Downloaded = False

    End Sub
End Class
''' <summary>
''' Every instance writes to the same cache folder, which is set in the constructor.
''' </summary>
Public Class GetCreat
    Private ImagePath As String
    Public Sub New()
        '存设置保存在  
        ImagePath = System.Environment.GetFolderPath(Environment.SpecialFolder.InternetCache) & "\"
    End Sub
    ''' <summary>
    ''' Renders the icon for the suffix to &lt;cache&gt;\&lt;SUFFIX&gt;16.png only when that file is
    ''' absent, so an existing file is reused and never refreshed.
    ''' </summary>
    Private Sub BindIco16(ByVal Suffix As String)
        Dim Str As String, ID16 As FileInfo
        ' ".doc" gives DOC16.png; a suffix without a leading dot is used as is.
        Str = If(Suffix.IndexOf("."c) = 0, Suffix.Substring(1).ToUpper, Suffix.ToUpper)
        ID16 = New FileInfo(ImagePath & Str & "16.png")
        If Not ID16.Exists Then
            Dim FS As FileStream, c1, C2 As Byte
            ' FileMode.Create makes an empty file first. The Finally block deletes it when Saved
            ' is still False, so a failed render leaves no zero-length PNG for later calls to
            ' reuse.
            FS = ID16.Open(FileMode.Create, FileAccess.ReadWrite)
            Dim Saved As Boolean = False
            Try
                c1 = Convert.ToByte(0)
                C2 = Convert.ToByte(1)
                ' Passes 1 here, where BindIco32 passes 0. That argument and the file name are the
                ' only differences between the two methods.
                Dim Icon1 As Icon = AToMod.GetIcon(Suffix, C2)
                Icon1.ToBitmap.Save(FS, Imaging.ImageFormat.Png)
                FS.Flush()
                Saved = True
            Finally
                FS.Close()
                If Not Saved Then ID16.Delete()
            End Try
        End If
    End Sub
    Private Sub BindIco32(ByVal Suffix As String)
        Dim Str As String, ID32 As FileInfo
        Str = If(Suffix.IndexOf("."c) = 0, Suffix.Substring(1).ToUpper, Suffix.ToUpper)
        ID32 = New FileInfo(ImagePath & Str & "32.png")
        If Not ID32.Exists Then
            Dim FS As FileStream, c1, C2 As Byte
            FS = ID32.Open(FileMode.Create, FileAccess.ReadWrite)
            Dim Saved As Boolean = False
            Try
                c1 = Convert.ToByte(0)
                C2 = Convert.ToByte(1)
                Dim Icon1 As Icon = AToMod.GetIcon(Suffix, c1)
                Icon1.ToBitmap.Save(FS, Imaging.ImageFormat.Png)
                FS.Flush()
                Saved = True
            Finally
                FS.Close()
                If Not Saved Then ID32.Delete()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Example: (".doc", 16) yields &lt;cache&gt;\DOC16.png after generating it. Sizes other than
    ''' 16 or 32 return a path in the same pattern, e.g. PDF48.png, without creating any file.
    ''' </summary>
    Public Function CreatICO(ByVal iSuffix As String, ByVal Size As Byte) As String
        Dim Str1 As String
        Str1 = If(iSuffix.IndexOf("."c) = 0, iSuffix.Substring(1).ToUpper, iSuffix.ToUpper)
        If Size = 16 Then
            BindIco16(iSuffix)
        End If
        If Size = 32 Then
            BindIco32(iSuffix)
        End If
        Return ImagePath & Str1 & Size & ".png"

    End Function

    ''' <summary>
    ''' Builds the 16-pixel tag in three steps, each able to override the one before: the suffix
    ''' picks a base image, Kind 1–4 replaces it unless the suffix is #CATEGORY, and the two GDBH
    ''' values replace anything. Example: "#FOLDER", Kind 2, GDBH "" gives danwei16.png.
    ''' </summary>
    Public Function SufImgPath(ByVal Suffix As String, ByVal Mode As Short, ByVal Children As Short, ByVal Kind As Short, ByVal GDBH As String) As String
        Dim BasePath As String = "../images/ICO/"
        Dim Str1 As String

        Select Case Suffix.ToUpper
            Case "#ORGCATEGORY"
                If Mode = 50 OrElse Mode = 51 Then
                    Str1 = BasePath & "Archiveclose16.png"
                Else
                    Str1 = BasePath & "BigCatalogclose16.png"
                End If
            Case "#TPLS"
                Str1 = BasePath & "Template16.png"
            Case "#CATEGORYTPLS"
                Str1 = BasePath & "CategoryTpls16.png"
            Case "#RECYCLEBIN"
                If Children = 0 Then
                    Str1 = BasePath & "Recyclebin_e16.png"
                Else
                    Str1 = BasePath & "Recyclebin_f16.png"
                End If
            Case "#CATEGORY"
                Str1 = BasePath & "CatalogClose16.png"
            Case "#FOLDER"
                Str1 = BasePath & "folderclose16.png"
            Case "#RPTTPLS"
                Str1 = BasePath & "RptTpls16.png"
            Case "#FILETPLS"
                Str1 = BasePath & "FileTpls16.png"
            Case "#OTHERFIELDTPLS"
                Str1 = BasePath & "AnnexFieldTpls16.png"
            Case "#OTHERFIELDTEMPLATE"
                Str1 = BasePath & "AnnexFieldTpls16.png"
                '内部分组，都是#开头，除了内部文件夹。
            Case "#ARCHIVE"
                Str1 = BasePath & "subArchiveclose16.png"
            ' Non-internal suffixes go through CreatICO, so the cache PNG is written even when
            ' Kind or GDBH later replaces the path.
            Case Else
                ''非内部类型，一般MH、3HMIS的所有文件类型。
                Str1 = CreatICO(Suffix, 16)
        End Select

        If Suffix.ToUpper <> "#CATEGORY" Then

            Select Case Kind
                Case 0
                Case 1
                    Str1 = BasePath & "Author16.png"
                Case 2
                    Str1 = BasePath & "danwei16.png"
                Case 3
                    Str1 = BasePath & "ZiChang16.png"
                Case 4
                    Str1 = BasePath & "wuping16.png"
                Case Else
            End Select
        End If

        ' Checked last, so these two GDBH values win over both the suffix and Kind.
        If GDBH = "mireMexOrg" Then Str1 = BasePath & "organization16.png"
        If GDBH = "mireMexUser" Then Str1 = BasePath & "infokeepBox16.png"
        Return "<img src='" & Str1 & "' hight='16' width='16' runat='server' name='IMG'>"
    End Function

    ''' <summary>
    ''' 32-pixel twin of SufImgPath, with the same override order; only the file names and the size
    ''' attributes differ.
    ''' </summary>
    Public Function SufImgPath32(ByVal Suffix As String, ByVal Mode As Short, ByVal Children As Short, ByVal Kind As Short, ByVal GDBH As String) As String
        Dim BasePath As String = "../images/ICO/"
        Dim Str1 As String = String.Empty
        Select Case Suffix.ToUpper
            Case "#ORGCATEGORY"
                If Mode = 50 OrElse Mode = 51 Then
                    Str1 = BasePath & "Archiveclose32.png"
                Else
                    Str1 = BasePath & "BigCatalogclose32.png"
                End If
            Case "#TPLS"
                Str1 = BasePath & "Template32.png"
            Case "#CATEGORYTPLS"
                Str1 = BasePath & "CategoryTpls32.png"

            Case "#RECYCLEBIN"
                If Children = 0 Then
                    Str1 = BasePath & "Recyclebin_e32.png"
                Else
                    Str1 = BasePath & "Recyclebin_f32.png"
                End If
            Case "#CATEGORY"
                Str1 = BasePath & "CatalogClose32.png"
            Case "#FOLDER"
                Str1 = BasePath & "folderclose32.png"
            Case "#RPTTPLS"
                Str1 = BasePath & "RptTpls32.png"
            Case "#FILETPLS"
                Str1 = BasePath & "FileTpls32.png"
            Case "#OTHERFIELDTPLS"
                Str1 = BasePath & "AnnexFieldTpls32.png"
            Case "#OTHERFIELDTEMPLATE"
                Str1 = BasePath & "AnnexFieldTpls32.png"
                '内部分组，都是#开头，除了内部文件夹。
            Case "#ARCHIVE"
                Str1 = BasePath & "subArchiveclose32.png"
            Case Else
                ''非内部类型，一般MH、3HMIS的所有文件类型。
                Str1 = CreatICO(Suffix, 32)
        End Select
        If Suffix.ToUpper <> "#CATEGORY" Then

            Select Case Kind
                Case 0
                Case 1
                    Str1 = BasePath & "Author32.png"
                Case 2
                    Str1 = BasePath & "danwei32.png"
                Case 3
                    Str1 = BasePath & "ZiChang32.png"
                Case 4
                    Str1 = BasePath & "wuping32.png"
                Case Else
            End Select
        End If
        If GDBH = "mireMexOrg" Then Str1 = BasePath & "organization32.png"
        If GDBH = "mireMexUser" Then Str1 = BasePath & "infokeepBox32.png"
        Return "<img src='" & Str1 & "' hight='32' width='32' runat='server' name='IMG'>"



    End Function

End Class
