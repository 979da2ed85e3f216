Partial Public Class File_DateBook
    
    '''<summary>
    '''Name 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Name As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    
    '''<summary>
    '''bumen 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents bumen As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    
    '''<summary>
    '''Time 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Time As Global.System.Web.UI.HtmlControls.HtmlGenericControl
End Class
