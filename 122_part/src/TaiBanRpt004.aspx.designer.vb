Option Strict On
Option Explicit On


Partial Public Class TWInfoManagement_Print_TaiBanRpt004
    
    '''<summary>
    '''td01 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents td01 As Global.System.Web.UI.HtmlControls.HtmlTableCell
    
    '''<summary>
    '''td02 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents td02 As Global.System.Web.UI.HtmlControls.HtmlTableCell
    
    '''<summary>
    '''td03 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents td03 As Global.System.Web.UI.HtmlControls.HtmlTableCell
    
    '''<summary>
    '''td04 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents td04 As Global.System.Web.UI.HtmlControls.HtmlTableCell
    
    '''<summary>
    '''td05 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents td05 As Global.System.Web.UI.HtmlControls.HtmlTableCell
    
    '''<summary>
    '''td06 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents td06 As Global.System.Web.UI.HtmlControls.HtmlTableCell
    
    '''<summary>
    '''td07 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents td07 As Global.System.Web.UI.HtmlControls.HtmlTableCell
    
    '''<summary>
    '''td08 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents td08 As Global.System.Web.UI.HtmlControls.HtmlTableCell
    
    '''<summary>
    '''td09 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents td09 As Global.System.Web.UI.HtmlControls.HtmlTableCell
    
    '''<summary>
    '''td10 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents td10 As Global.System.Web.UI.HtmlControls.HtmlTableCell
    
    '''<summary>
    '''td11 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents td11 As Global.System.Web.UI.HtmlControls.HtmlTableCell
    
    '''<summary>
    '''td12 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents td12 As Global.System.Web.UI.HtmlControls.HtmlTableCell
    
    '''<summary>
    '''td13 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents td13 As Global.System.Web.UI.HtmlControls.HtmlTableCell
End Class
