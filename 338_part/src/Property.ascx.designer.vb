Option Strict On
Option Explicit On

Partial Public Class Property_Property
    
    '''<summary>
    '''LabName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents LabName As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''TDdo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TDdo As Global.System.Web.UI.HtmlControls.HtmlTableCell
    
    '''<summary>
    '''TDrd 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TDrd As Global.System.Web.UI.HtmlControls.HtmlTableCell
    
    '''<summary>
    '''TableMessImg 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TableMessImg As Global.System.Web.UI.HtmlControls.HtmlTable
    
    '''<summary>
    '''IFRAME_Img 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents IFRAME_Img As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    
    '''<summary>
    '''TDdv 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TDdv As Global.System.Web.UI.HtmlControls.HtmlTableCell
    
    '''<summary>
    '''LabFileNO 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents LabFileNO As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''LabBiaoSi 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents LabBiaoSi As Global.System.Web.UI.WebControls.Label
    
    '''<summary>
    '''TDGhzw 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TDGhzw As Global.System.Web.UI.HtmlControls.HtmlTableCell
    
    '''<summary>
    '''TDTymb 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TDTymb As Global.System.Web.UI.HtmlControls.HtmlTableCell
    
    '''<summary>
    '''TDWbxg 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TDWbxg As Global.System.Web.UI.HtmlControls.HtmlTableCell
    
    '''<summary>
    '''TDWqwj 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TDWqwj As Global.System.Web.UI.HtmlControls.HtmlTableCell
    
    '''<summary>
    '''txtGDBH 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtGDBH As Global.System.Web.UI.WebControls.TextBox
    
    '''<summary>
    '''TableBZ 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TableBZ As Global.System.Web.UI.HtmlControls.HtmlTable
    
    '''<summary>
    '''TDOf 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TDOf As Global.System.Web.UI.HtmlControls.HtmlTableCell
    
    '''<summary>
    '''Aotch 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Aotch As Global.System.Web.UI.HtmlControls.HtmlAnchor
    
    '''<summary>
    '''TDoftao 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TDoftao As Global.System.Web.UI.HtmlControls.HtmlTableCell
    
    '''<summary>
    '''TableOF 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TableOF As Global.System.Web.UI.HtmlControls.HtmlTable
End Class
