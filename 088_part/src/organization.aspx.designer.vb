Option Strict On
Option Explicit On


Partial Public Class organization

    '''<summary>
    '''Cat_Name 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将声明移动到每页都包含的具体的代码隐藏
    '''文件中。
    '''</remarks>
    Protected WithEvents Cat_Name As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''defaultDesc 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将声明移动到每页都包含的具体的代码隐藏
    '''文件中。
    '''</remarks>
    Protected WithEvents defaultDesc As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''DataList2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将声明移动到每页都包含的具体的代码隐藏
    '''文件中。
    '''</remarks>
    Protected WithEvents DataList2 As Global.System.Web.UI.WebControls.DataList

    '''<summary>
    '''DataList1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将声明移动到每页都包含的具体的代码隐藏
    '''文件中。
    '''</remarks>
    Protected WithEvents DataList1 As Global.System.Web.UI.WebControls.DataList

    '''<summary>
    '''DataList3 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将声明移动到每页都包含的具体的代码隐藏
    '''文件中。
    '''</remarks>
    Protected WithEvents DataList3 As Global.System.Web.UI.WebControls.DataList

    '''<summary>
    '''AddFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将声明移动到每页都包含的具体的代码隐藏
    '''文件中。
    '''</remarks>
    Protected WithEvents AddFlag As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Patch 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将声明移动到每页都包含的具体的代码隐藏
    '''文件中。
    '''</remarks>
    Protected WithEvents Patch As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将声明移动到每页都包含的具体的代码隐藏
    '''文件中。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
