Partial Public Class ProcessMail_MailStart

    '''<summary>
    '''SuffixPhoto 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，請從設計工具欄位宣告檔案移動到程式碼後置檔。
    '''</remarks>
    Protected WithEvents SuffixPhoto As Global.System.Web.UI.WebControls.Image

    '''<summary>
    '''Subject 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，請從設計工具欄位宣告檔案移動到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Subject As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Author 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，請從設計工具欄位宣告檔案移動到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Author As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Tag 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，請從設計工具欄位宣告檔案移動到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Tag As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''MJId 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，請從設計工具欄位宣告檔案移動到程式碼後置檔。
    '''</remarks>
    Protected WithEvents MJId As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Emy 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，請從設計工具欄位宣告檔案移動到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Emy As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''SMS 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，請從設計工具欄位宣告檔案移動到程式碼後置檔。
    '''</remarks>
    Protected WithEvents SMS As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''FileDate 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，請從設計工具欄位宣告檔案移動到程式碼後置檔。
    '''</remarks>
    Protected WithEvents FileDate As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''File_Ext 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，請從設計工具欄位宣告檔案移動到程式碼後置檔。
    '''</remarks>
    Protected WithEvents File_Ext As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''MailEmy 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，請從設計工具欄位宣告檔案移動到程式碼後置檔。
    '''</remarks>
    Protected WithEvents MailEmy As Global.System.Web.UI.HtmlControls.HtmlSelect

    '''<summary>
    '''Submit 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，請從設計工具欄位宣告檔案移動到程式碼後置檔。
    '''</remarks>
    Protected WithEvents Submit As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''form1 控制项。
    '''</summary>
    '''<remarks>
    '''自动产生的欄位。
    '''修改欄位宣告，請從設計工具欄位宣告檔案移動到程式碼後置檔。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

End Class
