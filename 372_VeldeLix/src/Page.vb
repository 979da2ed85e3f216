' Produces HTML fragments for a list page: a numbered pager, selection checkboxes, icons, linked
' and styled subject text, and a new-item marker. A link's target comes from GetOpenType, which
' picks a list page, the file reader or a property dialog from the suffix. GetSataSubject wraps
' the encoded subject in bold and color markup according to State and Rela. Attribute values go
' through HtmlText, query values go through UrlPart, and the server and database names come from
' Value. Ext_LinkString joins an icon and a link for each attachment of one catalog entry.
Imports System.Data.SqlClient
Imports BraneRa
Public Class Page
    Public Class SetAllow
        ''' <summary>
        ''' Page indexes are 0-based and labels are 1-based. The current page is shown in bold
        ''' without a link, inside a window of up to seven pages.
        ''' </summary>
        Public Function SetAllowCustomPaging(ByVal PageCount As Integer, ByVal CurrentPageIndex As Integer) As String

            Dim Str5, Str1, Str2, Str3 As String
            Str5 = String.Empty
            Str2 = String.Empty
            Str3 = String.Empty
            Str1 = String.Empty
            Dim i, j, C As Int16
            Str3 = "<a href='#' onclick ='GoToPage(0);'><img src='Images/first.gif'  border='0' title='回到首页'></a> "
            ' The back-10 and forward-10 targets are not clamped: index 2 emits GoToPage(-8), and
            ' index 15 of 20 pages emits GoToPage(25).
            Str3 = Str3 + "<a href='#' onclick ='GoToPage(" & CurrentPageIndex - 10 & ");'><img src='Images/up.gif'  border='0' title='前10页'></a> " '给出上一个十页的连接


            ' Near the start, shows pages 0–6 and drops any at or past PageCount. Example: 4 pages
            ' at index 1 gives [1] 2 [3] [4].
            If CurrentPageIndex <= 3 Then
                For i = 0 To 6
                    If i <= PageCount - 1 And i >= 0 Then
                        If i = CurrentPageIndex Then
                            Str1 += "<b>" & CurrentPageIndex + 1 & "</b> "

                        Else
                            Str1 += "<a href='#' onclick ='GoToPage(" & CType(i, Integer) & ");'>[" & (i + 1).ToString() & "]</a> "

                        End If
                    End If
                Next
            Else
                '若当前页码大于了第四页，则处理问题！

                If CurrentPageIndex + 3 >= PageCount - 1 Then
                    ' Near the end, shows PageCount-7 to PageCount-1 and drops negative indexes
                    ' when there are fewer than seven pages. Example: 20 pages at index 17 shows
                    ' labels 14–20.
                    For i = 0 To 6
                        If ((PageCount - 7 + i) <= PageCount - 1) And ((PageCount - 7 + i) >= 0) Then

                            If (PageCount - 7 + i) = CurrentPageIndex Then
                                Str1 += "<b>" & CurrentPageIndex + 1 & "</b> "
                            Else
                                ' PageCount-6+i is the 1-based label for page index PageCount-7+i.
                                Str1 += "<a href='#' onclick ='GoToPage(" & PageCount - 7 + i & ");'>[" & (PageCount - 6 + i).ToString() & "]</a> "
                            End If
                        End If

                    Next
                Else

                    ' Middle case, three pages on each side. The earlier branches keep this inside
                    ' 0..PageCount-1. Example: 20 pages at index 10 shows [8]–[10], a bold 11,
                    ' then [12]–[14].
                    For i = CurrentPageIndex - 3 To CurrentPageIndex + 3
                        If i = CurrentPageIndex Then
                            Str1 += "<b>" & CurrentPageIndex + 1 & "</b> "
                        Else
                            Str1 += "<a href='#' onclick ='GoToPage(" & CType(i, Integer) & ");'>[" & (i + 1).ToString() & "]</a> "
                        End If

                    Next

                End If



            End If
            Str2 += "<a href='#' onclick ='GoToPage(" & CurrentPageIndex + 10 & ");'><img src='Images/down.gif'  border='0' title='后10页'></a> "
            Str2 += "<a href='#' onclick ='GoToPage(" & PageCount - 1 & ");'><img src='Images/last.gif'  border='0' title='转到尾页'></a> "

            Return Str3 + Str1 + Str2
        End Function
    End Class

    ''' <summary>
    ''' CID goes into id, type and value. Suffix and FileID are HTML-encoded into the suf and nIdx
    ''' attributes, and a trailing space is appended.
    ''' </summary>
    Public Shared Function linkInput(ByVal CID As Integer, ByVal Suffix As String, ByVal FileID As String) As String
        Dim strrtn As String = ""
        strrtn = "<input type='CheckBox' name='CKB' id='CKB" & CID.ToString & "' type='" & CID.ToString & "' suf='" & HtmlText(Suffix) & "' nIdx='" & HtmlText(FileID) & "' value='" & CID.ToString & "' onClick='Choice(this);'>"
        strrtn = strrtn & " "
        Return strrtn
    End Function
    ''' <summary>
    ''' Creates a new GetCreat on each call and returns its 16-pixel img tag.
    ''' </summary>
    Public Shared Function GetImg(ByVal Suffix As String, ByVal Mode As Short, ByVal Children As Short, ByVal Kind As Short, ByVal GDBH As String) As String
        'GDBH检测是否是机构，mireMexOrg是对机构的定义，mireMexUser用户,建立单位图片后，可以判断图片类型。
        Dim Creat As New GetCreat
        Return Creat.SufImgPath(Suffix, Mode, Children, Kind, GDBH)
    End Function

    ''' <summary>
    ''' The link text is the styled subject, padded with two spaces, and the title is the subject
    ''' before styling. Only the exact-case "#RecycleBin" suffix is renamed.
    ''' </summary>
    Public Shared Function GetLinkSubject(ByVal Suffix As String, ByVal Subject As String, ByVal CID As Integer, ByVal nIdx As String, ByVal State As Short, ByVal Rela As String) As String

        If Suffix = "#RecycleBin" Then Subject = "回收站"
        Dim Sp As String = "&nbsp;&nbsp;" & GetSataSubject(State, Subject, CID, Suffix, nIdx, Rela)
        Dim Str1 As String = Subject
        ' GetOpenType returns only 1, 2 or 3, so one of these cases always replaces Subject.
        Select Case GetOpenType(Suffix)
            Case 1
                ' nIdx is percent-encoded for the query string but HTML-encoded for the attribute,
                ' because it lands in two different contexts.
                Subject = "<a href='filelist.aspx?SV=" & Value.Conn_SvName & "&DB=" & Value.Conn_DbName & "&CID=" & CID.ToString & "&nIdx=" & UrlPart(nIdx) & "' type='" & CID.ToString & "' title='" & HtmlText(Str1) & "' sv='" & Value.Conn_SvName & "' db='" & Value.Conn_DbName & "' suf='" & HtmlText(Suffix) & "' nIdx='" & HtmlText(nIdx) & "' >" & Sp & "</a>"
            Case 2
                Subject = "<a href='../ReadFile.aspx?SV=" & Value.Conn_SvName & "&DB=" & Value.Conn_DbName & "&CID=" & CID.ToString & "&nIdx=" & UrlPart(nIdx) & "' type='" & CID.ToString & "'target='blank' title='" & HtmlText(Str1) & "' sv='" & Value.Conn_SvName & "' db='" & Value.Conn_DbName & "' suf='" & HtmlText(Suffix) & "' nIdx='" & HtmlText(nIdx) & "' >" & Sp & "</a>"
            Case 3 ''字段
                Subject = "<a href='#' onclick=callDialog('../property/mireMexCards.aspx?ItemID=" & CID.ToString & "',650,520) type='" & CID.ToString & "' title='" & HtmlText(Str1) & "' sv='" & Value.Conn_SvName & "' db='" & Value.Conn_DbName & "' suf='" & HtmlText(Suffix) & "' nIdx='" & HtmlText(nIdx) & "' >" & Sp & "</a>"

        End Select

        Return Subject
    End Function


    ''' <summary>
    ''' Suffix must be non-empty, because Substring(0, 1) throws on an empty string. '#' suffixes
    ''' open a list, except #OTHERFIELDTEMPLATE in any case. File suffixes open the reader when
    ''' Value.OpenFile is set and the field dialog otherwise.
    ''' </summary>
    Public Shared Function GetOpenType(ByVal Suffix As String) As Integer
        '返回打开类型，1 打开列表，2，打开文本，3，打开字段编辑

        If Suffix.Substring(0, 1) = "#" Then

            If Suffix.ToUpper = "#OTHERFIELDTEMPLATE" Then
                Return 3
            Else
                Return 1
            End If
        Else
            If Value.OpenFile Then
                Return 2
            Else
                Return 3
            End If
        End If

    End Function


    ''' <summary>
    ''' WebUtility.HtmlEncode also encodes the apostrophe, which the single-quoted attributes in
    ''' this class depend on.
    ''' </summary>
    Private Shared Function HtmlText(ByVal Text As String) As String
        Return System.Net.WebUtility.HtmlEncode(Text)
    End Function

    ''' <summary>
    ''' Null or empty input gives an empty parameter; otherwise the value is percent-encoded, e.g.
    ''' "a b&amp;c" becomes "a%20b%26c".
    ''' </summary>
    Private Shared Function UrlPart(ByVal Text As String) As String
        If String.IsNullOrEmpty(Text) Then Return String.Empty
        Return Uri.EscapeDataString(Text)
    End Function

    ''' <summary>
    ''' Encodes Subject first, so the tags added below are its only markup. State 1–98 adds a bold
    ''' tag, and 91 adds a red font tag around it. For '#' suffixes, Rela then adds an outer color.
    ''' Example: State 91, "#FOLDER", Rela "12" gives dark red around red around bold.
    ''' </summary>
    Public Shared Function GetSataSubject(ByVal State As Short, ByVal Subject As String, ByVal CID As Integer, ByVal Suffix As String, ByVal nIdx As String, ByVal Rela As String) As String
        Subject = HtmlText(Subject)
        If State > 0 And State < 99 Then
            Subject = "<b type='" & CID.ToString & "' sv='" & Value.Conn_SvName & "' db='" & Value.Conn_DbName & "' suf='" & HtmlText(Suffix) & "' nIdx='" & HtmlText(nIdx) & "'>" & Subject & "</b>"
        End If
        If State = 91 Then
            Subject = "<font color='#ff0000'>" & Subject & "</font>"
        End If
        If Suffix.Substring(0, 1) = "#" Then
            ' A one-character Rela is ignored, and so is any first character other than 1 or 2.
            If Rela.Length > 1 Then
                Select Case Rela.Substring(0, 1)
                    Case "1"
                        Subject = "<font color='#990000'>" & Subject & "</font>"
                    Case "2"
                        Subject = "<font color='#000099'>" & Subject & "</font>"
                End Select
            End If
        End If

        Return Subject
    End Function
    Public Shared Function IsNew(ByVal CatDate As DateTime) As String
        ' True when the item is dated within the last 24 hours. A future CatDate also qualifies,
        ' since only CatDate plus one day later than now is tested.
        If CatDate.AddDays(1.0).CompareTo(DateTime.Now) > 0 Then
            Return "<img border='0' src='images/new.gif'>"
        Else
            Return ""
        End If

    End Function
    ''' <summary>
    ''' Returns "" for '#' entries and when GetFileExt gives Nothing. Otherwise it returns an icon
    ''' plus a link for each attachment, each followed by "#$%", the last one included. GetCatalog
    ''' must return at least one row.
    ''' </summary>
    Public Function Ext_LinkString(ByVal CID As Integer) As String
        '电子档案方式显示，生成扩展属性链接，一级为同名多附件扩展链接，不再生成子后缀附件。如果存在，同一后缀扩展属性中，最上级节点下的多个附件，需要生成多链接
        Dim objDs, ChildField As DataTable
        Dim strAllLink, FSuffix, FSubject As String, FCID As Integer, FSEQUENCE As Int16

        strAllLink = String.Empty
        objDs = CType(ZaltaTro.GetCatalog(CID), DataTable)
        If objDs.Rows(0)("Suffix").ToString.Substring(0, 1) = "#" Then ''如果不是附件，返回空链接。 
            Return strAllLink
        End If

        Dim FJ As New ZaltaTro
        ChildField = FJ.GetFileExt(CID) ''遍历电子档案下所有的附件
        If Not ChildField Is Nothing Then
            ' In a DataView filter, '*' is the LIKE wildcard, so this keeps the rows whose suffix
            ' starts with a dot.
            Dim DvFiled As New DataView(ChildField, "suffix like '.*'", "", DataViewRowState.CurrentRows)

            For Idx As Integer = 0 To DvFiled.Count - 1
                FCID = CType(DvFiled(Idx)("CID"), Integer)
                FSuffix = CType(DvFiled(Idx)("Suffix"), String)
                FSubject = CType(DvFiled(Idx)("Subject"), String)
                FSEQUENCE = Convert.ToInt16(DvFiled(Idx)("Sequence"))
                strAllLink += GetImg(FSuffix, 0, 0, 0, "")
                ' FSEQUENCE is Int16, so this call binds to the public instance overload that
                ' takes Sequence, not to the shared one that takes Rela.
                strAllLink += GetLinkSubject(FSuffix, FSubject, FCID, "", 0, FSEQUENCE)
                strAllLink += "#$%"
            Next
        End If

        Return strAllLink

    End Function

    ''' <summary>
    ''' The link text is TSubject exactly as given, without encoding; the title uses the encoded
    ''' Subject.
    ''' </summary>
    Private Function GetLinkSubject(ByVal Suffix As String, ByVal Subject As String, ByVal CID As Integer, ByVal nIdx As String, ByVal State As Short, ByVal Sequence As Short, ByVal TSubject As String) As String

        Dim Sp As String = GetSataSubject(State, Subject, CID, Suffix, nIdx, "")
        Select Case GetOpenType(Suffix)
            Case 1
                Subject = "<a href='filelist.aspx?SV=" & Value.Conn_SvName & "&DB=" & Value.Conn_DbName & "&CID=" & CID.ToString & "&nIdx=" & UrlPart(nIdx) & "' type='" & CID.ToString & "' title='" & HtmlText(Subject) & "'>" & TSubject & "</a>"
            Case 2
                Subject = "<a href='../ReadFile.aspx?SV=" & Value.Conn_SvName & "&DB=" & Value.Conn_DbName & "&CID=" & CID.ToString & "&Sequence=" & Sequence.ToString & "&nIdx=" & UrlPart(nIdx) & "' type='" & CID.ToString & "'target='blank' title='" & HtmlText(Subject) & "'>" & TSubject & "</a>"

            Case 3 ''字段
                Subject = "<a href='#' onclick=callDialog('../property/mireMexCards.aspx?ItemID=" & CID.ToString & "',650,520) type='" & CID.ToString & "' title='" & HtmlText(Subject) & "'>" & TSubject & "</a>"
        End Select

        Return Subject
    End Function
    ''' <summary>
    ''' Attachment variant: adds Sequence to the reader URL, omits the padding and the recycle-bin
    ''' rename, and passes an empty Rela, so no Rela color is applied.
    ''' </summary>
    Public Function GetLinkSubject(ByVal Suffix As String, ByVal Subject As String, ByVal CID As Integer, ByVal nIdx As String, ByVal State As Short, ByVal Sequence As Short) As String

        Dim Sp As String = GetSataSubject(State, Subject, CID, Suffix, nIdx, "")
        Select Case GetOpenType(Suffix)
            Case 1
                Subject = "<a href='filelist.aspx?SV=" & Value.Conn_SvName & "&DB=" & Value.Conn_DbName & "&CID=" & CID.ToString & "&nIdx=" & UrlPart(nIdx) & "' type='" & CID.ToString & "' title='" & HtmlText(Subject) & "'>" & Sp & "</a>"
            Case 2
                Subject = "<a href='../ReadFile.aspx?SV=" & Value.Conn_SvName & "&DB=" & Value.Conn_DbName & "&CID=" & CID.ToString & "&Sequence=" & Sequence.ToString & "&nIdx=" & UrlPart(nIdx) & "' type='" & CID.ToString & "'target='blank' title='" & HtmlText(Subject) & "'>" & Sp & "</a>"

            Case 3 ''字段
                Subject = "<a href='#' onclick=callDialog('../property/mireMexCards.aspx?ItemID=" & CID.ToString & "',650,520) type='" & CID.ToString & "' title='" & HtmlText(Subject) & "'>" & Sp & "</a>"
        End Select

        Return Subject
    End Function

End Class
