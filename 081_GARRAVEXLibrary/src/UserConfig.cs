/*
 * Stores per-user interface settings in cookies and reads them back from the request. Each
 * property setter writes a cookie valid for 365 days through SetValue; getters read the text
 * through GetValue, then Getbool or GetInt turn it into a value with a default.
 */
using System;
using System.Web;

namespace GARRAVEXLibrary
{
	public class UserConfig
	{
		public UserConfig()
		{
		}

		#region 私有方法

		public bool GetValue(string ValueName, bool Return)
		{
			// Unlike the flag properties, this recognizes only "true" or "false" in any letter
			// case; a missing or any other value returns the Return fallback.
			string tmp=GetValue(ValueName).ToLower();
			if(tmp=="false"){return false;} if(tmp=="true"){return true;}
			return Return;
		}
		#endregion


		#region 属性值




		public bool MisBar
		{
			// A missing cookie reads as true, so every flag of this kind starts switched on.
			get{return Getbool("MisBar");}
			set{SetValue("MisBar", value.ToString());}
		}

		public bool Line
		{
			get{return Getbool("LINE");}
			set{SetValue("LINE", value.ToString());}
		}


		public bool MisSearch
		{
			get{return Getbool("MisSearch");}
			set{SetValue("MisSearch", value.ToString());}
		}

		public bool MisBankCardManage
		{
			get{return Getbool("MisBankCardManage");}
			set{SetValue("MisBankCardManage", value.ToString());}
		}

		public bool MisMailBox
		{
			get{return Getbool("MisMailBox");}
			set{SetValue("MisMailBox", value.ToString());}
		}

		public bool MisForum
		{
			get{return Getbool("MisForum");}
			set{SetValue("MisForum", value.ToString());}
		}

		public bool MisCommune
		{
			get{return Getbool("MisCommune");}
			set{SetValue("MisCommune", value.ToString());}
		}

		public bool MisClientManage
		{
			get{return Getbool("MisClientManage");}
			set{SetValue("MisClientManage", value.ToString());}
		}


		public bool CategoryManager
		{
			get{return Getbool("CategoryManager");}
			set{SetValue("CategoryManager", value.ToString());}
		}
		public bool DolikeTag
		{
			get{return Getbool("DolikeTag");}
			set{SetValue("DolikeTag", value.ToString());}
		}
		
		public int CategoryManagerWidth
		{
			// These defaults apply only when no cookie is set: 250 here, 99 for FileMax and 50 for
			// FileMix.
			get{return GetInt("CategoryManagerWidth", 250);}
			set{SetValue("CategoryManagerWidth", value.ToString());}
		}


		public bool CategoryPic
		{
			get{return Getbool("CategoryPic");}
			set{SetValue("CategoryPic", value.ToString());}
		}
		
		public int FileMax
		{
			get{return GetInt("FileMax", 99);}
			set{SetValue("FileMax", value.ToString());}
		}

		public int FileMix
		{
			get{return GetInt("FileMix", 50);}
			set{SetValue("FileMix", value.ToString());}
		}


		public bool OpenFile
		{
			get{return Getbool("OpenFile");}
			set{SetValue("OpenFile", value.ToString());}
		}

		#endregion




		#region 基础过程

		private void SetValue(string ValueName, string Value)
		{
			HttpCookie myCookie = new HttpCookie(ValueName, Value);
			myCookie.Expires = DateTime.Now.AddDays(365);
			HttpContext.Current.Response.AppendCookie(myCookie);
		}


		private string GetValue(string ValueName)
		{
			try
			{
				// A missing cookie makes the indexer return null, and the exception from reading
				// Value is caught to give an empty string.
				return HttpContext.Current.Request.Cookies[ValueName].Value; 
			}
			catch
			{
				return string.Empty;
			}
		}

		private bool Getbool(string ValueName)
		{
			string tmp=GetValue(ValueName).ToLower();
			// ToLower makes the check case-insensitive: "False" turns the flag off, while "0",
			// "no" or an empty value all count as on.
			if(tmp=="false"){return false;}
			return true;
		}

		private int GetInt(string ValueName, int OldValue)
		{
			string tmp=GetValue(ValueName);
			// A non-empty value that is not an integer is not caught here, so Convert.ToInt32
			// throws.
			if (tmp!=string.Empty){return Convert.ToInt32(tmp);}
			return OldValue;
		}


		#endregion

	}
}
