Partial Public Class HtmlEdit_EditControl

    '''<summary>
    '''CutButton 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要修改 Editcontrol.ascx.designer.vb 中相应的内容。
    '''</remarks>
    Protected WithEvents CutButton As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''CopyButton 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要修改 Editcontrol.ascx.designer.vb 中相应的内容。
    '''</remarks>
    Protected WithEvents CopyButton As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''PasteButton 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要修改 Editcontrol.ascx.designer.vb 中相应的内容。
    '''</remarks>
    Protected WithEvents PasteButton As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''BlodButton 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要修改 Editcontrol.ascx.designer.vb 中相应的内容。
    '''</remarks>
    Protected WithEvents BlodButton As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''ItalicButton 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要修改 Editcontrol.ascx.designer.vb 中相应的内容。
    '''</remarks>
    Protected WithEvents ItalicButton As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''UnderlineButton 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要修改 Editcontrol.ascx.designer.vb 中相应的内容。
    '''</remarks>
    Protected WithEvents UnderlineButton As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''FontsizeButton 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要修改 Editcontrol.ascx.designer.vb 中相应的内容。
    '''</remarks>
    Protected WithEvents FontsizeButton As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''ForeColorButton 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要修改 Editcontrol.ascx.designer.vb 中相应的内容。
    '''</remarks>
    Protected WithEvents ForeColorButton As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''FontfaceButton 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要修改 Editcontrol.ascx.designer.vb 中相应的内容。
    '''</remarks>
    Protected WithEvents FontfaceButton As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''JustifyleftButton 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要修改 Editcontrol.ascx.designer.vb 中相应的内容。
    '''</remarks>
    Protected WithEvents JustifyleftButton As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''JustifycenterButton 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要修改 Editcontrol.ascx.designer.vb 中相应的内容。
    '''</remarks>
    Protected WithEvents JustifycenterButton As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''JustifyrightButton 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要修改 Editcontrol.ascx.designer.vb 中相应的内容。
    '''</remarks>
    Protected WithEvents JustifyrightButton As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''InsertorderedlistButton 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要修改 Editcontrol.ascx.designer.vb 中相应的内容。
    '''</remarks>
    Protected WithEvents InsertorderedlistButton As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''InsertunorderedlistButton 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要修改 Editcontrol.ascx.designer.vb 中相应的内容。
    '''</remarks>
    Protected WithEvents InsertunorderedlistButton As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''OutdentButton 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要修改 Editcontrol.ascx.designer.vb 中相应的内容。
    '''</remarks>
    Protected WithEvents OutdentButton As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''IndentButton 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要修改 Editcontrol.ascx.designer.vb 中相应的内容。
    '''</remarks>
    Protected WithEvents IndentButton As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''createImgButton 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要修改 Editcontrol.ascx.designer.vb 中相应的内容。
    '''</remarks>
    Protected WithEvents createImgButton As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''PortraitButton 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要修改 Editcontrol.ascx.designer.vb 中相应的内容。
    '''</remarks>
    Protected WithEvents PortraitButton As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''UsualphraseButton 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要修改 Editcontrol.ascx.designer.vb 中相应的内容。
    '''</remarks>
    Protected WithEvents UsualphraseButton As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''setModeButton 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要修改 Editcontrol.ascx.designer.vb 中相应的内容。
    '''</remarks>
    Protected WithEvents setModeButton As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''DrawButton 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要修改 Editcontrol.ascx.designer.vb 中相应的内容。
    '''</remarks>
    Protected WithEvents DrawButton As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''UsualphraseGrid 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要修改 Editcontrol.ascx.designer.vb 中相应的内容。
    '''</remarks>
    Protected WithEvents UsualphraseGrid As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''content 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要修改 Editcontrol.ascx.designer.vb 中相应的内容。
    '''</remarks>
    Protected WithEvents content As Global.System.Web.UI.HtmlControls.HtmlTextArea
End Class
