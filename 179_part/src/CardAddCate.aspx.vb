Imports System.Data

Partial Class BankCard_CardAddCate
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Runs only on the first request; it reads the entry named by the CID query value and sets up
    ''' the form from that entry's Suffix.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        If Page.IsPostBack Then Exit Sub
        Dim AC_File As New GARRAVEXLibrary.GARRAVEX_File
        Dim ULrstFiles As DataTable = AC_File.P_GetCatalog(Request.QueryString("CID"))
        ' Expects P_GetCatalog to return at least one row for CID.
        Me.Subject.Text = ULrstFiles.Rows(0).Item("Subject")
        ' The type a new child would get is compared here; for example, a parent "#Folder" maps to
        ' "#Archive", so DH and Ctag stay visible only under a folder.
        If Me.GetSuffix(ULrstFiles.Rows(0).Item("Suffix")).ToLower <> "#Archive".ToLower Then
            Me.DH.Visible = False
            Me.Ctag.Visible = False
        End If
        'Radio1 Category 分类，Radio2 Folder 文件夹
        Select Case ULrstFiles.Rows(0).Item("Suffix").ToString.ToLower
            Case "#OrgCategory".ToLower
                Me.Folder.Disabled = True
                Me.Archive.Disabled = True
                Me.Radio3.Checked = True
            Case "#Category".ToLower
                Me.Archive.Disabled = True
                Me.Radio1.Checked = True
            Case "#Folder".ToLower
                Me.Category.Disabled = True
                Me.Folder.Disabled = False
                Me.Radio2.Checked = True
                Me.Radio5.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' Builds the new entry under CID: the name comes from Text1 and the suffix from the request's
    ''' "type" value.
    ''' </summary>
    Private Sub Button1_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ServerClick
        '添加分类
        If Me.Text1.Value <> "" Then
            Dim AC_File As New GARRAVEXLibrary.GARRAVEX_File
            Dim ULrstFiles As DataTable = AC_File.P_GetCatalog(Request.QueryString("CID"))
            Dim acCat As New GARRAVEX.Catalog.AddCategory()
            acCat.AC_ToID = Request.QueryString("CID")
            acCat.AC_Subject = Me.Text1.Value
            acCat.AC_Suffix = Request("type")
            acCat.AC_Tag = String.Empty
            ' The archive number and tag are set only when the child type is "#Archive"; the tag
            ' is "SH" when Radio4 is checked and empty otherwise.
            If Me.GetSuffix(ULrstFiles.Rows(0).Item("Suffix")).ToLower = "#Archive".ToLower Then
                acCat.AC_ArchiveNo = Me.Text2.Value
                acCat.AC_Tag = IIf(Me.Radio4.Checked = True, "SH", "")
            End If
            acCat.AC_QZH = String.Empty
            Dim RstID As Long = acCat.AC_AddCategory
            ' Hands the new ID back to the opening dialog through returnValue and closes the
            ' window; Response.End stops any further page output.
            Response.Write("<Script>window.returnValue=" & RstID & ";window.close()</Script>")
            Response.End()
        Else
            Response.Write("<Script>alert('请输入文件夹名称!');</Script>")
        End If

    End Sub
    ''' <summary>
    ''' Case-insensitively maps a suffix to the next level down: #OrgCategory to #Category,
    ''' #Category to #Folder, and #Folder to #Archive. Any other value gives "#error".
    ''' </summary>
    Public Function GetSuffix(ByVal Psuffix As String) As String
        Select Case Psuffix.ToLower
            Case "#OrgCategory".ToLower
                GetSuffix = "#Category"
            Case "#Category".ToLower
                GetSuffix = "#Folder"
            Case "#Folder".ToLower
                GetSuffix = "#Archive"
            Case Else
                GetSuffix = "#error"
        End Select
    End Function
End Class
