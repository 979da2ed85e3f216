/*
 * Builds the file and folder lists shown by the web pages. It asks query objects for catalog,
 * search, workflow-state and attachment rows, numbers each row with a running position (Noid) and
 * a folder number (Flid), and adds HTML columns for display. Most list methods follow one path:
 * fill a query object with UserUID and UserPsw, run it on a connection from U_GetSqlDBconn, close
 * that connection, pass the table through F_ToXML_format, then store it with F_SaveToXML. The
 * stored list is a single XML file per user and client address, so each new list replaces the
 * previous one; F_ReadFormXML, F_Temp_Find, F_Temp_Order and F_Get_PageDate read it back. Paging
 * picks a Noid range from that list (or from a freshly opened one), fetches each row's full
 * catalog record again and renders it through F_AddnIdxColumns, while session keys prefixed
 * "LastSearch" let a search be rerun in another order.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Web;
using ZaltaTro;
using static ZaltaTro.ClTo_A;
using static ZaltaTro.ClTo_F;
using static ZaltaTro.ClTo_G;
using static ZaltaTro.ClTo_O;
using static ZaltaTro.ClToMod;
namespace GARRAVEXLibrary
{
    /// <summary>
    /// 档案库文件库类
    /// </summary>
    public class GARRAVEX_File : GARRAVEX_Public
    {
        /// <summary>
        /// Dot-separated list of lower-case extensions that Isblank searches. A suffix found
        /// anywhere inside this string gets a link attribute that opens in a new window.
        /// </summary>
        string sto_blank = ".html.gif.jpg.jpeg.bmp.tiff.ico.doc.mht.gd.sep.lst.bat";
        public GARRAVEX_File()
        {
        }

        #region 目录相关

         #region 打开目录。
        /// <summary>
        /// 打开目录表，返回datatable。
        /// 该方法会同时生成 HTML 列。
        /// </summary>
        /// <param name="CID">目录的ID</param>
        /// <param name="nIdx">该文件的编号</param>
        /// <returns>目录列表</returns>
        public DataTable F_OpenCategory(long CID, string nIdx)
        {
            // Loads the children of folder CID, numbers them with Noid and Flid, stores them as
            // the current list and returns the same table. nIdx becomes the prefix of every Flid.
            ClTo_O.Cls_OpenCategory objOpenCatalog = new ClTo_O.Cls_OpenCategory();
            objOpenCatalog.CID = CID;
            string Url = "";
            // Para is set to 1 only when the GDBH query value equals this exact literal. A missing
            // parameter gives null, and Para then keeps whatever default Cls_OpenCategory has.
            Url = HttpContext.Current.Request.QueryString["GDBH"];
            if (Url == "mireMexSearch")
            {
                objOpenCatalog.Para = 1;
            }
            objOpenCatalog.OperationUid = UserUID;
            objOpenCatalog.Password = UserPsw;
            objOpenCatalog.XML = -888;
            // P_GetCatalog must return at least one row for CID, or Rows[0] throws. A folder whose
            // Mode is 50 or more lists its children by Tier_Sequence ascending; lower modes keep
            // the query object's own order.
            DataTable dtCatalog = P_GetCatalog(CID);
            if (Convert.ToInt32(dtCatalog.Rows[0]["Mode"].ToString()) >= 50)
            {
                objOpenCatalog.StrOrder = "Tier_Sequence ASC";
            }
            SqlConnection objCon = new SqlConnection();
            objCon = U_GetSqlDBconn();
            // OpenCategory runs on the connection from U_GetSqlDBconn, and the connection is
            // closed right after. The DataTable keeps its rows once the connection is closed.
            DataTable XTAG = objOpenCatalog.OpenCategory(ref objCon);
            objCon.Close();
            objCon = null;
            // Noid and Flid must exist before the table is stored, because F_Get_PageData later
            // selects rows by Noid and copies Flid. Calling F_ToXML_format again on this same
            // table would throw, since the columns are already there.
            XTAG = F_ToXML_format(XTAG, nIdx);
            // Overwrites the per-user list file, so a later F_Get_PageDate call with a CID below
            // zero pages through exactly these rows.
            F_SaveToXML(XTAG, "");
            return XTAG;
        }
        /// <summary>
        /// 打开目录表，返回datatable。
        /// </summary>
        /// <param name="CID">目录的ID</param>
        /// <param name="nIdx">该文件的编号</param>
        /// <param name="StrOrder">字段排序</param>
        /// <returns>目录列表</returns>
        public DataTable F_OpenCategory(long CID, string nIdx, string StrOrder)
        {
            // Follows the same path as the two-argument overload, but the caller's StrOrder is
            // always used and neither the query string nor Mode is checked. An empty StrOrder is
            // passed through unchanged.
            ClTo_O.Cls_OpenCategory objOpenCatalog = new ClTo_O.Cls_OpenCategory();
            objOpenCatalog.CID = CID;
            objOpenCatalog.OperationUid = UserUID;
            objOpenCatalog.Password = UserPsw;
            objOpenCatalog.XML = -888;
            objOpenCatalog.StrOrder = StrOrder;
            SqlConnection objCon = new SqlConnection();
            objCon = U_GetSqlDBconn();
            DataTable XTAG = objOpenCatalog.OpenCategory(ref objCon);
            objCon.Close();
            objCon = null;
            XTAG = F_ToXML_format(XTAG, nIdx);
            F_SaveToXML(XTAG, "");
            return XTAG;
        }
        /// <summary>
        /// 打开目录表，返回datatable。
        /// </summary>
        /// <param name="CID">目录的ID</param>
        /// <returns></returns>
        public DataTable F_OpenCategory(long CID)
        {
            // Plain load that adds no Noid or Flid columns, sets no XML value and writes no file.
            // F_OpenCateGory_htm and F_AutoTier_Sequence therefore get the raw rows without
            // replacing the stored list.
            ClTo_O.Cls_OpenCategory objOpenCatalog = new ClTo_O.Cls_OpenCategory();
            objOpenCatalog.CID = CID;
            objOpenCatalog.OperationUid = UserUID;
            objOpenCatalog.Password = UserPsw;
            SqlConnection objCon = new SqlConnection();
            objCon = U_GetSqlDBconn();
            DataTable XTAG = objOpenCatalog.OpenCategory(ref objCon);
            objCon.Close();
            objCon = null;
            return XTAG;
        }
        /// <summary>
        /// 打开目录表并返回数据集datatable。
        /// 用于填充TreeView
        /// 该方法会同时生成 HTML 列。
        /// </summary>
        /// <param name="CID">目录的ID</param>
        /// <returns>目录</returns>
        public DataTable F_OpenCateGory_htm(long CID)
        {
            DataTable XTAG = new DataTable();
            XTAG = F_OpenCategory(CID);
            // Adds two display columns to the loaded table. Suffix, Subject and FileDate are cast
            // directly, so a DBNull in any of them throws InvalidCastException; size, Rela and
            // state fall back to 0, empty and 0.
            XTAG.Columns.Add(new DataColumn("HtmlSubject", Type.GetType("System.String")));
            XTAG.Columns.Add(new DataColumn("HtmlDate", Type.GetType("System.String")));

            for (int i = 0; i < XTAG.Rows.Count; i++)
            {
                long ID = Convert.ToInt64(XTAG.Rows[i]["ID"]);
                string Suffix = (string)XTAG.Rows[i]["Suffix"];
                short Mode = Convert.ToInt16(XTAG.Rows[i]["Mode"]);
                short Children = Convert.ToInt16(XTAG.Rows[i]["Children"]);
                short Kind = Convert.ToInt16(XTAG.Rows[i]["Kind"]);
                string Subject = (string)XTAG.Rows[i]["Subject"];
                string GDBH = XTAG.Rows[i]["GDBH"].ToString();
                long Size = 0;
                if (!Convert.IsDBNull(XTAG.Rows[i]["size"]))
                {
                    Size = Convert.ToInt64(XTAG.Rows[i]["size"]);
                }
                short State = 0;
                // No order number is known on this path, so the link's nIdx attribute stays empty.
                string m_strOrderNoID = string.Empty;
                string Rela = string.Empty;
                if (!Convert.IsDBNull(XTAG.Rows[i]["Rela"]))
                {
                    Rela = (string)XTAG.Rows[i]["Rela"];
                }
                if (!Convert.IsDBNull(XTAG.Rows[i]["state"]))
                {
                    State = Convert.ToInt16(XTAG.Rows[i]["state"]);
                }
                DateTime ObjDate = (DateTime)XTAG.Rows[i]["FileDate"];

                // HtmlSubject joins the type icon, the styled link and the NEW marker. On this
                // path the raw Suffix goes into the link as it is.
                XTAG.Rows[i]["HtmlSubject"] = F_GetImg(Suffix, Mode, Children, Kind, GDBH) + F_GetLinkSubject(Suffix, Subject, ID, m_strOrderNoID, State, Rela, Size) + F_IsNew(ObjDate);
                DateTime dtm = (DateTime)XTAG.Rows[i]["FileDate"];
                // ToShortDateString formats with the current thread culture, so the displayed date
                // depends on the server's culture settings.
                XTAG.Rows[i]["HtmlDate"] = dtm.ToShortDateString();
            }
            // Marks the filled HTML values as unchanged, so the table carries no pending edits
            // when callers bind or merge it.
            XTAG.AcceptChanges();
            return XTAG;
        }
        #endregion

        #region  //生成 XML文档。

        /// <summary>
        /// 生成 XML文档。
        /// </summary>
        /// <param name="Dt">数据表</param>
        /// <param name="nIdx">文号</param>
        /// <returns>数据表</returns>
        public DataTable F_ToXML_format(DataTable Dt, string nIdx)
        {
            // Adds Noid and Flid to Dt in place and returns the same table. Noid is the row
            // position from 0; Flid numbers only the folder-like rows. Example with nIdx "3" and
            // suffixes #Folder, .doc, #Category: Noid becomes 0, 1, 2 and Flid becomes "3.0",
            // "null", "3.1". The counter i advances only when F_IsVSuf accepts a suffix, and other
            // rows get the literal string "null".
            Dt.Columns.Add(new DataColumn("Noid", Type.GetType("System.Int32")));
            Dt.Columns.Add(new DataColumn("Flid", Type.GetType("System.String")));
            int i = 0;
            for (int k = 0; k < Dt.Rows.Count; k++)
            {
                Dt.Rows[k]["Noid"] = k;
                string m_Flid = "";
                // The suffix column must exist. A DBNull value turns into an empty string here,
                // which F_IsVSuf rejects.
                if (F_IsVSuf(Dt.Rows[k]["suffix"].ToString()))
                {
                    m_Flid = nIdx + "." + i.ToString();
                    i++;
                }
                else
                {
                    m_Flid = "null";
                }
                Dt.Rows[k]["Flid"] = m_Flid;
            }
            return Dt;
        }

        /// <summary>
        /// 判断Suffix符合所需条件
        /// </summary>
        /// <param name="suf"></param>
        /// <returns></returns>
        private bool F_IsVSuf(string suf)
        {
            // Makes a case-insensitive exact match against ten '#' pseudo-suffixes. Anything else,
            // including a real extension such as ".doc" or an empty string, returns false; a null
            // suf throws NullReferenceException.
            if (suf.ToUpper() == "#ORGCATEGORY") { return true; }
            if (suf.ToUpper() == "#TPLS") { return true; }
            if (suf.ToUpper() == "#CATEGORYTPLS") { return true; }
            if (suf.ToUpper() == "#RECYCLEBIN") { return true; }
            if (suf.ToUpper() == "#CATEGORY") { return true; }
            if (suf.ToUpper() == "#RPTTPLS") { return true; }
            if (suf.ToUpper() == "#FILETPLS") { return true; }
            if (suf.ToUpper() == "#OTHERFIELDTPLS") { return true; }
            if (suf.ToUpper() == "#ARCHIVE") { return true; }
            if (suf.ToUpper() == "#FOLDER") { return true; }
            return false;
        }

        /// <summary>
        /// 更新datatable，并生成HTML列，
        /// </summary>
        /// <param name="Dt">数据表</param>
        /// <returns>数据表</returns>
        public DataTable F_AddnIdxColumns(DataTable Dt)
        {
            // Adds five HTML columns in place and fills them row by row. The table must already
            // hold Flid (F_Get_PageData adds it) plus the catalog columns ID, Suffix, Mode,
            // Children, Kind, Subject, size, Rela, state, FileDate, tag, FileNO, Tier_Sequence and
            // GeogID. Only GDBH may be missing.
            Dt.Columns.Add(new DataColumn("HtmlSubject", Type.GetType("System.String")));
            Dt.Columns.Add(new DataColumn("HtmlDate", Type.GetType("System.String")));
            Dt.Columns.Add(new DataColumn("Htmltag", Type.GetType("System.String")));
            Dt.Columns.Add(new DataColumn("HtmlFileNO", Type.GetType("System.String")));
            Dt.Columns.Add(new DataColumn("HtmlTier_Sequence", Type.GetType("System.String")));
            for (int i = 0; i < Dt.Rows.Count; i++)
            {
                long ID = Convert.ToInt64(Dt.Rows[i]["ID"]);
                string Suffix = (string)Dt.Rows[i]["Suffix"];
                short Mode = Convert.ToInt16(Dt.Rows[i]["Mode"]);
                short Children = Convert.ToInt16(Dt.Rows[i]["Children"]);
                short Kind = Convert.ToInt16(Dt.Rows[i]["Kind"]);
                string Subject = (string)Dt.Rows[i]["Subject"];
                long Size = 0;
                if (!Convert.IsDBNull(Dt.Rows[i]["size"]))
                {
                    Size = Convert.ToInt64(Dt.Rows[i]["size"]);
                }
                string GDBH = string.Empty;
                // GDBH is read inside try/catch, so a table without that column still renders,
                // with an empty GDBH passed to the icon lookup.
                try
                {
                    GDBH = Dt.Rows[i]["GDBH"].ToString();
                }
                catch
                {
                }
                short State = 0;
                string m_strOrderNoID = string.Empty;
                string Rela = string.Empty;
                if (!Convert.IsDBNull(Dt.Rows[i]["Rela"]))
                {
                    Rela = (string)Dt.Rows[i]["Rela"];
                }
                // Flid is cast straight to string. A DBNull Flid would throw here, which is why
                // F_Get_PageData copies a value into every row.
                m_strOrderNoID = (string)Dt.Rows[i]["Flid"];
                if (!Convert.IsDBNull(Dt.Rows[i]["state"]))
                {
                    State = Convert.ToInt16(Dt.Rows[i]["state"]);
                }
                DateTime objDate;
                // A null FileDate is replaced by a fixed fallback date in the past, so F_IsNew
                // shows no NEW marker for such rows.
                if (!Convert.IsDBNull(Dt.Rows[i]["FileDate"]))
                {
                    objDate = (DateTime)Dt.Rows[i]["FileDate"];
                }
                else
                {
                    objDate = Convert.ToDateTime("2000-1-1");
                }

                // The suffix is escaped for a JavaScript string and then HTML-encoded, because it
                // is placed inside the openfile(...) script call and inside single-quoted
                // attributes. The icon lookup still receives the raw Suffix.
                string SufHtml = HttpUtility.HtmlEncode(HttpUtility.JavaScriptStringEncode(Suffix));
                Dt.Rows[i]["HtmlSubject"] = F_linkInput(ID, SufHtml, m_strOrderNoID) + F_GetImg(Suffix, Mode, Children, Kind, GDBH) + F_GetLinkSubject(SufHtml, Subject, ID, m_strOrderNoID, State, Rela, Size) + F_IsNew(objDate);
                // blnIsSZZD stays true only when state is non-null and equals 91. Such a row gets
                // every display column wrapped in bold red; any other row takes the plain branch
                // below.
                bool blnIsSZZD = true;
                if (!Convert.IsDBNull(Dt.Rows[i]["state"]))
                {
                    if (Convert.ToInt32(Dt.Rows[i]["state"]) == 91)
                    {
                        Dt.Rows[i]["Htmltag"] = "<b><font color='Red'>" + HttpUtility.HtmlEncode(Dt.Rows[i]["tag"].ToString()) + "</font></b>";
                        DateTime dtm1 = objDate;
                        Dt.Rows[i]["HtmlDate"] = dtm1.ToShortDateString();
                        // FileNO is cut to its first 9 characters, so "ABCDEFGHIJK" shows as
                        // "ABCDEFGHI"; a value of 9 characters or fewer is kept whole. The same
                        // rule applies in the plain branch.
                        if (Dt.Rows[i]["FileNO"].ToString().Length > 9)
                        {
                            Dt.Rows[i]["HtmlFileNO"] = "<b><font color='Red'>" + HttpUtility.HtmlEncode(Dt.Rows[i]["FileNO"].ToString().Substring(0, 9)) + "</font></b>";
                        }
                        else
                        {
                            Dt.Rows[i]["HtmlFileNO"] = "<b><font color='Red'>" + HttpUtility.HtmlEncode(Dt.Rows[i]["FileNO"].ToString()) + "</font></b>";
                        }
                        // Unlike the other columns, GeogID is overwritten in place with the red
                        // markup, so this table no longer holds the plain value. The plain branch
                        // leaves GeogID as it was.
                        Dt.Rows[i]["GeogID"] = "<b><font color='Red'>" + HttpUtility.HtmlEncode(Dt.Rows[i]["GeogID"].ToString()) + "</font></b>";
                        Dt.Rows[i]["HtmlTier_Sequence"] = "<b><font color='Red'>" + HttpUtility.HtmlEncode(Dt.Rows[i]["Tier_Sequence"].ToString()) + "</font></b>"; ;
                    }
                    else
                    {
                        blnIsSZZD = false;
                    }
                }
                else
                {
                    blnIsSZZD = false;
                }
                if (blnIsSZZD == false)
                {
                    Dt.Rows[i]["Htmltag"] = HttpUtility.HtmlEncode(Dt.Rows[i]["tag"].ToString());
                    DateTime dtm = objDate;
                    Dt.Rows[i]["HtmlDate"] = dtm.ToShortDateString();
                    if (Dt.Rows[i]["FileNO"].ToString().Length > 9)
                    {
                        Dt.Rows[i]["HtmlFileNO"] = HttpUtility.HtmlEncode(Dt.Rows[i]["FileNO"].ToString().Substring(0, 9));
                    }
                    else
                    {
                        Dt.Rows[i]["HtmlFileNO"] = HttpUtility.HtmlEncode(Dt.Rows[i]["FileNO"].ToString());
                    }
                    Dt.Rows[i]["HtmlTier_Sequence"] = HttpUtility.HtmlEncode(Dt.Rows[i]["Tier_Sequence"].ToString());
                }
            }
            // Accepts all column writes, so the returned page table has no rows in a modified
            // state.
            Dt.AcceptChanges();
            return Dt;
        }
        /// <summary>
        /// 返回文件前导图片代码。
        /// </summary>
        /// <param name="Suffix">Suffix</param>
        /// <param name="Mode">Mode</param>
        /// <param name="Children">Children</param>
        /// <param name="Kind">Kind</param>
        /// <param name="GDBH">GDBH</param>
        /// <returns>文件前导图片代码</returns>
        public string F_GetImg(string Suffix, short Mode, short Children, short Kind, string GDBH)
        {
            // Builds the icon HTML through GARRAVEX_GetCreat.SufImgPath, creating a new instance
            // on every call.
            GARRAVEX_GetCreat objGetCreat = new GARRAVEX_GetCreat();
            return objGetCreat.SufImgPath(Suffix, Mode, Children, Kind, GDBH);
        }
        /// <summary>
        /// 根据 Kind 返回 前导图片地址。
        /// </summary>
        /// <param name="Path">路径</param>
        /// <param name="Kind">Kind</param>
        /// <returns>图片的路径</returns>
        private string F_GetImgPath(string Path, short Kind)
        {
            // Kind 1 to 4 each replace Path with a fixed icon under images/. Kind 0 and any other
            // value return the Path argument unchanged.
            switch (Kind)
            {
                case 1:
                    Path = "images/Author.gif";
                    break;
                case 2:
                    Path = "images/DangWei.ico";
                    break;
                case 3:
                    Path = "images/ZiChang.ICO";
                    break;
                case 4:
                    Path = "images/WuBing.ICO";
                    break;
                case 0:
                default:
                    break;
            }
            return Path;
        }
        /// <summary>
        /// 为显示招标而加载的连接代码。
        /// </summary>
        /// <param name="CID">文件目录的CID</param>
        /// <param name="Suffix">文件的类型. 返回".gif"</param>
        /// <param name="FileID">文件的编号</param>
        /// <returns>返回"<input type='CheckBox' ...... />"</returns>
        private string F_linkInput(long CID, string Suffix, string FileID)
        {
            // Every checkbox shares the name CKB, so a page can collect all selected rows by name.
            // The id 'CKB'+CID is distinct for each CID, and value, cid, suf and nIdx carry the
            // row's key, escaped suffix and Flid. The trailing space separates the box from the
            // icon that follows in HtmlSubject.
            string Html = "";
            Html = "<input type='CheckBox' sv='" + SerSVName + "' db='" + SerDBName + "' name='CKB' id='CKB" + CID.ToString() + "' cid='" + CID.ToString() + "'  suf='" + Suffix + "' nIdx='" + FileID + "' value='" + CID.ToString() + "'>";
            Html = Html + " ";
            return Html;
        }
        /// <summary>
        /// 根据Suffix返回打开方式1 打开数据库中文件 2 打开外部文件 3打开模板
        /// </summary>
        /// <param name="Suffix"></param>
        /// <returns>返回打开模式</returns>
        private int F_GetOpenType(string Suffix)
        {
            // A suffix starting with '#' returns 3 only for #OTHERFIELDTEMPLATE (any case) and 1
            // for every other '#' suffix. An empty Suffix throws ArgumentOutOfRangeException at
            // Substring.
            if (Suffix.Substring(0, 1) == "#")
            {
                if (Suffix.ToUpper() == "#OTHERFIELDTEMPLATE")
                {
                    return 3;
                }
                return 1;
            }
            else
            {
                // For real file suffixes, the UserConfig OpenFile flag decides: true gives 2,
                // false gives 3.
                UserConfig uc = new UserConfig();
                if (uc.OpenFile)
                {
                    return 2;
                }
                else
                {
                    return 3;
                }
            }
        }
        /// <summary>
        /// 根据 Suffix 判断是否加载“在新窗口打开”
        /// </summary>
        /// <param name="Suffix">文件的 Suffix</param>
        /// <returns>如果是在新窗口打开返回 "target='blank'"；
        /// 如果不是返回 ""</returns>
        private string Isblank(string Suffix)
        {
            // This is a substring search in sto_blank, not a token match: ".gif" matches, and so
            // does any fragment of the list, such as ".jp". Matching uses the lower-cased suffix.
            if (sto_blank.IndexOf(Suffix.ToLower()) != -1)
            {
                return "target='blank'";
            }
            return "";
        }
        /// <summary>
        /// 生成 HTML 摘要
        /// </summary>
        /// <param name="Suffix">文件类型</param>
        /// <param name="Subject">文件题名</param>
        /// <param name="CID">文件的CID</param>
        /// <param name="nIdx">文件的编号</param>
        /// <param name="State">状态</param>
        /// <param name="Rela">关系</param>
        /// <returns>链接</returns>
        public string F_GetLinkSubject(string Suffix, string Subject, long CID, string nIdx, short State, string Rela)
        {
            // The link text comes from F_GetSataSubject, already HTML-encoded and styled. The
            // tooltip is "路径:" plus P_GetPath(CID), a backslash and Subject. A suffix starting
            // with '.' is appended for real files; an empty Suffix throws at Substring.
            string Link = "&nbsp;" + F_GetSataSubject(State, Subject, CID, Suffix, nIdx, Rela);
            string Tit = "路径:" + P_GetPath(CID) + "\\" + Subject;
            if (Suffix.Substring(0, 1) == ".")
            {
                Tit = Tit + Suffix;
            }
            // Clicking runs the page's openfile script with the server name, database name, CID
            // and suffix. Suffix is inserted as given; F_AddnIdxColumns passes an already escaped
            // copy. The title and para attributes are HTML-encoded, and para echoes the request's
            // "type" query value.
            Subject = "<a href='javascript:void(openfile(\"" + SerSVName + "\",\"" + SerDBName + "\"," + CID.ToString() + ",\"" + Suffix + "\",window,0,\"\"))' cid='" + CID.ToString() + "' title='" + HttpUtility.HtmlEncode(Tit) + "' sv='" + SerSVName + "' db='" + SerDBName + "' suf='" + Suffix + "' nIdx='" + nIdx + "' para='" + HttpUtility.HtmlEncode(HttpContext.Current.Request.QueryString["type"]) + "'>" + Link + "</a>";
            return Subject;
        }
        /// <summary>
        /// 生成 HTML 摘要
        /// </summary>
        /// <param name="Suffix">文件类型</param>
        /// <param name="Subject">文件题名</param>
        /// <param name="CID">文件的CID</param>
        /// <param name="nIdx">文件的编号</param>
        /// <param name="State">状态</param>
        /// <param name="Rela">关系</param>
        /// <param name="Size">记录大小</param>
        /// <returns>链接</returns>
        public string F_GetLinkSubject(string Suffix, string Subject, long CID, string nIdx, short State, string Rela, long Size)
        {
            // Same as the six-argument overload, but a real file's tooltip also gets a space and
            // the readable size. For ".doc" with Size 2048, it ends in ".doc 2 KB".
            string Link = "&nbsp;" + F_GetSataSubject(State, Subject, CID, Suffix, nIdx, Rela);
            string Tit = "路径:" + P_GetPath(CID) + "\\" + Subject;
            if (Suffix.Substring(0, 1) == ".")
            {
                Tit = Tit + Suffix + " " + F_SizeToString(Size);
            }
            Subject = "<a href='javascript:void(openfile(\"" + SerSVName + "\",\"" + SerDBName + "\"," + CID.ToString() + ",\"" + Suffix + "\",window,0,\"\"))' cid='" + CID.ToString() + "' title='" + HttpUtility.HtmlEncode(Tit) + "' sv='" + SerSVName + "' db='" + SerDBName + "' suf='" + Suffix + "' nIdx='" + nIdx + "' para='" + HttpUtility.HtmlEncode(HttpContext.Current.Request.QueryString["type"]) + "'>" + Link + "</a>";
            return Subject;
        }
        /// <summary>
        /// 生成 HTML 摘要
        /// </summary>
        /// <param name="Suffix">文件类型</param>
        /// <param name="Subject">文件题名</param>
        /// <param name="CID">文件的CID</param>
        /// <param name="nIdx">文件的编号</param>
        /// <param name="State">状态</param>
        /// <param name="Sequence">排序值</param>
        /// <returns>HTML链接</returns>
        public string F_GetLinkSubject(string Suffix, string Subject, long CID, string nIdx, short State, short Sequence)
        {
            // Used for attachment rows. The third openfile argument becomes the quoted string
            // "CID|Sequence", so CID 42 with Sequence 3 gives "42|3" and entries of one file can
            // be told apart. The tooltip is only the encoded Subject, and no para attribute is
            // written.
            string Tit = F_GetSataSubject(State, Subject, CID, Suffix, nIdx, "");
            Subject = "<a href='javascript:void(openfile(\"" + SerSVName + "\",\"" + SerDBName + "\",\"" + CID.ToString() + "|" + Sequence.ToString() + "\",\"" + Suffix + "\",window,0,\"\"))' cid='" + CID.ToString() + "' title='" + HttpUtility.HtmlEncode(Subject) + "' sv='" + SerSVName + "' db='" + SerDBName + "' suf='" + Suffix + "' nIdx='" + nIdx + "'>" + Tit + "</a>";
            return Subject;
        }
        /// <summary>
        /// 生成 HTML 摘要
        /// </summary>
        /// <param name="Suffix">文件类型</param>
        /// <param name="Subject">文件题名</param>
        /// <param name="CID">文件的CID</param>
        /// <param name="nIdx">文件的编号</param>
        /// <param name="State">状态</param>
        /// <param name="Sequence">排序值</param>
        /// <param name="TSubject">显示用</param>
        /// <param name="Size">记录大小</param>
        /// <returns>HTML链接</returns>
        public string F_GetLinkSubject(string Suffix, string Subject, long CID, string nIdx, short State, short Sequence, string TSubject, long Size)
        {
            // The anchor shows TSubject as given, for example "[2]" from
            // F_Get_File_Ext_LinkString. The tooltip is Subject, Suffix and the size in brackets,
            // for example "Report.doc(3 KB)".
            string tag = F_GetSataSubject(State, Subject, CID, Suffix, nIdx, "");
            Subject = "<a href='javascript:void(openfile(\"" + SerSVName + "\",\"" + SerDBName + "\",\"" + CID.ToString() + "|" + Sequence.ToString() + "\",\"" + Suffix + "\",window,0,\"\"))' cid='" + CID.ToString() + "' title='" + HttpUtility.HtmlEncode(Subject + Suffix + "(" + F_SizeToString(Size) + ")") + "' sv='" + SerSVName + "' db='" + SerDBName + "' suf='" + Suffix + "' nIdx='" + nIdx + "'>" + TSubject + "</a>";
            return Subject;
        }
        /// <summary>
        /// 将字节数转换为 KB MB 
        /// </summary>
        /// <param name="Size">字节数</param>
        /// <returns>返回字符串</returns>
        public string F_SizeToString(long Size)
        {
            // Sizes below 1024 give bytes with no space before "Byte", so 500 gives "500Byte".
            // Negative sizes also fall into this branch.
            if (Size < 1024)
            {
                return Size.ToString() + "Byte";
            }
            else if (Size < (1024 * 1024))
            {
                // Integer division truncates, so 1536 gives 1 and "1 KB", and 1048575 gives "1023
                // KB".
                Size = Convert.ToInt32(Size / 1024);
                return Size.ToString() + " KB";
            }
            else
            {
                // Also truncates, so 5000000 / 1048576 gives 4 and "4 MB". Sizes of a gigabyte or
                // more are still shown in MB.
                Size = Convert.ToInt32(Size / (1024 * 1024));
                return Size.ToString() + " MB";
            }
        }
        /// <summary>
        /// 根据状态更改Subject
        /// </summary>
        /// <param name="State"></param>
        /// <param name="Subject"></param>
        /// <param name="CID"></param>
        /// <param name="Suffix"></param>
        /// <param name="nIdx"></param>
        /// <param name="Rela"></param>
        /// <returns></returns>
        private string F_GetSataSubject(short State, string Subject, long CID, string Suffix, string nIdx, string Rela)
        {
            // The subject is HTML-encoded first, so the markup wrapped around it below is the only
            // raw HTML in the result.
            Subject = HttpUtility.HtmlEncode(Subject);
            // States 1 to 98 wrap the text in a bold element carrying the same cid, sv, db, suf,
            // nIdx and para attributes as the link. State 91 is also inside that range, so it gets
            // both the bold element and the red font.
            if (State > 0 && State < 99)
            {
                Subject = "<b cid='" + CID.ToString() + "' sv='" + SerSVName + "' db='" + SerDBName + "' suf='" + Suffix + "' nIdx='" + nIdx + "' para='" + HttpUtility.HtmlEncode(HttpContext.Current.Request.QueryString["type"]) + "'>" + Subject + "</b>";
            }
            if (State == 91)
            {
                Subject = "<font color='#ff0000'>" + Subject + "</font>";
            }
            // Only '#' suffixes are coloured by Rela, and only when Rela has at least two
            // characters. A first character of '1' gives dark red and '2' gives dark blue. The
            // font added last is the outermost, so an inner State 91 red is what the browser
            // shows.
            if (Suffix.Substring(0, 1) == "#")
            {
                if (Rela.Length > 1)
                {
                    if (Rela.Substring(0, 1) == "1")
                    {
                        Subject = "<font color='#990000'>" + Subject + "</font>";
                    }
                    else if (Rela.Substring(0, 1) == "2")
                    {
                        Subject = "<font color='#000099'>" + Subject + "</font>";
                    }
                }
            }
            return Subject;
        }
        /// <summary>
        /// 根据时间生成 NEW 标
        /// </summary>
        /// <param name="Date">时间</param>
        /// <returns>返回 HTML代码"<img border="0" src="images/new.gif">"</returns>
        private string F_IsNew(DateTime Date)
        {
            // Returns the NEW image when the date plus one day is still later than now. That
            // covers the last 24 hours, and any future date as well.
            if (Date.AddDays(1).CompareTo(DateTime.Now) > 0)
            {
                return "<img border='0' src='images/new.gif'>";
            }
            return "";
        }
        /// <summary>
        /// 得到根据关系产生的文字信息
        /// </summary>
        /// <param name="Suffix">文件的 Suffix</param>
        /// <param name="Rela">关系</param>
        /// <returns></returns>
        private string F_Rela(string Suffix, string Rela)
        {
            // Uses the same Rela test as F_GetSataSubject but returns a text label, "[登记]" for '1'
            // or "[办理]" for '2'. Otherwise it returns an empty string.
            string rela = string.Empty;
            if (Suffix.Substring(0, 1) == "#")
            {
                if (Rela.Length > 1)
                {
                    if (Rela.Substring(0, 1) == "1")
                    {
                        rela = "[登记]";
                    }
                    else if (Rela.Substring(0, 1) == "2")
                    {
                        rela = "[办理]";
                    }
                }
            }
            return rela;
        }
        /// <summary>
        /// 将datatable代表的数据集保存到系统模板目录下
        /// </summary>
        /// <param name="Dt">数据集</param>
        /// <param name="TableName">其实没用了</param>
        public  void F_SaveToXML(DataTable Dt, string TableName)
        {
            // The list file goes to the process's Templates special folder. The client address is
            // folded into the file name so two clients of one user keep separate lists.
            string UserPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Templates);
            string Ippath = HttpContext.Current.Request.UserHostAddress;
            // Replaces both dots and colons, so IPv4 and IPv6 addresses give a usable file name.
            Ippath = Ippath.Replace(".", "_").Replace(":", "_");
            // When GetFolderPath returns an empty string, the list goes to a FileTemp folder under
            // the application's physical path, which is created if missing.
            if (UserPath == string.Empty)
            {
                UserPath = HttpContext.Current.Request.PhysicalApplicationPath + "FileTemp";
            }
            if (!Directory.Exists(UserPath))
            {
                Directory.CreateDirectory(UserPath);
            }
            // Writes Dt.DataSet, not Dt alone. Dt must belong to a DataSet, or this line throws
            // NullReferenceException, and every table in that DataSet is written. WriteSchema
            // keeps column types, so Noid reads back as an integer for the range filter in
            // F_Get_PageData. Every caller here passes an empty TableName, so the name ends in
            // "_.XML".
            Dt.DataSet.WriteXml(UserPath + @"\" + UserUID.ToString() + "_" + Ippath + "_" + TableName + ".XML", XmlWriteMode.WriteSchema);
        }
        /// <summary>
        /// 返回数据集。
        /// 即调用系统模板目录下名为 “用户名_IP_TableName.xml”的文件。
        /// </summary>
        /// <param name="TableName">其实没用了</param>
        /// <returns>返回数据集</returns>
        public  DataTable F_ReadFormXML(string TableName)
        {
            // Reads the file written by F_SaveToXML, using the same folder rule and name.
            DataSet DS = new DataSet();
            string UserPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Templates);
            string Ippath = HttpContext.Current.Request.UserHostAddress;
            Ippath = Ippath.Replace(".", "_").Replace(":", "_");
            if (UserPath == string.Empty)
            {
                UserPath = HttpContext.Current.Request.PhysicalApplicationPath + "FileTemp";
            }
            // When the file does not exist, nothing is read, the DataSet has no tables and null is
            // returned. F_Temp_Find checks for that null.
            if (File.Exists(UserPath + @"\" + UserUID.ToString() + "_" + Ippath + "_" + TableName + ".XML"))
            {
                DS.ReadXml(UserPath + @"\" + UserUID.ToString() + "_" + Ippath + "_" + TableName + ".XML");
            }
            if (DS.Tables.Count > 0)
            {
                return DS.Tables[0];
            }
            else
            {
                return null;
            }
        }
        /// <summary>
        /// 获取当前用户权限组的防止恶意打开的权限值。
        /// </summary>
        /// <returns>返回打开的权限值。</returns>
        public string F_GetFinMj()
        {
            // 255 is the starting value and the value compared below. When GetFindMj returns 255,
            // the method returns a fixed message instead of a name.
            int MjID = 255;
            string MjName = "";
            ClTo_G.Cls_GetFindMj objGetFinMj = new ClTo_G.Cls_GetFindMj();
            ClTo_G.Cls_GetMjName objGetMjName = new ClTo_G.Cls_GetMjName();
            SqlConnection objSqlConn = new SqlConnection();
            objGetFinMj.OperationUid = UserUID;
            objGetFinMj.Password = UserPsw;
            objSqlConn = U_GetSqlDBconn();
            // The same open connection serves both the level lookup and the name lookup, and it is
            // closed only after both.
            MjID = objGetFinMj.GetFindMj(ref objSqlConn);
            if (MjID != 255)
            {
                objGetMjName.MjID = MjID;
                MjName = objGetMjName.GetMjName(ref objSqlConn);
            }
            else
            {
                MjName = "你没有超级检索权";
            }
            objSqlConn.Close();
            objSqlConn = null;
            return MjName;
        }
        /// <summary>
        /// 进行 Year 年以内的搜素。方法调用F_SuperSearch(CID, SearKey, ..., T1, T2, Order, XML)
        /// </summary>
        /// <param name="CID">文件的CID.字段类型为long</param>
        /// <param name="SearKey">搜索的关键词</param>
        /// <param name="OnlyArchive">只搜索归档文件 值为“true”or“false”</param>
        /// <param name="OnlyNOArchive">只搜索不归档文件值为“true”or“false”</param>
        /// <param name="OtherField">其他题录字段值为“true”or“false”</param>
        /// <param name="CateGory">全目录搜索值为“true”or“false”</param>
        /// <param name="Entry">全文搜索值为“true”or“false”</param>
        /// <param name="FullText">当前目录搜索值为“true”or“false”</param>
        /// <param name="Year">Year</param>
        /// <param name="Order">Order</param>
        /// <param name="XML">XML</param>
        /// <returns>返回目录列表</returns>
        public DataTable F_SuperSearch(long CID, string SearKey, bool OnlyArchive, bool OnlyNOArchive, bool OtherField, bool CateGory, bool Entry, bool FullText, int Year, string Order, short XML)
        {
            // The window is Year×365 days ending today, ignoring leap days, so Year 2 reaches back
            // 730 days. Both bounds are short date strings in the current culture, which
            // F_SuperSearch parses back with Convert.ToDateTime.
            string T1, T2;
            DateTime now = DateTime.Now;
            DateTime lastdt = now.AddDays(-365 * Year);
            T1 = lastdt.ToShortDateString();
            T2 = DateTime.Now.ToShortDateString();
            return F_SuperSearch(CID, SearKey, OnlyArchive, OnlyNOArchive, OtherField, CateGory, Entry, FullText, T1, T2, Order, XML);
        }
        /// <summary>
        /// 进行 Year 年以内的搜素。方法调用F_SuperSearch(CID, SearKey, ..., T1, T2, Order)
        /// </summary>
        /// <param name="CID">文件目录的CID,类型为long</param>
        /// <param name="SearKey">搜索的关键词</param>
        /// <param name="OnlyArchive">只搜索归档文件 值为“true”or“false”</param>
        /// <param name="OnlyNOArchive">只搜索不归档文件 值为“true”or“false”</param>
        /// <param name="OtherField">其他题录字段值为“true”or“false”</param>
        /// <param name="CateGory">全目录搜索值为“true”or“false”</param>
        /// <param name="Entry">全文搜索值为“true”or“false”</param>
        /// <param name="FullText">当前目录搜索值为“true”or“false”</param>
        /// <param name="Year">年份</param>
        /// <param name="Order">排序方式</param>
        /// <returns>返回目录列表</returns>
        public DataTable F_SuperSearch(long CID, string SearKey, bool OnlyArchive, bool OnlyNOArchive, bool OtherField, bool CateGory, bool Entry, bool FullText, int Year, string Order)
        {
            // Builds the same window as the previous overload, then calls the overload without
            // XML, which supplies -888.
            string T1, T2;
            DateTime now = DateTime.Now;
            DateTime lastdt = now.AddDays(-365 * Year);
            T1 = lastdt.ToShortDateString();
            T2 = DateTime.Now.ToShortDateString();
            return F_SuperSearch(CID, SearKey, OnlyArchive, OnlyNOArchive, OtherField, CateGory, Entry, FullText, T1, T2, Order);
        }
        /// <summary>
        /// 进行超级检索。
        /// </summary>
        /// <param name="CID">文件目录的CID,类型为long</param>
        /// <param name="SearKey">搜索的关键词</param>
        /// <param name="OnlyArchive">只搜索归档文件</param>
        /// <param name="OnlyNOArchive">只搜索不归档文件</param>
        /// <param name="OtherField">其他题录字段</param>
        /// <param name="CateGory">全目录搜索</param>
        /// <param name="Entry">全文搜索</param>
        /// <param name="FullText">当前目录搜索</param>
        /// <param name="T1">时间1</param>
        /// <param name="T2">时间2</param>
        /// <param name="Order">排序方式</param>
        /// <param name="XML">生成XML文件的标记</param>
        /// <returns>返回目录列表</returns>
        public  DataTable F_SuperSearch(long CID, string SearKey, bool OnlyArchive, bool OnlyNOArchive, bool OtherField, bool CateGory, bool Entry, bool FullText, string T1, string T2, string Order, short XML)
        {
            SearchValue SV = new SearchValue();
            SV.CID = CID;
            SV.SearchType = "SuperSearch";
            SV.SearKey = SearKey;
            SV.OnlyArchive = OnlyArchive;
            SV.OnlyNOArchive = OnlyNOArchive;
            SV.OtherField = OtherField;
            SV.CateGory = CateGory;
            SV.Entry = Entry;
            SV.FullText = FullText;
            SV.T1 = T1;
            SV.T2 = T2;
            SqlConnection objSqlConn = new SqlConnection();
            // Each flag becomes 0 or 1 first: OtherField→OF, CateGory→Cate, Entry→Rpt,
            // FullText→Catalog.
            short Catalog = 0;
            short OF = 0;
            short Cate = 0;
            short Rpt = 0;
            if (OtherField) OF = 1;
            if (CateGory) Cate = 1;
            if (Entry) Rpt = 1;
            if (FullText) Catalog = 1;
            // The archive filters only change values that are already set. With CateGory, Entry
            // and OnlyArchive all true, Cate and Rpt become 5. If both OnlyArchive and
            // OnlyNOArchive are true, the later block wins and gives 6.
            if (OnlyArchive)
            {
                if (CateGory) Cate = 5;
                if (Entry) Rpt = 5;
            }
            if (OnlyNOArchive)
            {
                if (CateGory) Cate = 6;
                if (Entry) Rpt = 6;
            }
            DataTable XTAG;
            ZaltaTro.ClTo_A.Cls_AllFind objF_Fri = new ZaltaTro.ClTo_A.Cls_AllFind();
            objF_Fri.CID = CID;
            // The names cross over: the query's Catalog field gets Rpt, built from Entry, and its
            // FullText field gets Catalog, built from FullText.
            objF_Fri.Catalog = Rpt;
            objF_Fri.CateGory = Cate;
            objF_Fri.FullText = Catalog;
            // A key starting with "(" and containing "like" is prefixed with "%%###"; every other
            // key, including one starting with "%" or shorter than two characters, passes
            // unchanged. A null SearKey throws at Length.
            if (SearKey.Length > 1)
            {
                if (SearKey.Substring(0, 1) == "(" && SearKey.LastIndexOf("like") != -1)
                {
                    objF_Fri.KeyX = "%%###" + SearKey;
                }
                else if (SearKey.Substring(0, 1) == "%")
                {
                    objF_Fri.KeyX = SearKey;
                }
                else
                {
                    objF_Fri.KeyX = SearKey;
                }
            }
            else
            {
                objF_Fri.KeyX = SearKey;
            }
            objF_Fri.OtherField = OF;
            objF_Fri.T1 = T1;
            // T2 must parse as a date. It is pushed to the last tick of that day, so rows dated
            // during the end day still match, and then formatted back as text in the current
            // culture.
            DateTime dt1 = Convert.ToDateTime(T2);
            T2 = dt1.AddDays(1).AddTicks(-1).ToString();
            objF_Fri.T2 = T2;
            objF_Fri.OperationUid = UserUID;
            objF_Fri.Password = UserPsw;
            objF_Fri.XML = XML;
            objF_Fri.StrOrder = Order;
            objSqlConn = new SqlConnection();
            objSqlConn = U_GetSqlDBconn();
            XTAG = objF_Fri.AllFind(ref objSqlConn);
            objSqlConn.Close();
            objSqlConn = null;
            // Called with an empty nIdx, so folder rows get Flids ".0", ".1" and so on. The
            // results then replace the stored list for paging.
            XTAG = F_ToXML_format(XTAG, "");
            F_SaveToXML(XTAG, "");
            return XTAG;
        }
        /// <summary>
        /// 进行超级检索。
        /// </summary>
        /// <param name="CID">文件目录的CID,类型为long</param>
        /// <param name="SearKey">搜索的关键词</param>
        /// <param name="OnlyArchive">只搜索归档文件 值为“true”or“false”</param>
        /// <param name="OnlyNOArchive">只搜索不归档文件 值为“true”or“false”</param>
        /// <param name="OtherField">其他题录字段值为“true”or“false”</param>
        /// <param name="CateGory">全目录搜索值为“true”or“false”</param>
        /// <param name="Entry">全文搜索值为“true”or“false”</param>
        /// <param name="FullText">当前目录搜索值为“true”or“false”</param>
        /// <param name="T1">时间1</param>
        /// <param name="T2">时间2</param>
        /// <param name="Order">排序方式</param>
        /// <returns>返回目录列表</returns>
        public  DataTable F_SuperSearch(long CID, string SearKey, bool OnlyArchive, bool OnlyNOArchive, bool OtherField, bool CateGory, bool Entry, bool FullText, string T1, string T2, string Order)
        {
            // Supplies -888 for XML, the same value the other loaders in this class pass.
            return F_SuperSearch(CID, SearKey, OnlyArchive, OnlyNOArchive, OtherField, CateGory, Entry, FullText, T1, T2, Order, -888);
        }
        /// <summary>
        /// 为使能进行正确的模糊搜索，写的替换方法。
        /// </summary>
        /// <param name="SearchStr">要搜索的语句</param>
        /// <returns>用[]包含 _和%的语句</returns>
        public string F_RepSearchStr(string SearchStr)
        {
            // '[' must be escaped before '_' and '^'. Otherwise the brackets added for those
            // characters would be escaped a second time. "a_b" gives "%a[_]b%", and "[x" gives
            // "%[[]x%".
            SearchStr = SearchStr.Replace("[", "[[]");
            SearchStr = SearchStr.Replace("_", "[_]");
            SearchStr = SearchStr.Replace("^", "[^]");
            return "%" + SearchStr + "%";
        }
        /// <summary>
        /// 进行 Year 年内资源搜索。调用F_AptitudeSearch(CID, SearKey, OtherField, CateGory, Entry, FullText, T1, T2, OrderStr)
        /// </summary>
        /// <param name="CID">文件的CID 类型为long</param>
        /// <param name="SearKey">搜索的关键词</param>
        /// <param name="OtherField">其他题录字段值为“true”or“false”</param>
        /// <param name="CateGory">全目录搜索值为“true”or“false”</param>
        /// <param name="Entry">全文搜索值为“true”or“false”</param>
        /// <param name="FullText">当前目录搜索值为“true”or“false”</param>
        /// <param name="Year">年份</param>
        /// <param name="OrderStr">排序方式</param>
        /// <returns>返回目录列表</returns>
        public DataTable F_AptitudeSearch(long CID, string SearKey, bool OtherField, bool CateGory, bool Entry, bool FullText, int Year, string OrderStr)
        {
            // The window is Year×365 days ending today. The short date strings are parsed again in
            // the nine-argument overload.
            string T1, T2;
            DateTime now = DateTime.Now;
            DateTime lastdt = now.AddDays(-365 * Year);
            T1 = lastdt.ToShortDateString();
            T2 = DateTime.Now.ToShortDateString();
            return F_AptitudeSearch(CID, SearKey, OtherField, CateGory, Entry, FullText, T1, T2, OrderStr);
        }
        /// <summary>
        /// 进行资源搜索。
        /// </summary>
        /// <param name="CID">文件目录的CID,类型为long</param>
        /// <param name="SearKey">搜索的关键词</param>
        /// <param name="OtherField">其他题录字段值为“true”or“false”</param>
        /// <param name="CateGory">全目录搜索值为“true”or“false”</param>
        /// <param name="Entry">全文搜索值为“true”or“false”</param>
        /// <param name="FullText">当前目录搜索值为“true”or“false”</param>
        /// <param name="T1">时间1</param>
        /// <param name="T2">时间2</param>
        /// <param name="OrderStr">排序方式</param>
        /// <returns></returns>
        public DataTable F_AptitudeSearch(long CID, string SearKey, bool OtherField, bool CateGory, bool Entry, bool FullText, string T1, string T2, string OrderStr)
        {
            SearchValue SV = new SearchValue();
            SV.SearchType = "AptitudeSearch";
            SV.SearKey = SearKey;
            SV.OtherField = OtherField;
            SV.CateGory = CateGory;
            SV.Entry = Entry;
            SV.FullText = FullText;
            SV.T1 = T1;
            SV.T2 = T2;
            SV.CID = CID;
            // The escaped pattern is used for Subject, Tag, Author, ZTC, FLH and Description
            // alike, with the search limited to folder CID.
            SearKey = F_RepSearchStr(SearKey);
            ZaltaTro.ClTo_F.Cls_FindCatalog objFindCatalog = new ZaltaTro.ClTo_F.Cls_FindCatalog();
            objFindCatalog.Subject = SearKey;
            objFindCatalog.FolderID = CID;
            objFindCatalog.Tag = SearKey;
            objFindCatalog.Author = SearKey;
            objFindCatalog.ZTC = SearKey;
            objFindCatalog.FLH = SearKey;
            objFindCatalog.Description = SearKey;
            objFindCatalog.RightCode = 4;
            objFindCatalog.TimeAfter = T1;
            DateTime dtm = Convert.ToDateTime(T2);
            // Extends the upper bound to the last tick of the given day, as F_SuperSearch does. T2
            // must parse as a date, or Convert.ToDateTime throws.
            T2 = dtm.AddDays(1).AddTicks(-1).ToString();
            objFindCatalog.TimeBefore = T2;
            // FullText is searched only when asked. OtherField sets OF11 to a fixed literal and
            // OF12 to the pattern.
            if (FullText) objFindCatalog.FullText = SearKey;
            if (OtherField)
            {
                objFindCatalog.OF11 = "!@#$%";
                objFindCatalog.OF12 = SearKey;
            }
            objFindCatalog.IsAndOR = 3;
            // ARC is 6 when both CateGory and Entry are set and 4 for CateGory alone. Entry alone
            // and neither flag both give 5.
            if (CateGory && Entry != false)
            {
                objFindCatalog.ARC = 6;
            }
            else
            {
                if (CateGory && !Entry)
                {
                    objFindCatalog.ARC = 4;
                }
                else
                {
                    objFindCatalog.ARC = 5;
                }
            }
            objFindCatalog.XML = -888;
            objFindCatalog.StrOrder = OrderStr;
            SqlConnection objSqlConn = new SqlConnection();
            objSqlConn = new SqlConnection();
            objSqlConn = U_GetSqlDBconn();
            DataTable XTAG = objFindCatalog.FindCatalog(ref objSqlConn);
            objSqlConn.Close();
            objSqlConn = null;
            XTAG = F_ToXML_format(XTAG, "");
            F_SaveToXML(XTAG, "");
            return XTAG;
        }
        /// <summary>
        /// 获取以前搜索的参数，用来再次加载参数。
        /// </summary>
        /// <param name="ValueName">参数的名字字符串</param>
        /// <returns>参数</returns>
        public  object F_GetLastSearch_Value(string ValueName)
        {
            // Keys are stored as "LastSearch"+ValueName in the current session. A name never set
            // returns null.
            return HttpContext.Current.Session["LastSearch" + ValueName];
        }
        /// <summary>
        /// 设置以前搜索的参数记录下来，有待以后从新加载。
        /// </summary>
        /// <param name="ValueName">参数的名字字符串</param>
        /// <param name="Value">参数值</param>
        public  void F_SetLastSearch_Value(string ValueName, object Value)
        {
            // Stores the value under the same prefixed key that F_GetLastSearch_Value reads, so
            // the names used here must match those read in F_AptitudeSearch_Order_By_LastSearch.
            HttpContext.Current.Session["LastSearch" + ValueName] = Value;
        }
        /// <summary>
        /// 按上次搜索参数重新搜索。
        /// </summary>
        /// <param name="OrderStr">排序方式</param>
        /// <returns>上次搜索的结果集</returns>
        public  DataTable F_AptitudeSearch_Order_By_LastSearch(string OrderStr)
        {
            ZaltaTro.ClTo_F.Cls_FindCatalog objFindCatalog = new ZaltaTro.ClTo_F.Cls_FindCatalog();
            // Each session value is applied only when present; other fields keep the query
            // object's defaults. String fields are cast directly and throw InvalidCastException if
            // a non-string was stored. Numeric fields go through Convert, so the string "4" works
            // there too.
            if (F_GetLastSearch_Value("Subject") != null) objFindCatalog.Subject = (string)F_GetLastSearch_Value("Subject");
            if (F_GetLastSearch_Value("FolderID") != null) objFindCatalog.FolderID = (long)Convert.ToInt64(F_GetLastSearch_Value("FolderID"));
            if (F_GetLastSearch_Value("Tag") != null) objFindCatalog.Tag = (string)F_GetLastSearch_Value("Tag");
            if (F_GetLastSearch_Value("Author") != null) objFindCatalog.Author = (string)F_GetLastSearch_Value("Author");
            if (F_GetLastSearch_Value("ZTC") != null) objFindCatalog.ZTC = (string)F_GetLastSearch_Value("ZTC");
            if (F_GetLastSearch_Value("FLH") != null) objFindCatalog.FLH = (string)F_GetLastSearch_Value("FLH");
            if (F_GetLastSearch_Value("Description") != null) objFindCatalog.Description = (string)F_GetLastSearch_Value("Description");
            if (F_GetLastSearch_Value("RightCode") != null) objFindCatalog.RightCode = Convert.ToInt16(F_GetLastSearch_Value("RightCode"));
            if (F_GetLastSearch_Value("TimeAfter") != null) objFindCatalog.TimeAfter = (string)F_GetLastSearch_Value("TimeAfter");
            if (F_GetLastSearch_Value("TimeBefore") != null) objFindCatalog.TimeBefore = (string)F_GetLastSearch_Value("TimeBefore");
            if (F_GetLastSearch_Value("FullText") != null) objFindCatalog.FullText = (string)F_GetLastSearch_Value("FullText");
            if (F_GetLastSearch_Value("OF11") != null) objFindCatalog.OF11 = (string)F_GetLastSearch_Value("OF11");
            if (F_GetLastSearch_Value("OF12") != null) objFindCatalog.OF12 = (string)F_GetLastSearch_Value("OF12");
            if (F_GetLastSearch_Value("OF21") != null) objFindCatalog.OF21 = (string)F_GetLastSearch_Value("OF21");
            if (F_GetLastSearch_Value("OF22") != null) objFindCatalog.OF22 = (string)F_GetLastSearch_Value("OF22");
            if (F_GetLastSearch_Value("OF31") != null) objFindCatalog.OF31 = (string)F_GetLastSearch_Value("OF31");
            if (F_GetLastSearch_Value("OF32") != null) objFindCatalog.OF32 = (string)F_GetLastSearch_Value("OF32");
            if (F_GetLastSearch_Value("OF41") != null) objFindCatalog.OF41 = (string)F_GetLastSearch_Value("OF41");
            if (F_GetLastSearch_Value("OF42") != null) objFindCatalog.OF42 = (string)F_GetLastSearch_Value("OF42");
            if (F_GetLastSearch_Value("OF51") != null) objFindCatalog.OF51 = (string)F_GetLastSearch_Value("OF51");
            if (F_GetLastSearch_Value("OF52") != null) objFindCatalog.OF52 = (string)F_GetLastSearch_Value("OF52");
            if (F_GetLastSearch_Value("QZH") != null) objFindCatalog.QZH = (string)F_GetLastSearch_Value("QZH");
            if (F_GetLastSearch_Value("ArchiveNO") != null) objFindCatalog.ArchiveNO = (string)F_GetLastSearch_Value("ArchiveNO");
            if (F_GetLastSearch_Value("BGQX") != null) objFindCatalog.BGQX = Convert.ToInt32(F_GetLastSearch_Value("BGQX"));
            if (F_GetLastSearch_Value("Emergency") != null) objFindCatalog.Emergency = (string)F_GetLastSearch_Value("Emergency");
            if (F_GetLastSearch_Value("GeogID") != null) objFindCatalog.GeogID = (string)F_GetLastSearch_Value("GeogID");
            if (F_GetLastSearch_Value("MjID") != null) objFindCatalog.MjID = (short)Convert.ToInt16(F_GetLastSearch_Value("MjID"));
            if (F_GetLastSearch_Value("Suffix") != null) objFindCatalog.Suffix = (string)F_GetLastSearch_Value("Suffix");
            if (F_GetLastSearch_Value("IsAndOR") != null) objFindCatalog.IsAndOR = (short)Convert.ToInt16(F_GetLastSearch_Value("IsAndOR"));
            if (F_GetLastSearch_Value("ARC") != null) objFindCatalog.ARC = (short)Convert.ToInt16(F_GetLastSearch_Value("ARC"));
            // Runs the restored query with the new OrderStr, then numbers and stores the result
            // the same way as a fresh search.
            objFindCatalog.XML = -888;
            objFindCatalog.StrOrder = OrderStr;
            SqlConnection objSqlConn = new SqlConnection();
            objSqlConn = new SqlConnection();
            objSqlConn = U_GetSqlDBconn();
            DataTable XTAG = objFindCatalog.FindCatalog(ref objSqlConn);
            objSqlConn.Close();
            objSqlConn = null;
            XTAG = F_ToXML_format(XTAG, "");
            F_SaveToXML(XTAG, "");
            return XTAG;
        }
        /// <summary>
        /// 进行流程状态搜素。
        /// </summary>
        /// <param name="CID">文件目录的CID字段类型为long</param>
        /// <param name="Jyed">是否是 已经经由你的 文件JYED = 1</param>
        /// <param name="Jying">是否是 正在经由你的 文件JYING = 1</param>
        /// <param name="CateGory">CateGory</param>
        /// <param name="Entry">Entry</param>
        /// <param name="Pzed">已经过你过的文件</param>
        /// <param name="Pzing">正在经由你过的文件</param>
        /// <param name="CName">签收人</param>
        /// <param name="StartDate">开始时间</param>
        /// <param name="EndDate">结束时间</param>
        /// <returns>返回目录列表</returns>
        public  DataTable F_ProcessStates(long CID, bool Jyed, bool Jying, bool CateGory, bool Entry, short Pzed, short Pzing, string CName, DateTime StartDate, DateTime EndDate)
        {
            // Each flag pair folds into one code: Jyed adds 1 and CateGory adds 10, so mJyed is 0,
            // 1, 10 or 11. mJying is built the same way from Jying and Entry.
            short mJyed = 0;
            short mJying = 0;
            if (Jyed) mJyed = 1;
            if (CateGory) mJyed = (short)(mJyed + 10);
            if (Jying) mJying = 1;
            if (Entry) mJying = (short)(mJying + 10);
            ZaltaTro.ClTo_F.Cls_FindCL objFCL = new ZaltaTro.ClTo_F.Cls_FindCL();
            objFCL.Jyed = mJyed;
            objFCL.Jying = mJying;
            objFCL.Pzed = Pzed;
            objFCL.Pzing = Pzing;
            objFCL.CID = CID;
            objFCL.CName = CName;
            objFCL.StartDate = StartDate;
            objFCL.EndDate = EndDate;
            objFCL.OperationUid = UserUID;
            objFCL.Password = UserPsw;
            objFCL.XML = -888;
            SqlConnection objSqlConn = new SqlConnection();
            objSqlConn = U_GetSqlDBconn();
            DataTable XTAG = objFCL.FindCL(ref objSqlConn);
            objSqlConn.Close();
            objSqlConn = null;
            XTAG = F_ToXML_format(XTAG, "");
            F_SaveToXML(XTAG, "");
            return XTAG;
        }
        /// <summary>
        /// 自动进行排序操作。
        /// 自动设置一下每一个目录列表中的文件或目录记录的Tier_Sequence的值，以进行预排序。
        /// </summary>
        /// <param name="CID">文件目录的CID,类型为long</param>
        /// <param name="FieldName1">排序字段1</param>
        /// <param name="Sequence1">排序方式1</param>
        /// <param name="FieldName2">排序字段2</param>
        /// <param name="Sequence2">排序方式2</param>
        public void F_AutoTier_Sequence(long CID, string FieldName1, bool Sequence1, string FieldName2, bool Sequence2)
        {
            // Builds a DataView sort string. ("Subject", true, "FileDate", false) gives
            // "Subject,FileDate desc". An empty first field with a second one gives only the
            // second, with no leading comma.
            string Sort = string.Empty;
            if (FieldName1 != string.Empty)
            {
                Sort = FieldName1;
                if (Sequence1 == false)
                {
                    Sort += " desc";
                }
            }
            if (FieldName2 != string.Empty)
            {
                Sort += (Sort != string.Empty ? "," : "") + FieldName2;
                if (Sequence2 == false)
                {
                    Sort += " desc";
                }
            }
            // Uses the plain overload, so the stored page list is not replaced while positions are
            // computed.
            DataTable File = F_OpenCategory(CID);
            SqlConnection objSqlConn;
            objSqlConn = U_GetSqlDBconn();
            // Closing the connection here does not stop the adapter: Fill and Update open a closed
            // connection themselves and close it again afterwards.
            SqlDataAdapter objSqlDA = new SqlDataAdapter("Select * From FileTemp", objSqlConn);
            objSqlConn.Close();
            objSqlConn = null;
            // Sorts the folder's rows in memory. An empty Sort keeps the order OpenCategory
            // returned.
            DataView DV = new DataView(File, "", Sort, DataViewRowState.CurrentRows);
            DataSet FileTemp = new DataSet();
            // The command builder supplies the INSERT command that Update needs for the rows added
            // below.
            SqlCommandBuilder sb = new SqlCommandBuilder(objSqlDA);
            // Fill loads the FileTemp table so its schema is known. New rows are then added to
            // that table.
            objSqlDA.Fill(FileTemp);
            for (int i = 0; i < DV.Count; i++)
            {
                DataRow DR = FileTemp.Tables[0].NewRow();
                DR["ID"] = DV[i]["ID"];
                DR["UID"] = UserUID;
                // Size holds the 1-based position in the sorted order, so the third sorted row
                // gets 3. Each row is tagged with the current UID and Batch -888.
                DR["Size"] = i + 1;
                DR["Batch"] = -888;
                FileTemp.Tables[0].Rows.Add(DR);
            }
            objSqlDA.Update(FileTemp);
            // Runs after Update, so the staged rows are already in FileTemp when P_ReFieldValue is
            // asked to set Mult_Tier_Sequence for this folder.
            P_ReFieldValue(CID, "Mult_Tier_Sequence", "");
        }
        /// <summary>
        /// 对一个结果集进行试图能看到的查找,用缩写似乎不太清晰。
        /// </summary>
        /// <param name="Columns">查看什么列</param>
        /// <param name="Value">查什么值</param>
        /// <returns>返回数据集</returns>
        public  DataTable F_Temp_Find(string Columns, string Value)
        {
            // Searches within the stored list. With no stored file, it returns an empty table and
            // leaves the file as it is.
            DataTable FileTemp = F_ReadFormXML("");
            if (FileTemp == null) return new DataTable();
            DataSet ds = new DataSet();
            // Clone copies only the schema, so the result has the stored list's columns and no
            // rows.
            DataTable XmlDt = (DataTable)FileTemp.Clone();
            for (int i = 0; i < FileTemp.Rows.Count; i++)
            {
                DataTable Temp = new DataTable();
                // Fetches the full catalog row for each stored ID, because the stored list may
                // hold only ID, Noid and Flid. P_GetCatalog must return a row for every ID, and
                // Merge collects them into one table.
                Temp = P_GetCatalog(Convert.ToInt64(FileTemp.Rows[i]["ID"]));
                Temp.Columns.Add(new DataColumn("Flid", Type.GetType("System.String")));
                Temp.Rows[0]["Flid"] = (string)FileTemp.Rows[i]["Flid"];
                ds.Merge(Temp);
            }
            if (Value != null)
            {
                // Doubles single quotes so the value stays inside the filter literal, so "it's"
                // becomes "it''s".
                Value = Value.Replace("'", "''");
            }
            // A stored list with no rows leaves ds without tables, so the empty clone is returned
            // and nothing is saved.
            if (ds.Tables.Count == 0) return XmlDt;
            DataRow[] found;
            if (Columns.ToUpper() != "ALL")
            {
                // Select uses DataTable filter syntax, where like '*v*' matches v anywhere in the
                // field. A Columns value of "ALL" (any case) searches six text fields joined by
                // or.
                found = ds.Tables[0].Select(Columns + " like '*" + Value + "*'");
            }
            else
            {
                found = ds.Tables[0].Select("(Subject like '*" + Value + "*') or (Tag like '*" + Value + "*') or (Author like '*" + Value + "*') or (ZTC like '*" + Value + "*') or (FLH like '*" + Value + "*') or (Description like '*" + Value + "*')");
            }
            for (int i = 0; i < found.Length; i++)
            {
                // The three values fill the first three columns of the cloned schema, in order.
                // Matches are renumbered from 0, and their Flid becomes "null".
                object[] rowValues = new object[] { found[i]["ID"], i, "null" };
                XmlDt.Rows.Add(rowValues);
            }
            XmlDt.AcceptChanges();
            // XmlDt is put into a DataSet because F_SaveToXML writes Dt.DataSet. The matches then
            // replace the stored list, so paging shows them.
            DataSet dsa = new DataSet();
            dsa.Tables.Add(XmlDt);
            this.F_SaveToXML(XmlDt, "");
            return XmlDt;
        }
        /// <summary>
        /// 排列查找。
        /// </summary>
        /// <param name="OrderStr">排序方式。样式如下："Subject ASC,FileDate desc"</param>
        /// <returns>返回结果集</returns>
        public  DataTable F_Temp_Order(string OrderStr)
        {
            // Reorders the stored list. Unlike F_Temp_Find, there is no null check on the file and
            // no empty check before ds.Tables[0] is used below.
            DataTable FileTemp = F_ReadFormXML("");
            DataSet ds = new DataSet();
            DataTable XmlDt = (DataTable)FileTemp.Clone();
            for (int i = 0; i < FileTemp.Rows.Count; i++)
            {
                DataTable Temp = new DataTable();
                Temp = P_GetCatalog(Convert.ToInt64(FileTemp.Rows[i]["ID"]));
                Temp.Columns.Add(new DataColumn("Flid", Type.GetType("System.String")));
                Temp.Rows[0]["Flid"] = (string)FileTemp.Rows[i]["Flid"];
                ds.Merge(Temp);
            }
            // OrderStr uses DataView sort syntax, for example "Subject ASC,FileDate desc", and may
            // name any catalog column because the full rows were fetched.
            DataView DV = new DataView(ds.Tables[0], "", OrderStr, DataViewRowState.CurrentRows);
            for (int i = 0; i < DV.Count; i++)
            {
                DataRow DR = XmlDt.NewRow();
                DR["ID"] = DV[i]["ID"];
                // Noid is renumbered in the new order, so F_Get_PageData's Noid range follows that
                // order. Flid is carried over unchanged.
                DR["Noid"] = i;
                DR["Flid"] = DV[i]["Flid"];
                XmlDt.Rows.Add(DR);
            }
            XmlDt.AcceptChanges();
            DataSet dsa = new DataSet();
            dsa.Tables.Add(XmlDt);
            this.F_SaveToXML(XmlDt, "");
            return XmlDt;
        }
        #endregion
        #endregion

        #region 附件相关
        /// <summary>
        /// 返回附件的信息。从“File_Ext”表中找。
        /// </summary>
        /// <param name="CID">附件的CID，类型为long</param>
        /// <returns>附件的信息</returns>
        public  DataTable F_GetFile_Ext(long CID)
        {
            // Runs the Cls_GetFile_Ext query for CID with the user's credentials and returns the
            // table as produced, with no numbering and nothing stored.
            ClTo_G.Cls_GetFile_Ext objGetFile_Ext = new ClTo_G.Cls_GetFile_Ext();
            objGetFile_Ext.CID = CID;
            objGetFile_Ext.OperationUid = UserUID;
            objGetFile_Ext.Password = UserPsw;
            SqlConnection objSqlConn = new SqlConnection();
            objSqlConn = U_GetSqlDBconn();
            DataTable XTAG = objGetFile_Ext.GetFile_ext(ref objSqlConn);
            objSqlConn.Close();
            objSqlConn = null;
            return XTAG;
        }
        /// <summary>
        /// 返回附件的信息。从“File_List”表中找。
        /// </summary>
        /// <param name="CID">附件的CID，类型为long</param>
        /// <returns>附件的信息</returns>
        public  DataTable F_GetFile_List(long CID)
        {
            // Same pattern as F_GetFile_Ext, using the Cls_GetFileList query.
            ClTo_G.Cls_GetFileList objGetFileList = new ClTo_G.Cls_GetFileList();
            objGetFileList.CID = CID;
            objGetFileList.OperationUid = UserUID;
            objGetFileList.Password = UserPsw;
            SqlConnection objSqlConn = new SqlConnection();
            objSqlConn = U_GetSqlDBconn();
            DataTable XTAG = objGetFileList.GetFileList(ref objSqlConn);
            objSqlConn.Close();
            objSqlConn = null;
            return XTAG;
        }
        /// <summary>
        /// 返回附件的 HTML
        /// </summary>
        /// <param name="CID">CID</param>
        /// <param name="Table">"Ext" or "List"</param>
        /// <returns>返回附件的HTML</returns>
        public  DataTable F_GetFile_htm(long CID, string Table)
        {
            DataTable XTAG;
            // Only the exact string "Ext" selects the File_Ext source. Any other value, including
            // "ext", reads the list source.
            if (Table == "Ext")
            {
                XTAG = F_GetFile_Ext(CID);
            }
            else
            {
                XTAG = F_GetFile_List(CID);
            }
            XTAG.Columns.Add(new DataColumn("HtmlSubject", Type.GetType("System.String")));
            XTAG.Columns.Add(new DataColumn("HtmlDate", Type.GetType("System.String")));

            for (int i = 0; i < XTAG.Rows.Count; i++)
            {
                // Rows are keyed by their CID column, and each link uses the Sequence overload so
                // attachments of one file stay distinct. Suffix, Subject, Sequence and FileDate
                // must be non-null.
                long ID = Convert.ToInt64(XTAG.Rows[i]["CID"]);
                string Suffix = (string)XTAG.Rows[i]["Suffix"];
                string Subject = (string)XTAG.Rows[i]["Subject"];
                short Sequence = Convert.ToInt16(XTAG.Rows[i]["Sequence"]);
                XTAG.Rows[i]["HtmlSubject"] = F_GetImg(Suffix, 0, 0, 0, "") + F_GetLinkSubject(Suffix, Subject, ID, "", (short)0, Sequence);
                DateTime dtm = (DateTime)XTAG.Rows[i]["FileDate"];
                XTAG.Rows[i]["HtmlDate"] = dtm.ToShortDateString();
            }
            XTAG.AcceptChanges();
            return XTAG;
        }
        /// <summary>
        /// 返回附件的HTML String
        /// </summary>
        /// <param name="CID">CID</param>
        /// <returns>返回附件的HTML String</returns>
        public string F_Get_File_Ext_LinkString(long CID)
        {
            string LinkStr = string.Empty;
            // The catalog row for CID must exist. A '#' suffix marks a folder-like entry, which
            // gets an empty string because only real files carry attachments here.
            DataTable Dt = P_GetCatalog(CID);
            if (Dt.Rows[0]["Suffix"].ToString().Substring(0, 1) == "#")
            {
                return LinkStr;
            }
            DataTable BGSXs = F_GetFile_Ext(CID);
            if (BGSXs != null)
            {
                // The filter keeps attachments whose suffix starts with '.', leaving out '#'
                // entries.
                DataView DV = new DataView(BGSXs, "suffix like '.*'", "", DataViewRowState.CurrentRows);
                // The loop stops after index 5, so at most six links are added. The "附件:" label
                // comes before the first link.
                for (int x = 0; x < DV.Count && x <= 5; x++)
                {
                    if (x == 0)
                    {
                        LinkStr += "&nbsp;&nbsp;附件:";
                    }
                    long ID = Convert.ToInt64(DV[x]["CID"]);
                    string Suffix = (string)DV[x]["Suffix"];
                    string Subject = (string)DV[x]["Subject"];
                    int Size = Convert.ToInt32(DV[x]["size"]);
                    short Sequence = Convert.ToInt16(DV[x]["Sequence"]);
                    // Each link shows its 1-based position, "[1]", "[2]" and so on, with the
                    // attachment's subject, suffix and size in the tooltip.
                    LinkStr = LinkStr + F_GetLinkSubject(Suffix, Subject, ID, "", (short)0, Sequence, "[" + (x + 1).ToString() + "]", Size) + " ";
                }
                // The ellipsis is appended once the filtered view holds five or more attachments.
                if (DV.Count >= 5)
                {
                    LinkStr += "...";
                }
            }
            return LinkStr;
        }
        #endregion

        #region 分页

        #region  获取一个页
        /// <summary>
        /// 获取一个页。
        /// </summary>
        /// <param name="CID">文件目录的CID。CID=-1时读取TemData，CID=0时读取检索系统。</param>
        /// <param name="nIdx">文件编号</param>
        /// <param name="PageSize">文件的页数。如PageSize=25时，每页显示25条数据。</param>
        /// <param name="PageIndex">页码</param>
        /// <returns>分页用的需要的的信息</returns>
        public  PageDate F_Get_PageDate(long CID, string nIdx, int PageSize, int PageIndex)
        {
            // CID below zero pages the stored list, CID 0 loads and stores the organisation
            // folders, and any other CID opens that folder, which also replaces the stored list.
            int DataCount = 0;
            int PageCount = 0;
            DataTable XML_dt;
            if (CID < 0)
            {
                XML_dt = F_ReadFormXML("");
            }
            else
            {
                if (CID == 0)
                {
                    XML_dt = F_GetOrg(nIdx);
                }
                else
                {
                    XML_dt = F_OpenCategory(CID, nIdx);
                }
            }
            DataCount = XML_dt.Rows.Count;
            // With 53 rows and PageSize 25: 53/25 is 2, and the remainder of 3 adds a page, so
            // PageCount is 3. A PageSize of 0 throws DivideByZeroException.
            PageCount = DataCount / PageSize;
            int idx = PageIndex;
            if (DataCount % PageSize > 0)
            {
                PageCount++;
            }
            // Clamps the page: PageIndex 5 with 3 pages becomes 2, and a negative index becomes 0.
            // With no rows, PageCount is 0 and idx ends at -1, which selects nothing.
            if (idx < 0)
            {
                idx = 0;
            }
            if (idx > PageCount - 1)
            {
                idx = PageCount - 1;
            }
            // For page 2 of 25 rows out of 53, From is 50 and To is capped at 53. Rows with Noid
            // 50 to 52 are selected.
            int From = F_Get_From(idx, PageSize);
            int To = F_Get_To(idx, PageSize, DataCount);
            // The page table's DefaultView is returned together with the row count, page count and
            // the clamped page index.
            return new PageDate{DataCount = DataCount, PageCount = PageCount, Date_Table = F_Get_PageData(XML_dt, From, To).DefaultView, PageIndex = idx};
        }
        /// <summary>
        /// 通过把一个数据集分出一部分来得到每页的Date.
        /// 像数据库分页查询一样写的比较少调用的方法。
        /// </summary>
        /// <param name="Dt_XML">当前的文件的列表，如搜索列表</param>
        /// <param name="From">显示的开始位置</param>
        /// <param name="To">显示的最终位置</param>
        /// <returns>返回的每页的数据</returns>
        private DataTable F_Get_PageData(DataTable Dt_XML, int From, int To)
        {
            DataTable XML_dt = Dt_XML;
            // Selects by the stored Noid values, inclusive at both ends, so the source table must
            // carry Noid from F_ToXML_format or F_Temp_Order.
            DataRow[] XML_DR = XML_dt.Select("Noid>=" + From + " and Noid<=" + To);
            DataSet ds = new DataSet();
            if (XML_DR.Length > 0)
            {
                for (int i = 0; i < XML_DR.Length; i++)
                {
                    DataTable Temp = new DataTable();
                    // Each selected ID is fetched again as a full catalog row, and Flid is copied
                    // onto it. P_GetCatalog must return a row for every ID.
                    Temp = P_GetCatalog(Convert.ToInt64(XML_DR[i]["ID"]));
                    Temp.Columns.Add(new DataColumn("Flid", Type.GetType("System.String")));
                    Temp.Rows[0]["Flid"] = (string)XML_DR[i]["Flid"];
                    ds.Merge(Temp);
                }
            }
            DataTable PageData = new DataTable();
            // If no rows fell in the range, the result is an empty DataTable with no columns.
            if (ds.Tables.Count > 0)
            {
                PageData = F_AddnIdxColumns(ds.Tables[0]);
            }
            return PageData;
        }
        /// <summary>
        /// 得到开始位置。
        /// </summary>
        /// <param name="PageIndex">页码</param>
        /// <param name="PageSize">文件的页数。如PageSize=25时，每页显示25条数据。</param>
        /// <returns>返回值</returns>
        private int F_Get_From(int PageIndex, int PageSize)
        {
            // The page index is 0-based, so page 2 with PageSize 25 starts at Noid 50.
            int From = PageIndex * PageSize;
            return From;
        }
        /// <summary>
        /// 得到终止位置。
        /// </summary>
        /// <param name="PageIndex">页码</param>
        /// <param name="PageSize">文件的页数。如PageSize=25时，每页显示25条数据。</param>
        /// <param name="DataCount">总的文件个数</param>
        /// <returns>返回值</returns>
        private int F_Get_To(int PageIndex, int PageSize, int DataCount)
        {
            // Page 2 with PageSize 25 gives 74. The value is capped at DataCount, so 53 rows give
            // 53.
            int To = ((PageIndex + 1) * PageSize) - 1;
            if (To > DataCount) To = DataCount;
            return To;
        }
        /// <summary>
        /// 为了翻页而返回已经组织好的页面。
        /// </summary>
        /// <param name="nIdx">文件号</param>
        /// <returns>返回组织好的页面</returns>
        private  DataTable F_GetOrg(string nIdx)
        {
            // Loads the organisation category list with the user's credentials and keeps only the
            // '#OrgCategory' rows.
            DataTable XTAG;
            ZaltaTro.ClTo_G.Cls_GetOrgCategory objGetOrgCategory = new ZaltaTro.ClTo_G.Cls_GetOrgCategory();
            SqlConnection objSqlConn = new SqlConnection();
            objSqlConn = U_GetSqlDBconn();
            objGetOrgCategory.OperationUid = UserUID;
            objGetOrgCategory.Password = UserPsw;
            XTAG = objGetOrgCategory.GetOrgCategory(ref objSqlConn);
            objSqlConn.Close();
            objSqlConn = null;
            DataRow[] myDataRows = XTAG.Select("Suffix='#OrgCategory'");
            DataSet ds = new DataSet();
            DataTable Dt = XTAG.Clone();
            // Dt is placed in a DataSet first, because F_SaveToXML writes through Dt.DataSet.
            ds.Tables.Add(Dt);
            for (int i = 0; i < myDataRows.Length; i++)
            {
                // Rows are copied through ItemArray because a DataRow can belong to only one
                // table.
                Dt.Rows.Add(myDataRows[i].ItemArray);
            }
            // Every kept row is '#OrgCategory', which F_IsVSuf accepts, so each one gets a Flid of
            // nIdx plus its position: "5.0", "5.1" and so on.
            Dt = F_ToXML_format(ds.Tables[0], nIdx);
            F_SaveToXML(Dt, "");
            return Dt;
        }
        #endregion
        #endregion
        #region 批量更改分页
        /// <summary>
        /// 批量全改: Over 指将整个字段的值替换为 新值；OverF 指将查找的字段的内容替换为 新值；Remove 指移除查找内容。
        /// </summary>
        /// <param name="CIDs">文件号数组</param>
        /// <param name="ColumnsName">列的名字</param>
        /// <param name="OldText">原始的</param>
        /// <param name="NewText">新的</param>
        /// <param name="Type">类型, Over 指将整个字段的值替换为 新值；Remove 指移除查找内容。</param>
        public  void F_BatchUpdate(long[] CIDs, string ColumnsName, string OldText, string NewText, BatchUpdate_Type Type)
        {
            // Applies the single-CID update to each entry in turn. Each CID is checked on its own,
            // and entries equal to 0 are skipped.
            for (int i = 0; i < CIDs.Length; i++)
            {
                F_BatchUpdate(CIDs[i], ColumnsName, OldText, NewText, Type);
            }
        }
        /// <summary>
        /// 批量全改: Over 指将整个字段的值替换为 新值；OverF 指将查找的字段的内容替换为 新值；Remove 指移除查找内容。
        /// </summary>
        /// <param name="CID">文件的CID</param>
        /// <param name="ColumnsName">列的名字</param>
        /// <param name="OldText">原始的</param>
        /// <param name="NewText">新的</param>
        /// <param name="Type">类型, Over 指将整个字段的值替换为 新值；Remove 指移除查找内容。</param>
        public void F_BatchUpdate(long CID, string ColumnsName, string OldText, string NewText, BatchUpdate_Type Type)
        {
            // A CID of 0 is ignored.
            if (CID == 0) return;
            // BGQX and MjID hold IDs, so the text values are turned into IDs through
            // GARRAVEX_Table first. An empty OldText sets the new ID on every CID.
            if (ColumnsName == "BGQX")
            {
                GARRAVEX_Table objGARRAVEX_Table = new GARRAVEX_Table();
                if (OldText == "")
                {
                    P_ReFieldValue(CID, ColumnsName, objGARRAVEX_Table.T_Get_BGQXID(NewText).ToString());
                    return;
                }
                else
                {
                    int IDX;
                    IDX = objGARRAVEX_Table.T_Get_BGQXID(OldText);
                    // Both sides are compared as strings. The field changes only when its current
                    // value equals the ID of OldText.
                    if (IDX.ToString() == F_Get_Catalog_Columns_Value(CID, ColumnsName).ToString())
                    {
                        P_ReFieldValue(CID, ColumnsName, objGARRAVEX_Table.T_Get_BGQXID(NewText).ToString());
                        return;
                    }
                }
            }
            else if (ColumnsName == "MjID")
            {
                // Same rule as BGQX, using T_Get_MJID for the text-to-ID lookup.
                GARRAVEX_Table objGARRAVEX_Table = new GARRAVEX_Table();
                if (OldText == "")
                {
                    P_ReFieldValue(CID, ColumnsName, objGARRAVEX_Table.T_Get_MJID(NewText).ToString());
                    return;
                }
                else
                {
                    short IDX;
                    IDX = objGARRAVEX_Table.T_Get_MJID(OldText);
                    if (IDX.ToString() == F_Get_Catalog_Columns_Value(CID, ColumnsName).ToString())
                    {
                        P_ReFieldValue(CID, ColumnsName, objGARRAVEX_Table.T_Get_MJID(NewText).ToString());
                        return;
                    }
                }
            }
            else
            {
                // For other columns, an empty OldText overwrites the field with NewText on every
                // CID.
                if (OldText == "")
                {
                    P_ReFieldValue(CID, ColumnsName, NewText);
                    return;
                }
                if (Type == BatchUpdate_Type.Over)
                {
                    // Over replaces the whole field once OldText appears anywhere in it:
                    // "abc-old-x" with OldText "old" becomes NewText.
                    if (F_Get_Catalog_Columns_Value(CID, ColumnsName).ToString().IndexOf(OldText) != -1)
                    {
                        P_ReFieldValue(CID, ColumnsName, NewText);
                        return;
                    }
                }
                else if (Type == BatchUpdate_Type.Remove)
                {
                    // Remove replaces each occurrence: "abc-old-x" with OldText "old" and an empty
                    // NewText becomes "abc--x". A Type other than Over or Remove changes nothing
                    // here.
                    if (F_Get_Catalog_Columns_Value(CID, ColumnsName).ToString().IndexOf(OldText) != -1)
                    {
                        P_ReFieldValue(CID, ColumnsName, F_Get_Catalog_Columns_Value(CID, ColumnsName).ToString().Replace(OldText, NewText));
                        return;
                    }
                }
            }
        }
        #endregion

    }
}
