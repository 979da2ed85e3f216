//------------------------------------------------------------------------------
// The fields of the server controls of MisFrame/manage.aspx, as the designer gives them.
//------------------------------------------------------------------------------

public partial class MisFrame_Manage
{
    /// <summary>The outer frameset: the top frame, then the main frameset or the right frame.</summary>
    protected global::System.Web.UI.HtmlControls.HtmlGenericControl parent;

    /// <summary>The top frame (Top.aspx).</summary>
    protected global::System.Web.UI.HtmlControls.HtmlGenericControl htop;

    /// <summary>The main frameset: the tree on the left, the right page.</summary>
    protected global::System.Web.UI.HtmlControls.HtmlGenericControl main;
}
