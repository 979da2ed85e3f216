/*
 * Shows visitors a list of online staff for chat and accepts left messages. On first load it logs
 * in through LoginAnyone and stores ClsPub.OperationUid in a hidden field. Then, by the
 * query-string "type" (XS or JS), it fills the list from the matching group's online members and
 * sets the headings. Button3_Click saves the visitor's subject, content and uploads as a file in a
 * folder chosen by the same "type" value.
 */
using System;
using System.Data;
using System.Text;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;
using static ZaltaTro.ClTo_G;
 public partial class ChatNew_WebServiceEntrance : System.Web.UI.Page
 {
     protected void Page_Load(object sender, EventArgs e)
     {
         // Postbacks, such as the Button3 submit, skip this block, so the list and headings are
         // built only on the first request.
         if (Page.IsPostBack == false)
         { 
             //匿名用户登录
             LoginAnyone v_LoginAnoymouse = new LoginAnyone();
             v_LoginAnoymouse.CheckLogin("", "");
             // ClsPub.OperationUid is read after the CheckLogin call, so the hidden field gets the
             // value as it stands after the anonymous login.
             anyoneid.Value = Convert.ToString(ClsPub.OperationUid);

             string strWSType = Request.QueryString["type"];
             // A missing or unknown type matches neither case, so the list and headings stay
             // unset.
             switch (strWSType)
             {
                 case "XS":
                     ollist.InnerHtml = xsOlList();
                     wstype.InnerText = "在线销售咨询";
                     div_tit.InnerText = "点击选择您要交谈的人员";
                     // The XS case hides div_xs and the JS case hides div_js.
                     div_xs.Style.Add("display", "none");
                    
                     break;
                 case "JS":
                     ollist.InnerHtml = jsOlList();
                     wstype.InnerText = "在线技术支持";
                     div_tit.InnerText = "点击选择您要交谈的人员";
                     div_js.Style.Add("display", "none");
                   
                     break;
             }
         }
     }
     /// <summary>
     /// Fetches the members of group 50044 and renders one li per online member. Each li has the
     /// uid as its id and shows CName and DRZW, and clicking it calls chat_ws_xs.
     /// </summary>
     string xsOlList()
     {
         GARRAVEX.UserConn.UserConn v_c = new GARRAVEX.UserConn.UserConn();
         SqlConnection v_DBconn = new SqlConnection();
         v_DBconn = v_c.GetSqlDBconn();
         Cls_GetGroupMembers v_getGroupMembers = new Cls_GetGroupMembers();
         v_getGroupMembers.GroupUid = 50044;
         v_getGroupMembers.OperationUid = v_c.UserUID;
         v_getGroupMembers.Password = v_c.UserPsw;
         DataTable v_dt = v_getGroupMembers.GetGroupMembers(ref v_DBconn);
         // The rows are already in the DataTable, so the loop below runs after the connection is
         // closed.
         v_DBconn.Close();
         StringBuilder v_sb = new StringBuilder();
         foreach (DataRow v_dr in v_dt.Rows)
         {
             int v_uid = Convert.ToInt32(v_dr["Uid"]);
             string v_CName = Convert.ToString(v_dr["CName"]);
             string v_DRZW = Convert.ToString(v_dr["DRZW"]);
             // Each member costs a separate CheckOnline call, and offline members are left out.
             if (CheckOnline(v_uid))
                v_sb.Append(string.Format(@"<li id=""{0}"" class=""mouseoutli"" onmouseover=""mouseover_li(this)"" onmouseout=""mouseout_li(this)"" onclick=""chat_ws_xs(this)""><img src=""../Control/UserTree/images/Author_OK16.gif""  class=""img_logo"" ><b>{1}</b>－－{2}</li>",
                                            v_uid,
                                            v_CName,
                                            v_DRZW));
         }
         // An empty builder means no member passed the online check, including an empty group, so
         // a single "no one online" item is returned instead.
         if (v_sb.ToString() == string.Empty)
         {
             v_sb.Append("<li>抱歉，暂时没有在线人员！</li>");
         }
         return v_sb.ToString();
     }
     /// <summary>
     /// Same steps as xsOlList, but for group 50043, and the items call chat_ws_js on click.
     /// </summary>
     string jsOlList()
     {
         GARRAVEX.UserConn.UserConn v_c = new GARRAVEX.UserConn.UserConn();
         SqlConnection v_DBconn = new SqlConnection();
         v_DBconn = v_c.GetSqlDBconn();
         Cls_GetGroupMembers v_getGroupMembers = new Cls_GetGroupMembers();
         v_getGroupMembers.GroupUid = 50043;
         v_getGroupMembers.OperationUid = v_c.UserUID;
         v_getGroupMembers.Password = v_c.UserPsw;
         DataTable v_dt = v_getGroupMembers.GetGroupMembers(ref v_DBconn);
         v_DBconn.Close();
         StringBuilder v_sb = new StringBuilder();
         foreach (DataRow v_dr in v_dt.Rows)
         {
             int v_uid = Convert.ToInt32(v_dr["Uid"]);
             string v_CName = Convert.ToString(v_dr["CName"]);
             string v_DRZW = Convert.ToString(v_dr["DRZW"]);
             if (CheckOnline(v_uid))
                 v_sb.Append(string.Format(@"<li id=""{0}"" class=""mouseoutli"" onmouseover=""mouseover_li(this)"" onmouseout=""mouseout_li(this)"" onclick=""chat_ws_js(this)""><img src=""../Control/UserTree/images/Author_OK16.gif""  class=""img_logo"" ><b>{1}</b>－－{2}</li>",
                                             v_uid,
                                             v_CName,
                                             v_DRZW));
         }
         if (v_sb.ToString() == string.Empty)
         {
             v_sb.Append("<li>抱歉，暂时没有在线人员！</li>");
         }
         return v_sb.ToString();
     }
     /// <summary>
     /// Puts the uid into a LoginUser and returns LoginInfo.OnlineStatus for it.
     /// </summary>
     public bool CheckOnline(int uid)
     {
         LoginUser v_LoginUser = new LoginUser();
         LoginInfo v_LoginInfo = new LoginInfo();
         v_LoginUser.Uid = uid;
         return v_LoginInfo.OnlineStatus(v_LoginUser);
     }

     protected void Button3_Click(object sender, EventArgs e)
     {
         string strWSType = Request.QueryString["type"];
         // XS maps to folder 1279 and JS to 1280. Any other type leaves the folder at 0.
         long toFolderId = 0;
         switch (strWSType)
         {
             case "XS":
                 toFolderId = 1279;
                 break;
             case "JS":
                 toFolderId = 1280;
                 break;
         }
         GARRAVEX.UserConn.UserConn v_c = new GARRAVEX.UserConn.UserConn();
         AddFile v_AddFile = new AddFile();
         v_AddFile.ToFolderID = toFolderId;
         // The subject is checked before the content. Either being blank registers an alert script
         // and returns without writing a file.
         if (Request["TextBoxSubject"].Trim() == string.Empty)
         {
             ClientScript.RegisterStartupScript(this.GetType(), "", "<script>alert('请填写主题！');</script>");
             return;
         }
         v_AddFile.Subject = Request["TextBoxSubject"];
         v_AddFile.Author = "来访者";
         // Description records the client's IP address, and Author is a fixed visitor label.
         v_AddFile.Description = Request.UserHostAddress;
         if (Request["TextBoxContent"].Trim() == string.Empty)
         {
             ClientScript.RegisterStartupScript(this.GetType(), "", "<script>alert('您的留言为空，请填写您的留言，谢谢合作！');</script>");
             return;
         }
         // The content is saved with an .htm extension together with any uploaded files. Then a
         // success alert is shown and the window closes.
         v_AddFile.WriteFile(Request["TextBoxContent"], ".htm", Request.Files);
         Response.Write("<script>alert('留言成功！');window.close();</script>");
     }
}
