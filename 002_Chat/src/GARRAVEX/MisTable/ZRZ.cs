/*
 * Author records are read, deleted and updated through ZaltaTro command objects, using a
 * connection from the inherited UserConn.GetSqlDBconn. Each method fills the command's fields and
 * hands it the connection by ref. It then closes whatever connection the variable holds afterwards
 * and drops the reference.
 */
using System.Data;
using System.Data.SqlClient;

namespace GARRAVEX.MisTable
{
    /// <summary>
    /// 作者信息维护类
    /// </summary>
    public class ZRZ : GARRAVEX.UserConn.UserConn
    {
        public ZRZ()
        {
        }

        /// <summary>
        /// 取作者信息，ID为0时取全部
        /// </summary>
        /// <param name="ID"></param>
        /// <returns></returns>
        public DataTable ZRZ_Get(short ID)
        {
            ZaltaTro.ClTo_G.Cls_GetAuthor getAuthor = new ZaltaTro.ClTo_G.Cls_GetAuthor();
            // ID 0 leaves the command's ID field at its default rather than assigning 0.
            if (ID != 0)
            {
                getAuthor.ID = ID;
            }
            SqlConnection conn = GetSqlDBconn();
            // conn goes by ref, so Close below acts on whatever connection the command leaves in
            // the variable.
            DataTable table = getAuthor.GetAuthor(ref conn);
            conn.Close();
            conn = null;
            return table;
        }

        /// <summary>
        /// 删除作者信息
        /// </summary>
        /// <param name="ID"></param>
        public void ZRZ_Del(int ID)
        {
            ZaltaTro.ClTo_C.Cls_ClearAuthor clearAuthor = new ZaltaTro.ClTo_C.Cls_ClearAuthor();
            clearAuthor.ID = ID;
            // Deletion is the only operation here that passes the inherited UserUID and UserPsw as
            // the operator's id and password.
            clearAuthor.OperationUid = UserUID;
            clearAuthor.Password = UserPsw;
            SqlConnection conn = GetSqlDBconn();
            clearAuthor.ClearAuthor(ref conn);
            conn.Close();
            conn = null;
        }

        /// <summary>
        /// 更新作者信息
        /// </summary>
        public void ZRZ_UpD(int ID, string Address, string Author, string Email, string MailBox, string Relation, string Tel, string Zip)
        {
            // All eight values are copied onto the update command before it runs, with no checks
            // on them here.
            ZaltaTro.ClTo_U.Cls_UpdateAuthor updateAuthor = new ZaltaTro.ClTo_U.Cls_UpdateAuthor();
            updateAuthor.ID = ID;
            updateAuthor.Address = Address;
            updateAuthor.Author = Author;
            updateAuthor.Email = Email;
            updateAuthor.MailBox = MailBox;
            updateAuthor.Relation = Relation;
            updateAuthor.Tel = Tel;
            updateAuthor.Zip = Zip;
            SqlConnection conn = GetSqlDBconn();
            updateAuthor.UpdateAuthor(ref conn);
            conn.Close();
            conn = null;
        }
    }
}
