Partial Public Class File_3Hmisaffiche

    '''<summary>
    '''TxtBox 控件。
    '''</summary>
    Protected WithEvents TxtBox As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Subject 控件。
    '''</summary>
    Protected WithEvents Subject As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''Author 控件。
    '''</summary>
    Protected WithEvents Author As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''Tag 控件。
    '''</summary>
    Protected WithEvents Tag As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''FileDate 控件。
    '''</summary>
    Protected WithEvents FileDate As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''MJID 控件。
    '''</summary>
    Protected WithEvents MJID As Global.System.Web.UI.HtmlControls.HtmlSelect

    '''<summary>
    '''Emy 控件。
    '''</summary>
    Protected WithEvents Emy As Global.System.Web.UI.HtmlControls.HtmlSelect

    '''<summary>
    '''Description 控件。
    '''</summary>
    Protected WithEvents Description As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''UPDataFile 控件。
    '''</summary>
    Protected WithEvents UPDataFile As Global.System.Web.UI.HtmlControls.HtmlInputFile

    '''<summary>
    '''SubMit 控件。
    '''</summary>
    Protected WithEvents SubMit As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Closet 控件。
    '''</summary>
    Protected WithEvents Closet As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Form1 控件。
    '''</summary>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

End Class
