using System;
using System.Web;

namespace GARRAVEXLibrary
{
	/// <summary>
	/// Holds no fields; every property reads and writes the current session, so copies of the
	/// struct share state.
	/// </summary>
	public struct SearchValue
	{
		public string SearchType
		{
			// Throws when the key has not been set in this session, as do the other ToString
			// getters.
			get{return HttpContext.Current.Session["Old_SearchType"].ToString();}
			set{HttpContext.Current.Session["Old_SearchType"] = value;}
		}

		//缩小的文件关键字
		public Int64 CID
		{
			// An unset key converts from null to 0 instead of throwing.
			get{return Convert.ToInt64(HttpContext.Current.Session["Old_CID"]);}
			set{HttpContext.Current.Session["Old_CID"] = value;}
		}
		

		public string SearKey
		{
			get{return HttpContext.Current.Session["Old_SearKey"].ToString();}
			set{HttpContext.Current.Session["Old_SearKey"] = value;}
		}
		public bool OnlyArchive
		{
			// Unboxing throws when the key is unset, so these flags must be written before they
			// are read.
			get{return (bool)HttpContext.Current.Session["Old_OnlyArchive"];}
			set{HttpContext.Current.Session["Old_OnlyArchive"] = value;}
		}
		public bool OnlyNOArchive
		{
			get{return (bool)HttpContext.Current.Session["Old_OnlyNOArchive"];}
			set{HttpContext.Current.Session["Old_OnlyNOArchive"] = value;}
		}
		public bool OtherField
		{
			get{return (bool)HttpContext.Current.Session["Old_OtherField"];}
			set{HttpContext.Current.Session["Old_OtherField"] = value;}
		}
		public bool CateGory
		{
			get{return (bool)HttpContext.Current.Session["Old_CateGory"];}
			set{HttpContext.Current.Session["Old_CateGory"] = value;}
		}
		public bool Entry
		{
			get{return (bool)HttpContext.Current.Session["Old_Entry"];}
			set{HttpContext.Current.Session["Old_Entry"] = value;}
		}
		public bool FullText
		{
			get{return (bool)HttpContext.Current.Session["Old_FullText"];}
			set{HttpContext.Current.Session["Old_FullText"] = value;}
		}

		public string T1
		{
			get{return HttpContext.Current.Session["Old_T1"].ToString();}
			set{HttpContext.Current.Session["Old_T1"] = value;}
		}
		public string T2
		{
			get{return HttpContext.Current.Session["Old_T2"].ToString();}
			set{HttpContext.Current.Session["Old_T2"] = value;}
		}
	}
}
