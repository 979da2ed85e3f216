/*
 * Shows, adds or edits a chat room's UI style (font, size, colours, italic and underline flags),
 * picking the mode from the action query value and the room from r. On first load, Page_Load
 * clears the edit form for add. For upd it loads the stored style through
 * RoomStyleOperate.GetRoomStyle into both the visible cells and the hidden inputs. For show it
 * renders a read-only view. On postback, Button1_ServerClick1 reads the hidden inputs and the name
 * box to add a style, and Button2_ServerClick deletes the room's style. Both handlers end by
 * writing a script that sends the browser to the show view.
 */
using System;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using Chat.ChatNew;

/// <summary>
/// Implements IRequiresSessionState so the page runs with session state, though the code shown
/// reads only the query string and form.
/// </summary>
public class ChatNew_roomstyle : System.Web.UI.Page, IRequiresSessionState
{
    /// <summary>
    /// Hold the six style values in a fixed order: font name, size, font colour, italic flag,
    /// underline flag, background colour; Button1_ServerClick1 reads them back by these names.
    /// </summary>
    protected HtmlInputHidden hid0;
    protected HtmlInputHidden hid1;
    protected HtmlInputHidden hid2;
    protected HtmlInputHidden hid3;
    protected HtmlInputHidden hid4;
    protected HtmlInputHidden hid5;
    /// <summary>
    /// The cells ending in _s belong to the read-only TAB_show table, while the same names without
    /// the suffix sit in the TAB_upd_add edit form.
    /// </summary>
    protected HtmlTableCell stylename_s;
    protected HtmlTableCell select0_s;
    protected HtmlTableCell select1_s;
    protected HtmlTableCell select2_s;
    protected HtmlTableCell select3_s;
    protected HtmlTableCell select4_s;
    protected HtmlTableCell select5_s;
    protected HtmlInputButton but_add;
    protected HtmlInputButton Button3;
    protected HtmlInputButton Button2;
    protected HtmlTable TAB_show;
    protected HtmlInputText stylename;
    protected HtmlTableCell select0;
    protected HtmlTableCell select1;
    protected HtmlTableCell select2;
    protected HtmlTableCell select3;
    protected HtmlTableCell select4;
    protected HtmlTableCell select5;
    protected HtmlInputButton Button1;
    protected HtmlTable TAB_upd_add;
    protected HtmlForm form1;

    /// <summary>
    /// Room id parsed from r on each request; the branches and handlers below parse r again into
    /// locals of the same name.
    /// </summary>
    public int mid;
    
    protected void Page_Load(object sender, System.EventArgs e)
    {
        // Convert.ToInt32 turns a missing r into 0 but throws FormatException on a non-numeric
        // one.
        mid =Convert.ToInt32(Request.QueryString["r"]);
        // Only the first request fills the page; postbacks skip this and run the button handlers.
        if (!this.Page.IsPostBack)
        {
            // A missing action makes ToString throw, and a value other than add, upd or show
            // leaves both tables as declared.
            string act = Request.QueryString["action"].ToString();
            if (act == "add")
            {
                // Add mode hides the read-only table and resets every picker cell to the
                // placeholder text meaning "select".
                TAB_show.Style.Add("display", "none");
                stylename.Value = "";
                select0.InnerText = "----------选择----------";

                select1.InnerText = "----------选择----------";

                select2.InnerText = "----------选择----------";
               
                select3.InnerText = "----------选择----------";

                select4.InnerText = "----------选择----------";

                select5.InnerText = "----------选择----------";

            }
            else if (act == "upd")
            {
                TAB_show.Style.Add("display", "none");
                // The style is looked up by both UIStyleId and room id.
                int uiid = Convert.ToInt32(Request.QueryString["UIStyleId"]);
                int mid = Convert.ToInt32(Request.QueryString["r"]);
                MRoomStyleInfo roominfo = new MRoomStyleInfo();
                roominfo.UIStyleID = uiid;
                roominfo.MID = mid;
                RoomStyleOperate roomstyle1 = new RoomStyleOperate();
                // The page reads the loaded style back from the same roominfo object it passed in.
                roomstyle1.GetRoomStyle(roominfo);

                stylename.Value = roominfo.UIStyleName;
                // The font name is HTML-encoded in the style, the value attribute and the text,
                // while size and flags are written as numbers.
                select0.InnerHtml = "<span style=\"FONT: 12px '" + HttpUtility.HtmlEncode(roominfo.FontName) + "'\" value=\"" + HttpUtility.HtmlEncode(roominfo.FontName) + "\">" + HttpUtility.HtmlEncode(roominfo.FontName) + "</span>";

                select1.InnerHtml = "<span style=\"FONT: " + roominfo.FontSize + "px 'Arial'\" value=\"" + roominfo.FontSize + "\">" + roominfo.FontSize + "</span>";

                // Colour cells get the class from Color_css, e.g. "#f00" gives class "n cs fRd3",
                // and a colour outside its table leaves only "n cs ".
                select2.InnerHtml = "<A class=\"n cs " + Color_css(roominfo.FontColor) + "\"><B class=cb></B><SPAN value=\"" + HttpUtility.HtmlEncode(roominfo.FontColor) + "\"></SPAN></A>";
                // A flag of 0 shows 否 (no), and any other value shows 是 (yes).
                select3.InnerHtml = "<SPAN class=\"n\" value=\"" + roominfo.Italic + "\">" + (roominfo.Italic == 0 ? "否" : "是") + "</SPAN>";
                select4.InnerHtml = "<SPAN class=\"n\" value=\"" + roominfo.UderLine + "\">" + (roominfo.UderLine == 0 ? "否" : "是") + "</SPAN>";
                select5.InnerHtml = "<A class=\"n cs " + Color_css(roominfo.BackGroundColor) + "\"><B class=cb></B><SPAN value=\"" + HttpUtility.HtmlEncode(roominfo.BackGroundColor) + "\"></SPAN></A>";

                // Copies the raw values into the hidden inputs so a save posts the loaded style
                // back unless it was changed.
                hid0.Value = roominfo.FontName;
                hid1.Value = Convert.ToString(roominfo.FontSize);
                hid2.Value = roominfo.FontColor;
                hid3.Value = Convert.ToString(roominfo.Italic);
                hid4.Value = Convert.ToString(roominfo.UderLine);
                hid5.Value = roominfo.BackGroundColor;


            }
            else if (act == "show")
            {
                // Show mode hides the edit form and keeps only the read-only table and its
                // buttons.
                TAB_upd_add.Style.Add("display", "none");
                int uiid = Convert.ToInt32(Request.QueryString["UIStyleId"]);
                int mid = Convert.ToInt32(Request.QueryString["r"]);
                MRoomStyleInfo roominfo = new MRoomStyleInfo();
                roominfo.UIStyleID = uiid;
                roominfo.MID = mid;
                RoomStyleOperate roomstyle1 = new RoomStyleOperate();
                roomstyle1.GetRoomStyle(roominfo);

                // A UIStyleID of 0 after the lookup counts as no stored style, so only the add
                // button remains; otherwise the add button is hidden and the style is drawn.
                if (roominfo.UIStyleID == 0)
                {
                    Button2.Style.Add("display", "none");
                    Button3.Style.Add("display", "none");
                }
                else
                {
                    but_add.Style.Add("display", "none");
                    stylename_s.InnerText = roominfo.UIStyleName;

                    select0_s.InnerHtml = "<span style=\"FONT: 12px '" + HttpUtility.HtmlEncode(roominfo.FontName) + "'\" value=\"" + HttpUtility.HtmlEncode(roominfo.FontName) + "\">" + HttpUtility.HtmlEncode(roominfo.FontName) + "</span>";

                    select1_s.InnerHtml = "<span style=\"FONT: " + roominfo.FontSize + "px 'Arial'\" value=\"" + roominfo.FontSize + "\">" + roominfo.FontSize + "</span>";

                    // Unlike the edit form, these cells also show the colour's text label from
                    // Color_name, which is empty for an unlisted colour.
                    select2_s.InnerHtml = "<A class=\"n cs " + Color_css(roominfo.FontColor) + "\"><B class=cb></B><SPAN style=\"background-color:Transparent;color:" + HttpUtility.HtmlEncode(roominfo.FontColor) + ";width:50px;\" value=\"" + HttpUtility.HtmlEncode(roominfo.FontColor) + "\">" + Color_name(roominfo.FontColor) + "</SPAN></A>";

                    select3_s.InnerHtml = "<SPAN class=\"n\" value=\"" + roominfo.Italic + "\">" + (roominfo.Italic == 0 ? "否" : "是") + "</SPAN>";
                    select4_s.InnerHtml = "<SPAN class=\"n\" value=\"" + roominfo.UderLine + "\">" + (roominfo.UderLine == 0 ? "否" : "是") + "</SPAN>";
                    select5_s.InnerHtml = "<A class=\"n cs " + Color_css(roominfo.BackGroundColor) + "\"><B class=cb></B><SPAN style=\"background-color:Transparent;color:" + HttpUtility.HtmlEncode(roominfo.BackGroundColor) + ";width:50px;\" value=\"" + HttpUtility.HtmlEncode(roominfo.BackGroundColor) + "\">" + Color_name(roominfo.BackGroundColor) + "</SPAN></A>";
                }
            }


        }
    }
    /// <summary>
    /// Maps a colour string to a CSS class by exact, case-sensitive match on sixteen hex values.
    /// "#F00", "#ff0000", null or any other value fall through and return an empty string.
    /// </summary>
    private string Color_css(string color)
    {
        string csscolor = "";
        switch (color)
        {
            case "#800":
                csscolor = "fRd1";
                break;
            case "#800080":
                csscolor = "fRd2";
                break;
            case "#f00":
                csscolor = "fRd3";
                break;
            case "#f0f":
                csscolor = "fRd4";
                break;
            case "#000080":
                csscolor = "fBu1";
                break;
            case "#00f":
                csscolor = "fBu2";
                break;
            case "#0ff":
                csscolor = "fBu3";
                break;
            case "#008080":
                csscolor = "fGn1";
                break;
            case "#008000":
                csscolor = "fGn2";
                break;
            case "#808000":
                csscolor = "fGn3";
                break;
            case "#0f0":
                csscolor = "fGn4";
                break;
            case "#fc0":
                csscolor = "fYl1";
                break;
            case "#000":
                csscolor = "fBk1";
                break;
            case "#808080":
                csscolor = "fBk2";
                break;
            case "#c0c0c0":
                csscolor = "fBk3";
                break;
            case "#fff":
                csscolor = "fWt0";
                break;

        }
        return csscolor;
    }
    /// <summary>
    /// Uses the same sixteen keys as Color_css but returns a Chinese display name, e.g. "#00f"
    /// gives 蓝色; any other value returns an empty string.
    /// </summary>
    private string Color_name(string color)
    {
        string colorname = "";
        switch (color)
        {
            case "#800":
                colorname = "暗红色";
                break;
            case "#800080":
                colorname = "紫色";
                break;
            case "#f00":
                colorname = "红色";
                break;
            case "#f0f":
                colorname = "鲜粉色";
                break;
            case "#000080":
                colorname = "深蓝色";
                break;
            case "#00f":
                colorname = "蓝色";
                break;
            case "#0ff":
                colorname = "湖蓝色";
                break;
            case "#008080":
                colorname = "蓝绿色";
                break;
            case "#008000":
                colorname = "绿色";
                break;
            case "#808000":
                colorname = "橄榄色";
                break;
            case "#0f0":
                colorname = "浅绿色";
                break;
            case "#fc0":
                colorname = "橙黄色";
                break;
            case "#000":
                colorname = "黑色";
                break;
            case "#808080":
                colorname = "灰色";
                break;
            case "#c0c0c0":
                colorname = "银色";
                break;
            case "#fff":
                colorname = "白色";
                break;

        }
        return colorname;
    }
    /// <summary>
    /// Handles saving the form as a new style for the room in r.
    /// </summary>
    protected void Button1_ServerClick1(object sender, System.EventArgs e)
    {
        int mid = Convert.ToInt32(Request.QueryString["r"]);
        // Rejects the post if any of the seven fields arrives empty, alerting and pointing the
        // browser back at the add form.
        if (Request.Form["hid0"] == "" || Request.Form["hid1"] == "" || Request.Form["hid2"] == "" || Request.Form["hid3"] == "" || Request.Form["hid4"] == "" || Request.Form["hid5"] == "" || Request.Form["stylename"] == "")
        {
            Response.Write("<script>alert('请检查必填项的录入完整性！');window.location = \"roomstyle_view.aspx?action=add&r="+mid+"& + Math.random()\"</script>");
            return;
        }
        string fontname = Request.Form["hid0"].ToString();
        // Size and flags go through Convert.ToInt16, which throws on non-numeric text or values
        // outside -32768 to 32767.
        short fontsize = Convert.ToInt16(Request.Form["hid1"]);
        string fontcolor = Request.Form["hid2"].ToString();
        short italic = Convert.ToInt16(Request.Form["hid3"]);
        short uderline = Convert.ToInt16(Request.Form["hid4"]);
        string bgcolor = Request.Form["hid5"].ToString();
        string styleName = Request.Form["stylename"].ToString();
        // UIStyleID is left unset; only the submitted values and the room id go to RoomStyleAdd.
        Chat.ChatNew.MRoomStyleInfo roominfo = new Chat.ChatNew.MRoomStyleInfo();
        roominfo.UIStyleName = styleName;
        roominfo.FontName = fontname;
        roominfo.FontSize = fontsize;
        roominfo.FontColor = fontcolor;
        roominfo.Italic = italic;
        roominfo.UderLine = uderline;
        roominfo.BackGroundColor = bgcolor;
        roominfo.MID = mid;
        Chat.ChatNew.RoomStyleOperate roomstyle = new Chat.ChatNew.RoomStyleOperate();
        roomstyle.RoomStyleAdd(roominfo);
        // The redirect is done by client script written into the response, not by
        // Response.Redirect, so the rest of the page still renders.
        Response.Write("<script>window.location = \"roomstyle_view.aspx?action=show&r=" + mid + "& + Math.random()\"</script>");
        
    }

    /// <summary>
    /// Deletes by room only: roominfo carries just MID, so RoomStyleDel receives no style id.
    /// </summary>
    protected void Button2_ServerClick(object sender, System.EventArgs e)
    {
        int mid = Convert.ToInt32(Request.QueryString["r"]);
        Chat.ChatNew.MRoomStyleInfo roominfo = new Chat.ChatNew.MRoomStyleInfo();
        roominfo.MID = mid;
        Chat.ChatNew.RoomStyleOperate roomstyle = new Chat.ChatNew.RoomStyleOperate();
        roomstyle.RoomStyleDel(roominfo);
        // Sends the browser back to the show view, which offers the add button again when the
        // lookup finds no style.
        Response.Write("<script>window.location = \"roomstyle_view.aspx?action=show&r=" + mid + "& + Math.random()\"</script>");
    }


}
