/*
 * Collects the subject, suffix and CID on one shared Cls_AddFile_Ext instance through write-only
 * properties. AF_Add_Ext_Catalog then fills in the date and the user's credentials, runs
 * AddFile_Ext on a new SQL connection and returns the ID it reports.
 */
using System;
using ZaltaTro;
using static ZaltaTro.ClTo_A;
using static ZaltaTro.ClToMod;
using System.Data;
using System.Data.SqlClient;
namespace GARRAVEXLibrary
{
   public  class GARRAVEX_Add_File_Ext:GARRAVEX_Public
    {
       /// <summary>
       /// Values set through the properties stay on this one instance, so they carry over between
       /// calls to AF_Add_Ext_Catalog.
       /// </summary>
       Cls_AddFile_Ext AddFile_Cat = new Cls_AddFile_Ext();
       public GARRAVEX_Add_File_Ext()
       { }

       public string Cat_Subject
       {
           set
           {
               AddFile_Cat.Subject = value;
           }
       }
       public string Cat_Suffix
       {
           set
           {
               AddFile_Cat.Suffix = value;
           }
       }
       public long Cat_CID
       {
           set
           {
               AddFile_Cat.CID = value;
           }
       }
       public long AF_Add_Ext_Catalog()
       {
           // An empty FileDate is replaced by today's date in the current culture's short date
           // format.
           if (AddFile_Cat.FileDate == string.Empty)	//判读是否设置了日期
           {
               AddFile_Cat.FileDate = System.DateTime.Now.ToShortDateString();
           }
           AddFile_Cat.OperationUid = UserUID;
           AddFile_Cat.Password = UserPsw;			//访问接口文件夹中的接口
           SqlConnection con = U_GetSqlDBconn();
           DataTable dt = AddFile_Cat.AddFile_Ext(ref con);
           // The new catalog ID comes from the ID column of the first row that AddFile_Ext
           // returns.
           long CIDNum = Convert.ToInt32(dt.Rows[0]["ID"]);
           con.Close(); //关闭数据库连接
           con = null;
           return CIDNum;
       }
    }
}
