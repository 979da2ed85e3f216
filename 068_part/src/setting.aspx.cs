/*
 * Edits the lists in sort.xml through client-side Ajax calls: the page registers itself on load,
 * and three Ajax methods update, add or remove a child of the /sort/{nodename}s element. Each call
 * loads the file, changes one node and saves the file again. The file on disk is the only state
 * the methods share, and nothing is kept between calls.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Xml;


/// <summary>
///ASP.twinfomanagement_setting_aspx 的摘要说明
/// </summary>
public class TWInfoManagement_Setting: System.Web.UI.Page
{
    protected TWInfoManagement_TopControl TopControl1;
    protected TWInfoManagement_EMailSet EMailSet1;
    protected TWInfoManagement_BottomControl BottomControl1;
    protected System.Web.UI.HtmlControls.HtmlForm form1;

    protected System.Web.Profile.DefaultProfile Profile
    {
        get
        {
            return ((System.Web.Profile.DefaultProfile)(this.Context.Profile));
        }
    }

    protected ASP.global_asax ApplicationInstance
    {
        get
        {
            return ((ASP.global_asax)(this.Context.ApplicationInstance));
        }
    }

    public string p;

    protected void Page_Load(object sender, System.EventArgs e)
    {
        // Registers the page type with the Ajax library so that the methods marked with AjaxMethod
        // can be called from client script.
        Ajax.Utility.RegisterTypeForAjax(typeof(TWInfoManagement_Setting));
    }
	[Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)]
    public void singleUpdOK(int index, string Nvalue, string nodename)
    {
        // VerifyNCName throws XmlException unless the name is a valid NCName, so the path holds
        // only a plain element name; for "item" it becomes /sort/items.
        nodename = XmlConvert.VerifyNCName(nodename);
		XmlDocument doc = new XmlDocument();
		string url = Server.MapPath("~/TWInfoManagement/sort.xml");
        doc.Load(url);
        // If no element matches, SelectSingleNode returns null and ChildNodes throws; index counts
        // every child node, not only elements.
        XmlNodeList list = doc.SelectSingleNode("/sort/"+nodename+"s").ChildNodes;
        list[index].InnerText = Nvalue;
        doc.Save(url);
    }

	[Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)]
    public void singleAddOK(string Nvalue,string nodename)
    {
        nodename = XmlConvert.VerifyNCName(nodename);
		XmlDocument doc = new XmlDocument();
		string url = Server.MapPath("~/TWInfoManagement/sort.xml");
        doc.Load(url);
        XmlNode root = doc.SelectSingleNode("/sort/"+nodename+"s");
        XmlElement nodetoadd = doc.CreateElement(nodename);
        nodetoadd.InnerText=Nvalue;

        // AppendChild moves a node that is already in the tree, so the new element appears once,
        // as the last child.
        root.InsertAfter(nodetoadd,root.LastChild);
        root.AppendChild(nodetoadd);
        doc.Save(url);
		}

		[Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)]
    public void singleDelOK(int index,string nodename)
    {
        nodename = XmlConvert.VerifyNCName(nodename);
		XmlDocument doc = new XmlDocument();
		string url = Server.MapPath("~/TWInfoManagement/sort.xml");
        doc.Load(url);
        XmlNode root = doc.SelectSingleNode("/sort/"+nodename+"s");
        XmlNodeList list = doc.SelectSingleNode("/sort/"+nodename+"s").ChildNodes;
        XmlNode node = list[index];
        root.RemoveChild(node);
        doc.Save(url);
	}
}
