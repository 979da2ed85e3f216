Option Strict On
Option Explicit On

Partial Public Class Forum_Attend
    
    '''<summary>
    '''Forum_Head1 控件。
    '''</summary>
    '''<remarks>
    '''自動產生。
    '''修改此欄位會變更為 Forum_Head 類型。
    '''</remarks>
    Protected WithEvents Forum_Head1 As Forum_Head
    
    '''<summary>
    '''Hidden1 控件。
    '''</summary>
    '''<remarks>
    '''自動產生。
    '''修改此欄位會變更為 System.Web.UI.HtmlControls.HtmlInputHidden 類型。
    '''</remarks>
    Protected WithEvents Hidden1 As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    
    '''<summary>
    '''Checkbox1 控件。
    '''</summary>
    '''<remarks>
    '''自動產生。
    '''修改此欄位會變更為 System.Web.UI.HtmlControls.HtmlInputCheckBox 類型。
    '''</remarks>
    Protected WithEvents Checkbox1 As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox
    
    '''<summary>
    '''Text1 控件。
    '''</summary>
    '''<remarks>
    '''自動產生。
    '''修改此欄位會變更為 System.Web.UI.HtmlControls.HtmlInputText 類型。
    '''</remarks>
    Protected WithEvents Text1 As Global.System.Web.UI.HtmlControls.HtmlInputText
    
    '''<summary>
    '''Button 控件。
    '''</summary>
    '''<remarks>
    '''自動產生。
    '''修改此欄位會變更為 System.Web.UI.HtmlControls.HtmlInputButton 類型。
    '''</remarks>
    Protected WithEvents Button As Global.System.Web.UI.HtmlControls.HtmlInputButton
    
    '''<summary>
    '''Forum_Foot1 控件。
    '''</summary>
    '''<remarks>
    '''自動產生。
    '''修改此欄位會變更為 Forum_Foot 類型。
    '''</remarks>
    Protected WithEvents Forum_Foot1 As Forum_Foot
    
    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自動產生。
    '''修改此欄位會變更為 System.Web.UI.HtmlControls.HtmlForm 類型。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
