/*
 * Creates a catalog record for a new file inside a folder, then stores the file's content against
 * the new record's ID. Each public AF_NewFile method first calls AF_Add_Catalog, which copies
 * values from the folder (AF_GetPre), fills defaults, inserts the record and links the folder's
 * other-field references to it; the method then writes the bytes with its suffix. All steps share
 * the single AddFile_Cat object, so ToFolderID and any other values must be set before an
 * AF_NewFile call.
 */
using System;
using System.IO;
using System.Data;
using System.Web;
using System.Data.SqlClient;
using System.Text;
using static ZaltaTro.ClTo_A;
using static ZaltaTro.ClTo_D;
using static ZaltaTro.ClTo_G;
using static ZaltaTro.ClTo_L;
using static ZaltaTro.ClTo_P;
using static ZaltaTro.ClTo_R;
using static ZaltaTro.ClTo_S;
using static ZaltaTro.ClTo_U;
namespace GARRAVEXLibrary
{
    public class GARRAVEX_Add_File : GARRAVEX_Public
    {
        #region 属性定义

        /// <summary>
        /// Assigning Catalog replaces the whole shared object, discarding anything set earlier
        /// through the Cat_ setters.
        /// </summary>
        public Cls_AddFile Catalog
        {
            get { return this.AddFile_Cat; } 
            set { this.AddFile_Cat = value; }
        }

        /// <summary>
        /// These write-only setters forward into the shared catalog object; Cat_ToFolderID is
        /// required, because AF_GetPre looks up the folder by it.
        /// </summary>
        public string Cat_Subject { set { AddFile_Cat.Subject = value; } }
        public string Cat_Suffix { set { AddFile_Cat.Suffix = value; } }
        public long Cat_ToFolderID { set { AddFile_Cat.ToFolderID = value; } }
        #endregion

        #region 变量定义
        Cls_AddFile AddFile_Cat = new Cls_AddFile();
        #endregion

        #region 子程调用
        public GARRAVEX_Add_File()
        { 
        }
        #endregion

        #region 私有变量


        #region AF_Add_Catalog	增加一个文件
        private Int64 AF_Add_Catalog()
        {

            // Folder values are loaded before the defaults, so a folder BGQX wins; a folder with
            // an empty BGQX and a caller who left BGQX at 0 gets 1.
            AF_GetPre();

            if (AddFile_Cat.Emergency == null) { AddFile_Cat.Emergency = "普通"; }
            if (AddFile_Cat.MjID == 0) { AddFile_Cat.MjID = 5; }
            if (AddFile_Cat.FileDate == null) { AddFile_Cat.FileDate = DateTime.Now.ToShortDateString(); }
            if (AddFile_Cat.BGQX == 0) { AddFile_Cat.BGQX = 1; }
            if (AddFile_Cat.State == 0) { AddFile_Cat.State = 3; }
            if (AddFile_Cat.Pages == 0) { AddFile_Cat.Pages = 1; }
            if (AddFile_Cat.Quantity == 0) { AddFile_Cat.Quantity = 1; }
            AddFile_Cat.Operation = "新建";

            AddFile_Cat.OperationUid = UserUID;
            AddFile_Cat.Password = UserPsw;

            SqlConnection cn = U_GetSqlDBconn();
            DataTable dt = AddFile_Cat.AddFile(ref cn);
            cn.Close(); cn = null;

            // The copy needs the new ID, so it runs only after the insert; the source is the
            // folder (ToFolderID) and the target is the new record.
            AF_UpdateOtherFieldRefers(AddFile_Cat.ToFolderID, Convert.ToInt64(dt.Rows[0]["ID"]));
            return Convert.ToInt64(dt.Rows[0]["ID"]);
        }


        private void AF_GetPre()
        {
            // Expects a folder row: an empty table makes Rows[0] throw. Kind and Mode always come
            // from the folder, while BGQX, QZH and ArchiveNO replace the caller's values only when
            // the folder's are non-empty.
            DataTable dt1 = P_GetCatalog(AddFile_Cat.ToFolderID);
            AddFile_Cat.Kind = Convert.ToInt16(dt1.Rows[0]["Kind"]);
            AddFile_Cat.Mode = Convert.ToInt16(dt1.Rows[0]["Mode"]);

            if (dt1.Rows[0]["BGQX"].ToString() != string.Empty)
            {
                AddFile_Cat.BGQX = Convert.ToInt16(dt1.Rows[0]["BGQX"]);
            }

            if (dt1.Rows[0]["QZH"].ToString() != string.Empty)
            {
                AddFile_Cat.QZH = dt1.Rows[0]["QZH"].ToString();
            }

            if (dt1.Rows[0]["ArchiveNO"].ToString() != string.Empty)
            {
                AddFile_Cat.ArchiveNO = dt1.Rows[0]["ArchiveNO"].ToString();
            }

        }
        #endregion

        #region AF_UpdateOtherFieldRefers	复制附属信息

        private void  AF_UpdateOtherFieldRefers(Int64 PID, Int64 CID)
        {
            Cls_UpdateOtherFieldRefers Cat_UpdateOtherRefers = new Cls_UpdateOtherFieldRefers();
            SqlConnection cn_Cuof = U_GetSqlDBconn();

            Cat_UpdateOtherRefers.OperationUid = UserUID;
            Cat_UpdateOtherRefers.Password = UserPsw;

            Cat_UpdateOtherRefers.FromDatabaseName = SerDBName;
            Cat_UpdateOtherRefers.FromServerName = SerSVName;
            Cat_UpdateOtherRefers.CID = CID;
            Cat_UpdateOtherRefers.FromCID = PID;
            Cat_UpdateOtherRefers.UpdateOtherFieldRefers(ref cn_Cuof);
            cn_Cuof.Close();
            cn_Cuof = null;
        }

        #endregion


        #endregion

        #region 公共过程
        #region AF_NewFile_Html	新建Html文件
        public Int64 AF_NewFile_Html(string Str, HttpFileCollection Files)
        {
            Int64 xCID = AF_Add_Catalog();

            // The record is created first because image replacement is given its ID; the rewritten
            // text, not Str, is what gets stored.
            string NewStr=P_ReplaceImg(Str, xCID, Files);

            byte[] FileByte = Encoding.GetEncoding("gb2312").GetBytes(NewStr);

            SqlConnection cn = U_GetSqlDBconn();
            ZaltaTro.ClToMod.rsToBin(ref FileByte, xCID, UserUID, ".htm", "files", cn, "", 0);
            cn.Close(); cn = null;

            return xCID;
        }

        #endregion

        #region AF_NewFile_Txt	创建新的文本文件
        public Int64 AF_NewFile_Txt(string Str)
        {
            Int64 xCID = AF_Add_Catalog();

            byte[] FileByte = Encoding.GetEncoding("gb2312").GetBytes(Str);

            SqlConnection cn = U_GetSqlDBconn();
            ZaltaTro.ClToMod.rsToBin(ref FileByte, xCID, UserUID, ".txt", "files", cn, "", 0);
            cn.Close(); cn = null;

            return xCID;
        }
        #endregion

        #region AF_NewFile_InputFile	上传的附件
        public Int64 AF_NewFile_InputFile(HttpPostedFile File)
        {
            // Only an empty string triggers this; for "report.v2.doc" the subject becomes
            // "report.v2" and the suffix below ".doc", while a name with no dot gives an empty
            // suffix.
            if (AddFile_Cat.Subject == string.Empty)
            {
                AddFile_Cat.Subject = Path.GetFileNameWithoutExtension(File.FileName);
            }

            Int64 xCID = AF_Add_Catalog();

            int DotIndex = File.FileName.LastIndexOf(".");
            string Suffix = DotIndex >= 0 ? File.FileName.Substring(DotIndex) : string.Empty;

            SqlConnection cn = U_GetSqlDBconn();
            ZaltaTro.ClToMod.rsToBin(File.InputStream, xCID, UserUID, Suffix, "files", cn, "", 0);
            cn.Close(); cn = null;


            return xCID;
        }
        #endregion

        #region AF_NewFile_Stream	上传Stream的内容
        public Int64 AF_NewFile_Stream(Stream stream)
        {
            Int64 xCID = AF_Add_Catalog();

            SqlConnection cn = U_GetSqlDBconn();
            // A bare stream has no file name, so the suffix is whatever the caller set through
            // Cat_Suffix.
            ZaltaTro.ClToMod.rsToBin(stream, xCID, UserUID, Catalog.Suffix, "files", cn, "", 0);
            cn.Close(); cn = null;

            return xCID;
        }
        #endregion

        #endregion
    }
}
