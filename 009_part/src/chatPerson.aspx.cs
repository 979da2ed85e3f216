/*
 * Builds a one-to-one chat page and accepts messages posted from it. On load it reads the room id
 * "r" and the target "t" from the query string, then shows the room name and the target's name,
 * trims the editor toolbar and applies the room's stored text style to the chat area. The
 * Ajax-registered postGenMsg takes a posted message and strips any "ws-" prefix from the sender or
 * target. It drops the message unless the sender is the current user; otherwise it stores a
 * record, writes the content under that record's id and pushes the text to online clients.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Web.SessionState;

public partial class ChatNew_chatPerson : System.Web.UI.Page
{
    protected void Page_Load(object sender, System.EventArgs e)
    {
        // Registering this page type is what lets client script call the AjaxMethod postGenMsg
        // below.
        Ajax.Utility.RegisterTypeForAjax(typeof(ChatNew_chatPerson));

        Chat.ChatNew.MRoomInfo roomInfo = new Chat.ChatNew.MRoomInfo();
        // The same "r" value is parsed again as a long for the style lookup further down.
        roomInfo.MID = System.Convert.ToInt32(Request.QueryString["r"]);

        Chat.ChatNew.RoomOperate roomOperate = new Chat.ChatNew.RoomOperate();
        roomOperate.GetRoomInfo(roomInfo);

        RoomName.InnerHtml = roomInfo.MName;

        // Fixes the editor height and hides the layout and clipboard buttons, leaving a smaller
        // toolbar.
        EditControl1.ControlHeight = 141;
        EditControl1.Button_Indent = false;
        EditControl1.Button_Outdent = false;
        EditControl1.Button_Justifycenter = false;
        EditControl1.Button_Justifyleft = false;
        EditControl1.Button_Justifyright = false;
        EditControl1.Button_setMode = false;
        EditControl1.Button_Insertorderedlist = false;
        EditControl1.Button_Insertunorderedlist = false;
        EditControl1.Button_Usualphrase = false;
        EditControl1.Button_Copy = false;
        EditControl1.Button_Cut = false;
        EditControl1.Button_Paste = false;

        //对target进行操作
        string targetUID = Request.QueryString["t"];

        // A target such as "ws-12" splits into "ws" and "12", and only "12" is kept as the numeric
        // user id.
        if (targetUID.StartsWith("ws-"))
        {
            string[] wstgList = targetUID.Split('-');
            targetUID = wstgList[1];
        }

        int tgUID = System.Convert.ToInt32(targetUID);

        TargetName.InnerText = GetUCName(tgUID);

        //对聊天内容区样式进行处理
        Chat.ChatNew.MRoomStyleInfo styleInfo = new Chat.ChatNew.MRoomStyleInfo();
        styleInfo.MID = System.Convert.ToInt64(Request.QueryString["r"].ToString());

        Chat.ChatNew.RoomStyleOperate styleOperate = new Chat.ChatNew.RoomStyleOperate();
        bool hasStyle = styleOperate.GetRoomStyle(styleInfo);

        // When the room has no stored style, no inline style is added and the page's default look
        // stays.
        if (hasStyle)
        {
            string fontname = styleInfo.FontName;
            string fontsize = System.Convert.ToString(styleInfo.FontSize) + "px";
            string fontcolor = styleInfo.FontColor;
            // A zero flag yields an empty string, so "font-style" and "text-decoration" are still
            // added but with empty values.
            string italic = styleInfo.Italic == 0 ? "" : "italic";
            string uline = styleInfo.UderLine == 0 ? "" : "underline";
            string backcolor = styleInfo.BackGroundColor;

            chatbuffer_ps.Style.Add("font-family", fontname);
            chatbuffer_ps.Style.Add("font-size", fontsize);
            chatbuffer_ps.Style.Add("color", fontcolor);
            chatbuffer_ps.Style.Add("font-style", italic);
            chatbuffer_ps.Style.Add("text-decoration", uline);
            chatbuffer_ps.Style.Add("background-color", backcolor);

            chatpane_ps.Style.Add("background-color", backcolor);
        }
    }

    private string GetUCName(int uid)
    {
        GARRAVEX.UserConn.UserFunction op = new GARRAVEX.UserConn.UserFunction();
        return op.CTo_CName(uid);
    }

    [Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)]
    public void postGenMsg(string mid, string rname, string target, string sender, string text)
    {
        string tmptext = System.Web.HttpUtility.UrlDecode(text);
        string curname = System.Web.HttpUtility.UrlDecode(rname);
        string senderuid = string.Empty;
        string targetuid = string.Empty;

        // The sender is checked first, so if both carry "ws-" only the sender's prefix is
        // stripped.
        if (sender.StartsWith("ws-"))
        {
            string[] wsList = sender.Split('-');
            senderuid = wsList[1];
            targetuid = target;
        }
        else if (target.StartsWith("ws-"))
        {
            string[] wsList = target.Split('-');
            targetuid = wsList[1];
            senderuid = sender;
        }
        else
        {
            senderuid = sender;
            targetuid = target;
        }

        // Returns silently, writing and pushing nothing, when the posted sender id differs from
        // ClsPub.curUID.
        if (System.Convert.ToInt32(senderuid) != ClsPub.curUID) return;

        //1.往聊天记录表里写记录

        Chat.ChatNew.MRecordInfo tmpinfo = new Chat.ChatNew.MRecordInfo();

        tmpinfo.MID = System.Convert.ToInt32(mid);
        tmpinfo.MName = curname;
        tmpinfo.SenderUID = System.Convert.ToInt32(senderuid);
        tmpinfo.TargetUID = System.Convert.ToInt32(targetuid);

        Chat.ChatNew.RoomRecordOperate rrt = new Chat.ChatNew.RoomRecordOperate();
        rrt.RecordAdd(tmpinfo);

        // CRID and CreateDate are read only after RecordAdd has run on the same object. They key
        // the content write and date the pushed message, which gets the original target and sender
        // strings with any "ws-" prefix kept.
        long contentid = tmpinfo.CRID;
        string cdate = tmpinfo.CreateDate;

        //2.写聊天内容,记录文档


            Chat.ChatNew.ChatUtility.WriteContent("MRecord", contentid, System.Convert.ToInt32(senderuid), tmptext);
  

        //3.把消息推送给在线客户端

  

            Chat.ChatNew.Global.Engine.AddPersonText(mid, target, sender, tmptext, cdate);
 

    }
}
