/*
 * Keeps a set of process-state values for a catalog item in the ASP.NET session, under keys
 * prefixed Old_PS_. The struct has no fields of its own: every property reads or writes
 * HttpContext.Current.Session. As a result, all copies see the same values, and the struct needs a
 * current request with session state.
 */
using GARRAVEX.UserConn;
using System;
using System.Web;
using static ZaltaTro.ClTo_G;

namespace GARRAVEX.Catalog
{
    public struct ProcessStatesValue
    {
        /// <summary>
        /// Missing session keys read as defaults through Convert: 0 for CID, Pzed and Pzing, false
        /// for the flags, an empty string for CName and DateTime.MinValue for the dates.
        /// </summary>
        public long CID
        {
            get { return Convert.ToInt64(HttpContext.Current.Session["Old_PS_CID"]); }
            set { HttpContext.Current.Session["Old_PS_CID"] = value; }
        }
        public bool Jyed
        {
            get { return Convert.ToBoolean(HttpContext.Current.Session["Old_PS_Jyed"]); }
            set { HttpContext.Current.Session["Old_PS_Jyed"] = value; }
        }
        public bool Jying
        {
            get { return Convert.ToBoolean(HttpContext.Current.Session["Old_PS_Jying"]); }
            set { HttpContext.Current.Session["Old_PS_Jying"] = value; }
        }
        public bool CateGory
        {
            get { return Convert.ToBoolean(HttpContext.Current.Session["Old_PS_CateGory"]); }
            set { HttpContext.Current.Session["Old_PS_CateGory"] = value; }
        }
        public bool Entry
        {
            get { return Convert.ToBoolean(HttpContext.Current.Session["Old_PS_Entry"]); }
            set { HttpContext.Current.Session["Old_PS_Entry"] = value; }
        }
        public short Pzed
        {
            get { return Convert.ToInt16(HttpContext.Current.Session["Old_PS_Pzed"]); }
            set { HttpContext.Current.Session["Old_PS_Pzed"] = value; }
        }
        public short Pzing
        {
            get { return Convert.ToInt16(HttpContext.Current.Session["Old_PS_Pzing"]); }
            set { HttpContext.Current.Session["Old_PS_Pzing"] = value; }
        }
        public string CName
        {
            get { return Convert.ToString(HttpContext.Current.Session["Old_PS_CName"]); }
            set { HttpContext.Current.Session["Old_PS_CName"] = value; }
        }
        /// <summary>
        /// A date stored in the session as a string rather than a DateTime is parsed by
        /// Convert.ToDateTime using the current culture.
        /// </summary>
        public DateTime StartDate
        {
            get { return Convert.ToDateTime(HttpContext.Current.Session["Old_PS_StartDate"]); }
            set { HttpContext.Current.Session["Old_PS_StartDate"] = value; }
        }
        public DateTime EndDate
        {
            get { return Convert.ToDateTime(HttpContext.Current.Session["Old_PS_EndDate"]); }
            set { HttpContext.Current.Session["Old_PS_EndDate"] = value; }
        }
    }
}
