/*
 * Keeps the user's last search settings in the ASP.NET session so they persist between requests.
 * The struct has no fields: every property reads or writes a session key prefixed "Old_", so any
 * two instances see the same values, and each use needs a current HttpContext with session state.
 */
using System;
using System.Web;

namespace GARRAVEXLibrary
{
	public struct SearchValue
	{
		public string SearchType
		{
			// An unset key reads as an empty string, as do the other string getters.
			get{return Convert.ToString(HttpContext.Current.Session["Old_SearchType"]);}
			set{HttpContext.Current.Session["Old_SearchType"] = value;}
		}

		//缩小的文件关键字
		public Int64 CID
		{
			// An unset key reads as 0.
			get{return Convert.ToInt64(HttpContext.Current.Session["Old_CID"]);}
			set{HttpContext.Current.Session["Old_CID"] = value;}
		}
		

		public string SearKey
		{
			get{return Convert.ToString(HttpContext.Current.Session["Old_SearKey"]);}
			set{HttpContext.Current.Session["Old_SearKey"] = value;}
		}
		public bool OnlyArchive
		{
			// An unset key reads as false, as do the other flags.
			get{return Convert.ToBoolean(HttpContext.Current.Session["Old_OnlyArchive"]);}
			set{HttpContext.Current.Session["Old_OnlyArchive"] = value;}
		}
		public bool OnlyNOArchive
		{
			get{return Convert.ToBoolean(HttpContext.Current.Session["Old_OnlyNOArchive"]);}
			set{HttpContext.Current.Session["Old_OnlyNOArchive"] = value;}
		}
		public bool OtherField
		{
			get{return Convert.ToBoolean(HttpContext.Current.Session["Old_OtherField"]);}
			set{HttpContext.Current.Session["Old_OtherField"] = value;}
		}
		public bool CateGory
		{
			get{return Convert.ToBoolean(HttpContext.Current.Session["Old_CateGory"]);}
			set{HttpContext.Current.Session["Old_CateGory"] = value;}
		}
		public bool Entry
		{
			get{return Convert.ToBoolean(HttpContext.Current.Session["Old_Entry"]);}
			set{HttpContext.Current.Session["Old_Entry"] = value;}
		}
		public bool FullText
		{
			get{return Convert.ToBoolean(HttpContext.Current.Session["Old_FullText"]);}
			set{HttpContext.Current.Session["Old_FullText"] = value;}
		}

		/// <summary>
		/// T1 and T2 are stored as given and read back as strings, with the same empty-string
		/// default.
		/// </summary>
		public string T1
		{
			get{return Convert.ToString(HttpContext.Current.Session["Old_T1"]);}
			set{HttpContext.Current.Session["Old_T1"] = value;}
		}
		public string T2
		{
			get{return Convert.ToString(HttpContext.Current.Session["Old_T2"]);}
			set{HttpContext.Current.Session["Old_T2"] = value;}
		}
	}
}
