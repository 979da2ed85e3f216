namespace Chat.ChatNew
{
	/// <summary>
	/// 用具体信息类,对话记录片断
	/// </summary>
	public class MRecordInfo
	{
		#region//字段属性

		/// <summary>
		/// 记录ID
		/// </summary>
		private long _crid;
		/// <summary>
		/// Record ID; it is a long, unlike the int room and user IDs.
		/// </summary>
		public long CRID
		{
			get{return _crid;}
			set{_crid=value;}
		}

		/// <summary>
		/// 当前的房间号
		/// </summary>
		private int _mid;
		public int MID
		{
			get{return _mid;}
			set{_mid=value;}
		}

		/// <summary>
		/// 当前的房间名称
		/// </summary>
		private string _mname;
		public string MName
		{
			get{return _mname;}
			set{_mname=value;}
		}


		/// <summary>
		/// 发送者的用户名(临时)
		/// </summary>
		private int _senderuid;
		public int SenderUID
		{
			get{return _senderuid;}
			set{_senderuid=value;}
		}

		/// <summary>
		/// 发送目标用户名(临时)
		/// </summary>
		private int _targetuid;
		public int TargetUID
		{
			get{return _targetuid;}
			set{_targetuid=value;}
		}

		/// <summary>
		/// 成员ACCOUNTNO
		/// </summary>
		private int _member1;
		/// <summary>
		/// Member1 and Member2 hold ACCOUNTNO values for the two sides of the conversation.
		/// </summary>
		public int Member1
		{
			get{return _member1;}
			set{_member1=value;}
		}

		/// <summary>
		/// 成员ACCOUNTNO
		/// </summary>
		private int _member2;
		public int Member2
		{
			get{return _member2;}
			set{_member2=value;}
		}
		
		/// <summary>
		/// 样式.服务器信息，用户，系统
		/// </summary>
		private string _suffix;
		public string Suffix
		{
			get{return _suffix;}
			set{_suffix=value;}
		}


		/// <summary>
		/// 创建时间
		/// </summary>
		private string _createdate;
		/// <summary>
		/// Creation time kept as a string, so it is neither parsed nor validated here.
		/// </summary>
		public string CreateDate
		{
			get{return _createdate;}
			set{_createdate=value;}
		}
	
		/// <summary>
		/// 对话内容
		/// </summary>
		private string _content;
		public string Content
		{
			get{return _content;}
			set{_content=value;}
		}

		/// <summary>
		/// 记录描述
		/// </summary>
		private string _description;
		public string Description
		{
			get{return _description;}
			set{_description=value;}
		}

		#endregion
	}
}
