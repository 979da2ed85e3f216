Option Strict On
Option Explicit On


Partial Public Class Property_Card_Mu
    
    '''<summary>
    '''tdPath 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改内容请移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents tdPath As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''Rb_self 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改内容请移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents Rb_self As Global.System.Web.UI.WebControls.RadioButton
    
    '''<summary>
    '''Rb_file 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改内容请移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents Rb_file As Global.System.Web.UI.WebControls.RadioButton
    
    '''<summary>
    '''Rb_Archive 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改内容请移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents Rb_Archive As Global.System.Web.UI.WebControls.RadioButton
    
    '''<summary>
    '''Rb_folder 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改内容请移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents Rb_folder As Global.System.Web.UI.WebControls.RadioButton
    
    '''<summary>
    '''Rb_catelog 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改内容请移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents Rb_catelog As Global.System.Web.UI.WebControls.RadioButton
    
    '''<summary>
    '''tdp2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改内容请移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents tdp2 As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''DefaultSet 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改内容请移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents DefaultSet As Global.System.Web.UI.WebControls.RadioButton
    
    '''<summary>
    '''CustomSet 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改内容请移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents CustomSet As Global.System.Web.UI.WebControls.RadioButton
    
    '''<summary>
    '''Ser0 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改内容请移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents Ser0 As Global.System.Web.UI.WebControls.CheckBox
    
    '''<summary>
    '''Mode40 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改内容请移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents Mode40 As Global.System.Web.UI.WebControls.RadioButton
    
    '''<summary>
    '''Mode21 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改内容请移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents Mode21 As Global.System.Web.UI.WebControls.RadioButton
    
    '''<summary>
    '''Mode31 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改内容请移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents Mode31 As Global.System.Web.UI.WebControls.RadioButton
    
    '''<summary>
    '''Mode32 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改内容请移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents Mode32 As Global.System.Web.UI.WebControls.RadioButton
    
    '''<summary>
    '''Mode35 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改内容请移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents Mode35 As Global.System.Web.UI.WebControls.RadioButton
    
    '''<summary>
    '''CardMu 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改内容请移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents CardMu As Global.System.Web.UI.HtmlControls.HtmlForm
    
End Class
