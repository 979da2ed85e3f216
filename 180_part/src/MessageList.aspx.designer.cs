public partial class Chat_MessageList
{
    protected global::System.Web.UI.WebControls.GridView GridView1;
}
