Imports Microsoft.VisualBasic

Namespace ASClass
    Public Class SetAllow
        '应用: 将Label1赋值[自定义分页模式]
        'label1.Text = SetAllowCustomPaging(pageCount, currentPageIndex, "pageNo")
        '第一个参数 int 代表总页数
        '第二个参数 int 代表当前页
        '第三个参数 string 代表页码的名字 如： ?pageNo=2中的pageNo

        Public Function SetAllowCustomPaging(ByVal PageCount As Integer, ByVal CurrentPageIndex As Integer, ByVal PageNoName As String) As String
            Dim _strSubValue As String = String.Empty
            Dim _strChildValue As String = String.Empty
            ' Keeps only the path part of RawUrl, before any '?'. The path is
            ' HTML-attribute-encoded because it goes inside single-quoted href attributes.
            If System.Web.HttpContext.Current.Request.RawUrl.IndexOf("?") = -1 Then
                _strSubValue = System.Web.HttpContext.Current.Request.RawUrl.Substring(0)
            Else
                _strSubValue = System.Web.HttpContext.Current.Request.RawUrl.Substring(0, System.Web.HttpContext.Current.Request.RawUrl.IndexOf("?"))
            End If
            _strSubValue = System.Web.HttpUtility.HtmlAttributeEncode(_strSubValue)
            ' Rebuilds the other query parameters so that paging keeps them. Each pair except the
            ' page parameter (compared without regard to case) is URL-encoded and joined with
            ' '&amp;', the HTML-escaped ampersand. Keys that are Nothing are skipped.
            For i As Integer = 0 To System.Web.HttpContext.Current.Request.QueryString.Count - 1
                If (System.Web.HttpContext.Current.Request.QueryString.AllKeys(i) Is Nothing = False AndAlso System.Web.HttpContext.Current.Request.QueryString.AllKeys(i).ToString().ToLower() <> PageNoName.ToLower) Then
                    _strChildValue &= "&amp;" & System.Web.HttpUtility.UrlEncode(System.Web.HttpContext.Current.Request.QueryString.AllKeys(i).ToString()) & "=" & System.Web.HttpUtility.UrlEncode(System.Web.HttpContext.Current.Request.QueryString(System.Web.HttpContext.Current.Request.QueryString.AllKeys(i).ToString()).ToString())
                End If
            Next i

            ' The output is built in three parts: the first-page and back-ten links, the numbered
            ' window, then the forward-ten and last-page links. Page numbers in the query are
            ' zero-based and shown one-based.
            Dim _strUri As String = ""
            Dim _strUri2 As String = ""
            Dim _strUri3 As String = ""

            '回到首页
            _strUri &= "<a href='" & _strSubValue & "?" & PageNoName & "=0" & _strChildValue & "'><img src='Images/first.gif'  border='0' title='回到首页'></a> "

            '向上翻页
            _strUri &= "<a href='" & _strSubValue & "?" & PageNoName & "=" & CurrentPageIndex - 10 & _strChildValue & "'><img src='Images/up.gif'  border='0' title='前10页'></a> "
            ' Near the start, indices 0 to 6 are listed, skipping any at or past PageCount. For
            ' example, PageCount = 3 with CurrentPageIndex = 1 gives [1] <b>2</b> [3], and
            ' PageCount = 0 gives no numbers.
            If (CurrentPageIndex <= 3) Then     '当前页离首页距离小于3时
                For i As Short = 0 To 6
                    If i > PageCount - 1 Or i < 0 Then Continue For 'PageCount = 1 或 =0 时
                    If CurrentPageIndex = i Then '当页码为i时
                        _strUri2 &= "<b>" & CurrentPageIndex + 1 & "</b> "
                    Else
                        _strUri2 &= "<a href='" & _strSubValue & "?" & PageNoName & "=" & i & _strChildValue & "'>[" & (i + 1).ToString & "]</a> "
                    End If
                Next
            ElseIf (CurrentPageIndex + 3 >= PageCount - 1) Then '当前页离尾页距离小于3时
                ' Near the end, the last seven indices, PageCount - 7 to PageCount - 1, are listed
                ' and negative ones dropped; the label PageCount - 6 + i is the index plus one.
                ' PageCount = 20 with CurrentPageIndex = 17 lists indices 13 to 19, shown as 14 to
                ' 20.
                For i As Short = 0 To 6 Step 1
                    If (PageCount - 7 + i <= PageCount - 1) And (PageCount - 7 + i >= 0) Then
                        If (PageCount - 7 + i) = CurrentPageIndex Then '当页码为i时
                            _strUri2 &= "<b>" & CurrentPageIndex + 1 & "</b> "
                        Else
                            _strUri2 &= "<a href='" & _strSubValue & "?" & PageNoName & "=" & (PageCount - 7 + i) & _strChildValue & "'>[" & (PageCount - 6 + i).ToString & "]</a> "

                        End If
                    End If
                Next
            Else
                ' Otherwise the window holds three pages on each side of the current one.
                ' CurrentPageIndex = 10 with PageCount = 30 lists indices 7 to 13.
                For i As Short = CurrentPageIndex - 3 To CurrentPageIndex + 3
                    If i = CurrentPageIndex Then '当页码为i时
                        _strUri2 &= "<b>" & CurrentPageIndex + 1 & "</b> "
                    Else
                        _strUri2 &= "<a href='" & _strSubValue & "?" & PageNoName & "=" & i & _strChildValue & "'>[" & (i + 1).ToString & "]</a> "
                    End If
                Next
            End If
            '向下翻页
            _strUri3 &= "<a href='" & _strSubValue & "?" & PageNoName & "=" & CurrentPageIndex + 10 & _strChildValue & "'><img src='Images/down.gif'  border='0' title='后10页'></a> "
            '回到尾页
            _strUri3 &= "<a href='" & _strSubValue & "?" & PageNoName & "=" & PageCount - 1 & _strChildValue & "'><img src='Images/last.gif'  border='0' title='转到尾页'></a> "
            Return _strUri & _strUri2 & _strUri3
        End Function
    End Class
End Namespace
