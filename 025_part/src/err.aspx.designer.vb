Partial Public Class errm

    '''<summary>
    '''Button2 控件。
    '''</summary>
    '''<remarks>
    '''自动产生的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Button2 As Global.System.Web.UI.WebControls.Button
End Class
