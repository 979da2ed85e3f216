Option Strict On
Option Explicit On


Partial Public Class QKSystem_CheackIn_Tool

    '''<summary>
    '''form1 ¿ØŒþ¡C
    '''</summary>
    '''<remarks>
    '''¦Û°Ê²£¥Íªº®Ø¶°¡C
    '''­×§ï®Ø¶°«e«ŒÆ[ªþªº«ùœöÖÀÖÆ¡C
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
