/*
 * Holds the HTML fragments that the chat code fills with string.Format, plus the CSS class names
 * used as message styles; the highest placeholder in each template fixes how many arguments Format
 * needs.
 */
namespace Chat.ChatCls
{
	/// <summary>
	/// 常量定义类
	/// 定义消息对话简单格式化模版
	/// 定义消息样式类型
	/// 定义列表格式化模版
	/// 
	/// </summary>
	public class ConstConfig
	{
		#region//模版常量
		public const string selffmt="<font color=\"#cc0000\">{0}</font>";
		public const string otherfmt="<font color=\"#0000ff\">{0}</font>";
		public const string toallprefix="<img src=\"images/chater.gif\"><font color=\"0066ff\">{0}</font>:";
		public const string towhoprefix="<img src=\"images/chater.gif\"><font color=\"0066ff\">{0}</font> 对 <img src=\"images/chater.gif\"><font color=\"0066ff\">{1}</font>说:";

		/// <summary>
		/// Slots: {0} class, {1} sid, {2} body, {3} italic text, {4} uid, so five arguments are
		/// needed.
		/// </summary>
		public const string msg="<li class=\"{0}\" uid=\"{4}\" sid=\"{1}\">{2}&nbsp;&nbsp;<I>{3}</I></li>";
		public const string self_loginmsg="<li class=\"{0}\" uid=\"{3}\" sid=\"0\"><img src=\"images/chater.gif\">欢迎进入&nbsp;<font color=\"#008b8b\">{1}</font>&nbsp;&nbsp;<I>{2}</I></li>";
		/// <summary>
		/// Join and leave share one slot layout and differ by sid 0 and -1; the timeout template
		/// below uses sid -2.
		/// </summary>
		public const string other_loginmsg="<li class=\"{0}\" uid=\"{4}\" sid=\"0\"><img src=\"images/chater.gif\"><font color=\"#cc3333\">{1}</font>进入了&nbsp;<font color=\"#008b8b\">{2}</font>&nbsp;&nbsp;<I>{3}</I></li>";
		public const string other_logoutmsg="<li class=\"{0}\" uid=\"{4}\" sid=\"-1\"><img src=\"images/chater.gif\"><font color=\"#cc3333\">{1}</font>离开了&nbsp;<font color=\"#008b8b\">{2}</font>&nbsp;&nbsp;<I>{3}</I></li>";
		/// <summary>
		/// {3} is not used, but {4} still makes Format require five arguments.
		/// </summary>
		public const string other_timeoutmsg="<li class=\"{0}\" uid=\"{4}\" sid=\"-2\"><img src=\"images/chater.gif\"><font color=\"#cc3333\">{1}</font>超时退出。</li>&nbsp;&nbsp;<I>{2}</I>";


		/// <summary>
		/// {0} fills both the rid attribute and the span id, so each room's span can be located by
		/// id.
		/// </summary>
		public const string roomlistfmt="<li class=\"roomitem\" rid=\"{0}\"  onmouseover=\"mover(this)\" onmouseout=\"mout(this)\" onclick=\"mclick(this)\"><img src=\"images/home.gif\" align=\"absmiddle\">{1}(<span id=\"roomspan{0}\">{2}</span>)</li>";
		public const string memlistfmt="<li class=\"memberitem\" mid=\"{0}\"  uid=\"{1}\" onmouseover=\"mover(this)\" onmouseout=\"mout(this)\" onclick=\"mclick(this)\">&nbsp;<img src=\"images/avatar.gif\" align=\"absmiddle\">{2}</li>";
		
		#endregion
		#region//样式常量
		/// <summary>
		/// These values fill the class slot {0} of the message templates; MakeServerMessage uses
		/// serverstyle.
		/// </summary>
		public const string serverstyle="servermsg";
		public const string userstyle="usermsg";
		#endregion
	}
}
