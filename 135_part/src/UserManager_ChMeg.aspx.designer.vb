Partial Public Class UserManager_ChMeg

    '''<summary>
    '''UCName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''</remarks>
    Protected WithEvents UCName As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''Select2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''</remarks>
    Protected WithEvents Select2 As Global.System.Web.UI.HtmlControls.HtmlSelect

    '''<summary>
    '''BDay 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''</remarks>
    Protected WithEvents BDay As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''CheckDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''</remarks>
    Protected WithEvents CheckDate As Global.System.Web.UI.WebControls.CompareValidator

    '''<summary>
    '''YDDH 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''</remarks>
    Protected WithEvents YDDH As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''Email 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''</remarks>
    Protected WithEvents Email As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''BGDH 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''</remarks>
    Protected WithEvents BGDH As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''GZDW 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''</remarks>
    Protected WithEvents GZDW As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''DWDZ 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''</remarks>
    Protected WithEvents DWDZ As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''DWYB 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''</remarks>
    Protected WithEvents DWYB As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''SZBM 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''</remarks>
    Protected WithEvents SZBM As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''DRZW 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''</remarks>
    Protected WithEvents DRZW As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''WorkId 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''</remarks>
    Protected WithEvents WorkId As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''JTDH 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''</remarks>
    Protected WithEvents JTDH As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''JTDZ 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''</remarks>
    Protected WithEvents JTDZ As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''JTYB 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''</remarks>
    Protected WithEvents JTYB As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''Discription 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''</remarks>
    Protected WithEvents Discription As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''Button1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''</remarks>
    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''CID 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''</remarks>
    Protected WithEvents CID As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
