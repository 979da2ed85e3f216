Partial Public Class Property_PropertyTest

    '''<summary>
    '''LabName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabName As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Button3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Button3 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Button1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Button2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Button2 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''IFRAME_Img control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents IFRAME_Img As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''LabPath1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabPath1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabPath control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabPath As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabFileNO1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabFileNO1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabFileNO control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabFileNO As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabBiaoSi1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabBiaoSi1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabBiaoSi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabBiaoSi As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabMj1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabMj1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabMj control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabMj As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabEmergency1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabEmergency1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabEmergency control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabEmergency As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabSubject1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabSubject1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabSubject control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabSubject As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabAuthor1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabAuthor1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabAuthor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabAuthor As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabTag1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabTag1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabTag control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabTag As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabFileDate1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabFileDate1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabFileDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabFileDate As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabGDBH control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabGDBH As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''TDGDBH control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TDGDBH As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''LabBGQX1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabBGQX1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabBGQX control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabBGQX As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabArchiveNO1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabArchiveNO1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabArchiveNO control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents LabArchiveNO As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''TRAB control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TRAB As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''TDzy control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TDzy As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''AGhzw control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AGhzw As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''TDGhzw control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TDGhzw As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''ATymb control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ATymb As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''TDTymb control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TDTymb As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''AWbxg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AWbxg As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''TDWbxg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TDWbxg As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''TRtitleSx control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TRtitleSx As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''TDtitleSx control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TDtitleSx As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''TDnavSx control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TDnavSx As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''TDsxmain control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TDsxmain As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''TabSx control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TabSx As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''TRtitleOt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TRtitleOt As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''TDtitleOt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TDtitleOt As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''TDotmain control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TDotmain As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''TabOt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TabOt As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''TDmain control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TDmain As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''TDdv control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TDdv As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''TableBZ control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TableBZ As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''TDOf control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TDOf As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''Aotch control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Aotch As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''TDoftao control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TDoftao As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''TableOF control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TableOF As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''Profile property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property
End Class
