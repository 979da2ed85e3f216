' Answers small query-string requests by writing a single plain value straight to the response,
' with the sType parameter choosing the branch. The permission and catalog branches read the
' shared conn field, which Page_Load opens from ClsPub before dispatch. gRight turns a catalog
' id's permissions into a level of 0, 1 or 2, gGeog returns a catalog's GEOGID link, and gOType
' maps a file suffix to a link target. After the branch the connection is closed and the response
' ended, so gRight and gGeog work only while Page_Load holds conn open.
Imports System.Data.SqlClient

Partial Class File_Xmlhttp2
    Inherits System.Web.UI.Page
    Private conn As SqlConnection

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            Response.ClearContent()
            Response.Buffer = True

            Dim stype As String
            Dim cid As Integer, geogid As Integer

            Dim r As Byte
            Dim gt As String, suf As String
            Dim ClsPub As ClsPub
            Dim s_cid As String, ss_cid As String
            stype = Request("sType")
            ClsPub = New ClsPub
            ' conn must be set here before gRight or gGeog run, because both read this field
            ' instead of opening their own connection.
            conn = ClsPub.cnQuatatix

            Select Case stype
                Case "ReadFile"
                    s_cid = Request("cid")
                    cid = 0
                    ' Only the segment before the first "|" is parsed, so "12|5" yields cid 12.
                    If s_cid.Split("|").Length > 0 Then
                        ss_cid = s_cid.Split("|")(0)
                        cid = CInt(ss_cid)
                    Else
                        cid = CInt(s_cid)
                    End If
                    r = gRight(cid)
                    Response.Write(r)
                    Response.Flush()
                Case "ReadSuf"
                    suf = Request("Suf")
                    gt = gOType(suf)
                    Response.Write(gt)
                    Response.Flush()
                Case "ReadGeogId"
                    Dim gs As String
                    s_cid = Request("cid")
                    gs = String.Empty
                    geogid = 0
                    ' A cid containing "|" skips the lookup and writes an empty string.
                    If s_cid.IndexOf("|") = -1 Then
                        geogid = CInt(s_cid)
                        gs = gGeog(geogid)
                    End If
                    Response.Write(gs)
                    Response.Flush()

            End Select
            If Not conn Is Nothing Then conn.Close()
            ' Ending the response stops the page from rendering, so the client receives only the
            ' value written above.
            Response.End()
        End If
    End Sub

    Public Function gRight(ByVal cid As Integer) As Byte
        Dim ClsPub As New ClsPub
        Dim ClTo_G_OCN As New ZaltaTro.ClTo_G.Cls_GetRight '权限
        Dim ClTo_G_OCN_sys As New ZaltaTro.ClTo_G.Cls_GetSysPara '权限
        Dim HtmlRight As Byte
        ClTo_G_OCN_sys.SysPara = "gHtmlRight"
        ' A missing or empty gHtmlRight parameter falls back to "0".
        HtmlRight = Byte.Parse(ClsPub.TrimNullEmpty(ClTo_G_OCN_sys.GetSysPara(conn), "0"))
        Dim r_line As Byte = 0
        ClTo_G_OCN.ID = cid
        ClTo_G_OCN.GetRight(conn)
        ' The result is 0 without read rights and 2 with write rights. With read-only rights it is
        ' 1 when gHtmlRight is 1, otherwise 2.
        If ClTo_G_OCN.CanReadFile Then
            If ClTo_G_OCN.CanWrite Then
                r_line = 2
            Else
                If HtmlRight = 1 Then r_line = 1 Else r_line = 2
            End If

        End If
        Return r_line
    End Function

    Public Function gGeog(ByVal cid As Integer) As String
        Dim geogid As String = String.Empty
        Dim dt As New DataTable
        Dim ClsPub As New ClsPub
        Dim ClTo_CTL_OCN As New ZaltaTro.ClTo_G.Cls_GetCatalog
        ClTo_CTL_OCN.CID = cid
        dt = ClTo_CTL_OCN.GetCatalog(conn)
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            geogid = ClsPub.TrimNullEmpty(dt.Rows(0).Item("GEOGID"), "")
            ' Only values starting with "http:", ignoring case and leading spaces, are returned.
            ' Others, such as "https:" values, become empty.
            If Trim(geogid).ToUpper.StartsWith("HTTP:") Then
            Else
                geogid = String.Empty
            End If
        End If
        Return geogid
    End Function

    Public Function gOType(ByVal suf As String) As String
        ' This is a substring test over the joined list, so ".htm" or "png" also match. An empty
        ' suffix gives "_blank" because IndexOf of an empty string is 0.
        If ".html.gif.ico.mht.gd.sep.lst.bat.xml.png.vb.cs.xml.docx".IndexOf(suf.ToLower) > -1 Then
            gOType = "_blank"
        Else
            gOType = "_self"
        End If
    End Function
End Class
