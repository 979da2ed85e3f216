Partial Public Class ProcessMail_MailToList

    '''<summary>
    '''MailListMore 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents MailListMore As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''AddModel 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents AddModel As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''saveModel 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents saveModel As Global.System.Web.UI.HtmlControls.HtmlAnchor

    '''<summary>
    '''Pm1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Pm1 As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''Pm2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Pm2 As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''Pm3 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Pm3 As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''StopProcess 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents StopProcess As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
