/*
 * Catalog and folder queries for the signed-in user. CatalogBase inherits UserConn, so each method
 * takes the operator id and password from session through UserUID and UserPsw, opens a connection
 * with GetSqlDBconn, runs one Cls_ request, closes the connection and returns the result.
 * Overloads that take a server and database name connect there instead, and resolve the operator
 * id for that database through Get_UID. GetOrgCatalog and Get_Catalog_Columns_Value add local
 * filtering on top of the returned table.
 */
using GARRAVEX.UserConn;
using System;
using System.Web;
using static ZaltaTro.ClTo_G;
using System.Data;
using System.Data.SqlClient;
using static ZaltaTro.ClTo_R;
using static ZaltaTro.ClTo_O;

namespace GARRAVEX.Catalog
{
    public class CatalogBase : GARRAVEX.UserConn.UserConn
    {
        public CatalogBase()
        {
            
        }

        #region 基本的目录 文件夹操作
        /// <summary>
        /// 得到节点路径
        /// </summary>
        /// <param name="CID"></param>
        /// <returns></returns>
        public string GetPath(long CID)
        {
            ZaltaTro.ClTo_G.Cls_GetAllPath myclass = new Cls_GetAllPath();
            SqlConnection dbcon = new SqlConnection();
            string Path = string.Empty;
            myclass.CID = CID;
            myclass.OperationUid = UserUID;
            myclass.Password = UserPsw;
            dbcon = GetSqlDBconn();
            Path = myclass.GetAllPath(dbcon);
            // The connection is closed and the local variable cleared after the request; only the
            // resulting path string leaves the method.
            dbcon.Close();
            dbcon = null;
            return Path;
        }

        /// <summary>
        /// Returns only the org-category rows of the GetOrgCategory result. Rows whose Suffix
        /// equals '#OrgCategory' are selected and copied into a table with the same schema.
        /// </summary>
        public DataTable GetOrgCatalog()
        {
            ZaltaTro.ClTo_G.Cls_GetOrgCategory myclass = new Cls_GetOrgCategory();
            DataTable dt;
            SqlConnection dbcon = new SqlConnection();
            myclass.OperationUid = UserUID;
            myclass.Password = UserPsw;
            dbcon = GetSqlDBconn();
            dt = myclass.GetOrgCategory(ref dbcon);
            dbcon.Close();
            dbcon = null;
            DataRow[] DR = dt.Select("Suffix='#OrgCategory'");
            DataSet dset = new DataSet();
            // Clone copies the columns but no rows, so only the selected rows end up in the
            // result. ItemArray copies each row's values, because a DataRow that belongs to one
            // table cannot be added to another.
            DataTable temptable = dt.Clone();
            // The new table is placed in a DataSet, so the returned table's DataSet property is
            // set.
            dset.Tables.Add(temptable);
            for (int i = 0; i < DR.Length; i++)
            {
                temptable.Rows.Add(DR[i].ItemArray);
            }
            return temptable;
        }
        /// <summary>
        /// 得到组织目录
        /// </summary>
        /// <returns></returns>
        public DataTable GetOrgTree()
        {
            // Sends the same request as GetOrgCatalog but returns the whole table without
            // filtering.
            ZaltaTro.ClTo_G.Cls_GetOrgCategory myclass = new Cls_GetOrgCategory();
            DataTable dt;
            SqlConnection dbcon = new SqlConnection();
            myclass.OperationUid = UserUID;
            myclass.Password = UserPsw;
            dbcon = GetSqlDBconn();
            dt = myclass.GetOrgCategory(ref dbcon);
            dbcon.Close();
            dbcon = null;
            return dt;
        }
        /// <summary>
        /// 根据sv和db得到组织树
        /// </summary>
        /// <param name="sv"></param>
        /// <param name="db"></param>
        /// <returns></returns>
        public DataTable GetOrgTree(string sv,string db)
        {
            ZaltaTro.ClTo_G.Cls_GetOrgCategory myclass = new Cls_GetOrgCategory();
            DataTable dt;
            // The server and database come from the arguments. The operator id is resolved by user
            // name against them rather than read from session.
            SqlConnection dbcon = GetSqlDBconn(sv, db);
            myclass.OperationUid = Get_UID(ref dbcon);
            myclass.Password = UserPsw;
            dt = myclass.GetOrgCategory(ref dbcon);
            dbcon.Close();
            dbcon = null;
            return dt;
        }
        /// <summary>
        /// 列表根据CID得到子cataegory
        /// </summary>
        /// <param name="CID"></param>
        /// <returns></returns>
        public DataTable GetCatalog(long CID)
        {
            ZaltaTro.ClTo_G.Cls_GetCatalog myclass = new Cls_GetCatalog();
            DataTable dt;
            SqlConnection dbcon = new SqlConnection();
            myclass.OperationUid = UserUID;
            myclass.Password = UserPsw;
            myclass.CID = CID;
            dbcon = GetSqlDBconn();
            dt = myclass.GetCatalog(ref dbcon);
            dbcon.Close();
            dbcon = null;
            return dt;
        }

        /// <summary>
        /// 这个重载的函数是为了更具其他的Sv和Db,推到CID的。原来CID由用户的UID,密码等决定，但是现在由
        /// 特定的数据库的用户决定。
        /// </summary>
        /// <param name="CID"></param>
        /// <param name="SvName"></param>
        /// <param name="DbName"></param>
        /// <returns></returns>
        public DataTable GetCatalog(long CID,string SvName,string DbName)
        {
            ZaltaTro.ClTo_G.Cls_GetCatalog myclass = new Cls_GetCatalog();
            DataTable dt;
            SqlConnection dbcon = new SqlConnection();
            // Get_UID returns the session UserUID when these names match the session's server and
            // database, ignoring case. For any other pair it looks the user up on that database.
            // The password still comes from session.
            myclass.OperationUid = Get_UID(SvName,DbName);
            myclass.Password = UserPsw;
            myclass.CID = CID;
            dbcon = GetSqlDBconn(SvName,DbName);
            dt = myclass.GetCatalog(ref dbcon);
            dbcon.Close();
            dbcon = null;
            return dt;

        }

        /// <summary>
        /// 覆盖指定数据库的字段的值
        /// </summary>
        /// <param name="CID"></param>
        /// <param name="Name"></param>
        /// <param name="Value"></param>
        public void ReFieldValue(long CID, string Name, string Value)
        {
            // Writes Value into field Name of record CID through Cls_ReFieldValue. Nothing is
            // returned, so the caller gets no success result.
            Cls_ReFieldValue myclass = new Cls_ReFieldValue();
            myclass.OperationUid = UserUID;
            myclass.Password = UserPsw;
            myclass.ID = CID;
            myclass.FieldName = Name;
            myclass.FieldValue = Value;
            SqlConnection dbconn;
            dbconn = GetSqlDBconn();
            myclass.ReFieldValue(ref dbconn);
            dbconn.Close();
            dbconn = null;
        }

        /// <summary>
        /// 返回指定数据库的字段的值
        /// </summary>
        /// <param name="CID"></param>
        /// <param name="XML">是否返回全部字段 1为 否则全部，其他时候参数可以为0 也可以不要这个参数</param>
        /// <param name="StrOrder">排序方法 desc asc</param>
        /// <returns></returns>
        public DataTable OpenCategory(long CID, int XML, string StrOrder)
        {
            // Passes CID, XML and StrOrder to Cls_OpenCategory unchanged and returns its table as
            // is.
            ZaltaTro.ClTo_O.Cls_OpenCategory myclass = new Cls_OpenCategory();
            DataTable dt;
            SqlConnection dbcon = new SqlConnection();
            myclass.CID = CID;
            myclass.OperationUid = UserUID;
            myclass.Password = UserPsw;
            myclass.XML = XML;
            myclass.StrOrder = StrOrder;
            dbcon = GetSqlDBconn();
            dt = myclass.OpenCategory(ref dbcon);
            dbcon.Close();
            dbcon = null;
            return dt;
        }


        public DataTable OpenCategory(long CID, int XML, string StrOrder,short Para)
        {
            // Sends the same request as the three-argument OpenCategory, with the extra Para value
            // set.
            ZaltaTro.ClTo_O.Cls_OpenCategory myclass = new Cls_OpenCategory();
            DataTable dt;
            SqlConnection dbcon = new SqlConnection();
            myclass.CID = CID;
            myclass.OperationUid = UserUID;
            myclass.Password = UserPsw;
            myclass.XML = XML;
            myclass.Para = Para;
            myclass.StrOrder = StrOrder;
            dbcon = GetSqlDBconn();
            dt = myclass.OpenCategory(ref dbcon);
            dbcon.Close();
            dbcon = null;
            return dt;
        }

        /// <summary>
        /// 获得目录中某个字段的值
        /// </summary>
        /// <param name="CID">目录项ID</param>
        /// <param name="ColumnsName">列名</param>
        /// <returns></returns>
        public object Get_Catalog_Columns_Value(long CID,string ColumnsName)
        {
            // Reads through GetCatalog and returns the named column from the first row. It returns
            // null when the table is null, has no rows or lacks the column. A database null in
            // that cell comes back as DBNull.Value.
            DataTable dt = GetCatalog(CID);
            object obj = null;
            if (dt != null && dt.Rows.Count>0 && dt.Columns.Contains(ColumnsName))
            {
                obj = dt.Rows[0][ColumnsName];
            }
            return obj;
        }
        /// <summary>
        /// 文件扩展名
        /// </summary>
        /// <param name="CID"></param>
        /// <returns></returns>
        public DataTable GetFile_Ext(long CID)
        {
            // GetFile_Ext and GetFile_List follow the same pattern with CID and the session
            // credentials, returning the request's table unchanged.
            ZaltaTro.ClTo_G.Cls_GetFile_Ext myclass = new Cls_GetFile_Ext();
            myclass.CID = CID;
            myclass.OperationUid = UserUID;
            myclass.Password = UserPsw;
            SqlConnection dbcon = GetSqlDBconn();
            DataTable dt = myclass.GetFile_ext(ref dbcon);
            dbcon.Close();
            dbcon = null;
            return dt;
        }
        /// <summary>
        /// 文件列表
        /// </summary>
        /// <param name="CID"></param>
        /// <returns></returns>
        public DataTable GetFile_List(long CID)
        {
            ZaltaTro.ClTo_G.Cls_GetFileList myclass = new Cls_GetFileList();
            myclass.CID = CID;
            myclass.OperationUid = UserUID;
            myclass.Password = UserPsw;
            SqlConnection dbcon = GetSqlDBconn();
            DataTable dt = myclass.GetFileList(ref dbcon);
            dbcon.Close();
            dbcon = null;
            return dt;
        }
        #endregion

    }
}
