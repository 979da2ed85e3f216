Option Strict On
Option Explicit On


Partial Public Class ProcessMail_InterNetMail_ReadMail

    '''<summary>
    '''LabelSubject È°òË¶ÅÂèÇÁöÑÊéßÂà∂„ÄÇ
    '''</summary>
    '''<remarks>
    '''Ëá™Âä®Áîü‰ª£Á†Å„ÄÇ
    '''</remarks>
    Protected WithEvents LabelSubject As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''FormMail È°òË¶ÅÂèÇÁöÑÊéßÂà∂„ÄÇ
    '''</summary>
    '''<remarks>
    '''Ëá™Âä®Áîü‰ª£Á†Å„ÄÇ
    '''</remarks>
    Protected WithEvents FormMail As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''DateTime È°òË¶ÅÂèÇÁöÑÊéßÂà∂„ÄÇ
    '''</summary>
    '''<remarks>
    '''Ëá™Âä®Áîü‰ª£Á†Å„ÄÇ
    '''</remarks>
    Protected WithEvents DateTime As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LabelText È°òË¶ÅÂèÇÁöÑÊéßÂà∂„ÄÇ
    '''</summary>
    '''<remarks>
    '''Ëá™Âä®Áîü‰ª£Á†Å„ÄÇ
    '''</remarks>
    Protected WithEvents LabelText As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Att È°òË¶ÅÂèÇÁöÑÊéßÂà∂„ÄÇ
    '''</summary>
    '''<remarks>
    '''Ëá™Âä®Áîü‰ª£Á†Å„ÄÇ
    '''</remarks>
    Protected WithEvents Att As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''MailAtt È°òË¶ÅÂèÇÁöÑÊéßÂà∂„ÄÇ
    '''</summary>
    '''<remarks>
    '''Ëá™Âä®Áîü‰ª£Á†Å„ÄÇ
    '''</remarks>
    Protected WithEvents MailAtt As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''form1 È°òË¶ÅÂèÇÁöÑÊéßÂà∂„ÄÇ
    '''</summary>
    '''<remarks>
    '''Ëá™Âä®Áîü‰ª£Á†Å„ÄÇ
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
