Option Strict On
Option Explicit On


Partial Public Class ProcessMail_InterNetMail_MailSetUser

    '''<summary>
    '''POPSer 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents POPSer As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''SMTPSer 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents SMTPSer As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''MailAdd 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents MailAdd As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''MailUser 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents MailUser As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''SelectM 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents SelectM As Global.System.Web.UI.HtmlControls.HtmlSelect

    '''<summary>
    '''CheckboxAuto 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CheckboxAuto As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox

    '''<summary>
    '''SetMail 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents SetMail As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ButtonC 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ButtonC As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
