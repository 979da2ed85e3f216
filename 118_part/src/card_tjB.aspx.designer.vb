Partial Public Class Property_Card_TJB

    Protected WithEvents txtPath As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents LabSubject As Global.System.Web.UI.WebControls.Label

    Protected WithEvents txtSubject As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents LabAuthor As Global.System.Web.UI.WebControls.Label

    Protected WithEvents txtAuthor As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents LabFileDate As Global.System.Web.UI.WebControls.Label

    Protected WithEvents txtFileDate As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents LabEmergency As Global.System.Web.UI.WebControls.Label

    Protected WithEvents cmdEmergency As Global.System.Web.UI.WebControls.DropDownList

    Protected WithEvents LabTag As Global.System.Web.UI.WebControls.Label

    Protected WithEvents txtTag As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents LabPages As Global.System.Web.UI.WebControls.Label

    Protected WithEvents txtPages As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents LabQuantity As Global.System.Web.UI.WebControls.Label

    Protected WithEvents txtQuantity As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents LabBGQX As Global.System.Web.UI.WebControls.Label

    Protected WithEvents cmdBGQX As Global.System.Web.UI.WebControls.DropDownList

    Protected WithEvents LabQZH As Global.System.Web.UI.WebControls.Label

    Protected WithEvents cmdQZH As Global.System.Web.UI.WebControls.DropDownList

    Protected WithEvents LabArchiveNO As Global.System.Web.UI.WebControls.Label

    Protected WithEvents txtArchiveNO As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents TRlabarchiveno As Global.System.Web.UI.HtmlControls.HtmlTableRow

    Protected WithEvents LabGeogID As Global.System.Web.UI.WebControls.Label

    Protected WithEvents txtGeogID As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents Ackdt As Global.System.Web.UI.HtmlControls.HtmlAnchor

    Protected WithEvents LabRela As Global.System.Web.UI.WebControls.Label

    Protected WithEvents cmdRela As Global.System.Web.UI.WebControls.DropDownList

    Protected WithEvents LabState As Global.System.Web.UI.WebControls.Label

    Protected WithEvents cmdState As Global.System.Web.UI.WebControls.DropDownList

    Protected WithEvents LabTier_Sequence As Global.System.Web.UI.WebControls.Label

    Protected WithEvents txtTier_Sequence As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents LabMj As Global.System.Web.UI.WebControls.Label

    Protected WithEvents cmdMj As Global.System.Web.UI.WebControls.DropDownList

    Protected WithEvents LabZTC As Global.System.Web.UI.WebControls.Label

    Protected WithEvents txtZTC As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents LabFLH As Global.System.Web.UI.WebControls.Label

    Protected WithEvents txtFLH As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents LabDescription As Global.System.Web.UI.WebControls.Label

    Protected WithEvents txtDescription As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents Ifm_LstGL As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    Protected WithEvents RangeValidator2 As Global.System.Web.UI.WebControls.RangeValidator

    Protected WithEvents RangeValidator3 As Global.System.Web.UI.WebControls.RangeValidator

    Protected WithEvents RequiredFieldValidator1 As Global.System.Web.UI.WebControls.RequiredFieldValidator

    Protected WithEvents FormBZ As Global.System.Web.UI.HtmlControls.HtmlForm

End Class
