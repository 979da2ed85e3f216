/*
 * HTML fragment templates with numbered placeholders, used to build room lists, room tiles, user
 * lists, message blocks, date headers and member rows. Several come in families that share one
 * placeholder layout but differ in CSS class, checkbox or click handler, so a caller picks the
 * variant by picking the constant. Arguments follow placeholder numbers, not their order in the
 * markup: in the txtfmt and declarePernsonChatSet families, {3} and {4} (id and name attributes)
 * come first in the markup but are the last two arguments. Values are put into the markup exactly
 * as given. Literal braces would need doubling for string.Format.
 */
using System.Data.SqlClient;

namespace Chat.ChatNew
{
    /// <summary>
    /// 存放常量
    /// </summary>
    public class ConstConfig
    {
        /// <summary>
        /// HTML格式串
        /// </summary>
        public const string roomlistfmt1 = "<li id={0} class=\"Mname1\"  onmouseover=\"mouseover_li(this)\" onmouseout=\"mouseout_li(this)\" onclick=\"roomclick(this)\" title=\"{2}\"><img src=\"images/room.gif\"  class=\"img_logo\" >{1}</li>";
        /// <summary>
        /// roomlistfmt1 to 3 differ only in class Mname1, Mname2 or Mname3. {0} is the li id, {1}
        /// the visible room name and {2} the tooltip.
        /// </summary>
        public const string roomlistfmt2 = "<li id={0} class=\"Mname2\" onmouseover=\"mouseover_li(this)\" onmouseout=\"mouseout_li(this)\" onclick=\"roomclick(this)\" title=\"{2}\"><img src=\"images/room.gif\"  class=\"img_logo\" >{1}</li>";
        public const string roomlistfmt3 = "<li id={0} class=\"Mname3\" onmouseover=\"mouseover_li(this)\" onmouseout=\"mouseout_li(this)\" onclick=\"roomclick(this)\" title=\"{2}\"><img src=\"images/room.gif\"  class=\"img_logo\" >{1}</li>";
        /// <summary>
        /// {0} is the id, {1} the name, {2} follows the online label and {3} follows the
        /// description label in the tooltip. A click calls roomdivclick.
        /// </summary>
        public const string roomentranfmt = "<div id={0} class=\"roomentran\" onclick=\"roomdivclick(this)\" title=\"描述：{3}\"><div class=\"mlo_div\"></div><div class=\"mn_div\">{1}</div><div class=\"olc_div\"><span>在线：{2}</span></div></div>";
        /// <summary>
        /// {1} is used twice, in the tooltip and in the visible span.
        /// </summary>
        public const string userlistfmt = "<li id={0}  onclick=\"userclick(this)\" title=\"请求与【{1}】交谈\"><span>{1}</span></li>";
        /// <summary>
        /// {0} is shown in brackets, {1} follows on the same line, {2} sits indented 30px below,
        /// {3} is the id and {4} the name attribute. This variant adds a checkbox and calls
        /// click_div_a.
        /// </summary>
        public const string txtfmt = "<div id={3} class=\"clickoutdiv_a\" name={4} onclick=\"click_div_a(this)\"><input type=checkbox />【{0}】{1}<br><div style=\"padding-left:30px;\">{2}</div></div>";
        /// <summary>
        /// Same placeholders as txtfmt, but with no checkbox and with click_div_g as the handler.
        /// </summary>
        public const string txtfmt2 = "<div id={3} class=\"clickoutdiv_g\" name={4} onclick=\"click_div_g(this)\">【{0}】{1}<br><div style=\"padding-left:30px;\">{2}</div></div>";
        /// <summary>
        /// txtfmt3 and txtfmt4 repeat txtfmt and txtfmt2 with the clickondiv classes instead of
        /// clickoutdiv.
        /// </summary>
        public const string txtfmt3 = "<div id={3} class=\"clickondiv_a\" name={4} onclick=\"click_div_a(this)\"><input type=checkbox />【{0}】{1}<br><div style=\"padding-left:30px;\">{2}</div></div>";
        public const string txtfmt4 = "<div id={3} class=\"clickondiv_g\" name={4} onclick=\"click_div_g(this)\">【{0}】{1}<br><div style=\"padding-left:30px;\">{2}</div></div>";
        /// <summary>
        /// Here the order is reversed: {0} is the date text and {1} the id. Both the image and the
        /// label call hide_record.
        /// </summary>
        public const string datetip = "<div id={1} class=\"div_datetip\"><img alt=\"隐藏该日期记录\" class=\"img_logo2\" src=\"images/curtail.gif\" onclick=\"hide_record(this)\"><span title=\"隐藏该日期记录\" style=\"cursor:hand;\" onclick=\"hide_record(this)\">日期：{0}</span></div>";
        /// <summary>
        /// txtfmtHTML and dateHTML keep the same layout but carry no ids, classes or handlers.
        /// </summary>
        public const string txtfmtHTML = "<div>【{0}】{1}<br><div style=\"padding-left:30px;\">{2}</div></div>";
        public const string dateHTML = "<div><b>日期：{0}</b></div>";
        /// <summary>
        /// {0} is the requester, {1} the person asked, {2} trailing text after two non-breaking
        /// spaces, and {3} and {4} the id and name. This variant has a checkbox and uses
        /// click_div_a.
        /// </summary>
        public const string declarePernsonChatSet = "<div id={3} class=\"clickoutdiv_a\" name={4} onclick=\"click_div_a(this)\"><input type=checkbox />【{0}】对【{1}】发起对话请求&nbsp;&nbsp;{2}</div>";
        /// <summary>
        /// Same placeholders without the checkbox, handled by click_div_g.
        /// </summary>
        public const string declarePernsonChatSet2 = "<div id={3} class=\"clickoutdiv_g\" name={4} onclick=\"click_div_g(this)\">【{0}】对【{1}】发起对话请求&nbsp;&nbsp;{2}</div>";
        /// <summary>
        /// Bare version with only {0} to {2} and no attributes.
        /// </summary>
        public const string declarePernsonChatSet3 = "<div>【{0}】对【{1}】发起对话请求&nbsp;&nbsp;{2}</div>";

        /// <summary>
        /// wsjslist and wsxslist differ only in the handler, chat_ws_js or chat_ws_xs. {0} is a
        /// quoted id, {1} is shown bold and {2} follows the dashes.
        /// </summary>
        public const string wsjslist = "<li id=\"{0}\" class=\"mouseoutli\" onmouseover=\"mouseover_li(this)\" onmouseout=\"mouseout_li(this)\" onclick=\"chat_ws_js(this)\"><img src=\"../Control/UserTree/images/Author_OK16.gif\"  class=\"img_logo\" ><b>{1}</b>－－{2}</li>";
        public const string wsxslist = "<li id=\"{0}\" class=\"mouseoutli\" onmouseover=\"mouseover_li(this)\" onmouseout=\"mouseout_li(this)\" onclick=\"chat_ws_xs(this)\"><img src=\"../Control/UserTree/images/Author_OK16.gif\"  class=\"img_logo\" ><b>{1}</b>－－{2}</li>";

        /// <summary>
        /// {0} is the value of both the cb_mail and cb_prompt checkboxes, {1} the name beside the
        /// icon and {2} the grey text.
        /// </summary>
        public const string membersHTML_sf = "<div onmouseover=\"mouseover_li(this)\" onmouseout=\"mouseout_li(this)\"><span><img src=\"../Control/UserTree/images/Author_OK16.gif\" style=\"padding-left:2px;padding-right:5px;\">{1}</span><span style=\"color:#8F8F8F;\">{2}</span><span ><input type=\"checkbox\" name=\"cb_mail\" value=\"{0}\"/></span><span><input type=\"checkbox\" name=\"cb_prompt\" value=\"{0}\"/></span></div>";
        /// <summary>
        /// Same as membersHTML_sf, plus a hidden cb_mb checkbox that also carries {0} and a span
        /// that calls membersonclick.
        /// </summary>
        public const string membersHTML_ot = "<div onmouseover=\"mouseover_li(this)\" onmouseout=\"mouseout_li(this)\"><span onclick=\"membersonclick(this)\" style=\"cursor:hand;\"><input type=\"checkbox\" name=\"cb_mb\" value=\"{0}\" style=\"display:none;\"/><img src=\"../Control/UserTree/images/Author_OK16.gif\" style=\"padding-left:2px;padding-right:5px;\">{1}</span><span style=\"color:#8F8F8F;\">{2}</span><span ><input type=\"checkbox\" name=\"cb_mail\" value=\"{0}\"/></span><span><input type=\"checkbox\" name=\"cb_prompt\" value=\"{0}\"/></span></div>";
        /// <summary>
        /// Takes only {0} (name) and {1} (grey text). Empty spans stand where the checkbox columns
        /// would be.
        /// </summary>
        public const string membersHTML_timeout = "<div onmouseover=\"mouseover_li(this)\" onmouseout=\"mouseout_li(this)\"><span><img src=\"../Control/UserTree/images/Author_OK16.gif\" style=\"padding-left:2px;padding-right:5px;\">{0}</span><span style=\"color:#8F8F8F;\">{1}</span><span></span><span></span></div>";
        /// <summary>
        /// {0} is printed before a period, followed by {1} and a bracketed {2}. membersHTML2_2
        /// drops the bracketed part.
        /// </summary>
        public const string membersHTML2_1 = "<div>{0}.&nbsp;&nbsp;{1}&nbsp;&nbsp;[{2}]</div>";
        public const string membersHTML2_2 = "<div>{0}.&nbsp;&nbsp;{1}</div>";
    }
}
