/*
 * Wraps two archive update commands. Each method copies the inherited user id and password onto
 * the command, gets a connection from GetSqlDBconn, runs the command with that connection passed
 * by ref, then closes it. The three public cancel and register methods all go through the private
 * UpdateMode with a fixed mode and an LJFS_JH of "1". GDBH works out the mode and BHFS_JH from
 * three flags.
 */
using System;
using System.Windows.Forms;
using System.Data.SqlClient;
using ZaltaTro;
using static ZaltaTro.ClTo_U;
using static ZaltaTro.ClToMod;

namespace GARRAVEX.Archive
{
    public class ArchiveBase : UserConn.UserConn
    {
        /// <summary>
        /// 档案操作基础信息类
        /// </summary>
        public ArchiveBase()
            : base()
        {

        }

        /// <summary>
        /// 更改档案编号信息
        /// </summary>
        /// <param name="Cid">档案Master_CID</param>
        /// <param name="FromArchiveNO">原档案编号</param>
        /// <param name="ToArchiveNO">新档案编号</param>
        public void UpdateArchiveNO(long Cid, string FromArchiveNO, string ToArchiveNO)
        {
            Cls_UpdateArchiveNO myUpdArchive = new Cls_UpdateArchiveNO();
            myUpdArchive.OperationUid = this.UserUID;
            myUpdArchive.Password = this.UserPsw;

            myUpdArchive.CID = Cid;
            myUpdArchive.FromArchiveNO = FromArchiveNO;
            myUpdArchive.ToArchiveNO = ToArchiveNO;

            SqlConnection HmisConn = GetSqlDBconn();
            // Because the connection is passed by ref, the command can swap the reference, and
            // Close then acts on whatever comes back.
            myUpdArchive.UpdateArchiveNO(ref HmisConn);
            HmisConn.Close();
            HmisConn = null;
        }

        /// <summary>
        /// 按指定的操作模式，进行对象的更改
        /// </summary>
        /// <param name="CID">档案的Master_CID</param>
        /// <param name="Mode">处理模式</param>
        /// <param name="Suff_GD">缩略股东代码</param>
        /// <param name="Ws_JH">网私签</param>
        /// <param name="LJFS_JH">邮寄方式签</param>
        /// <param name="BHFS_JH">换发方式签</param>
        private void UpdateMode(long CID, Int16 Mode, string Suff_GD, string Ws_JH, string LJFS_JH, string BHFS_JH)
        {
            Cls_UpdateMode mod = new Cls_UpdateMode();
            mod.OperationUid = this.UserUID;
            mod.Password = this.UserPsw;

            mod.CID = CID;
            mod.Mode = Mode;
            mod.Suff_GD = Suff_GD;
            mod.Ws_JH = Ws_JH;
            mod.LJFS_JH =LJFS_JH;
            mod.BHFS_JH = BHFS_JH;

            SqlConnection HmisConn = GetSqlDBconn();
            mod.UpdateMode(ref HmisConn);
            HmisConn.Close();
            HmisConn = null;
        }

        //撤消网上登记数据
        public void Register_Cancel(long CID)
        {
            // Register_Cancel, Register_ArchiveNo and Archive_Cancel differ only in the mode they
            // pass (50, 51 or 52).
            UpdateMode(CID, 50, null, null,"1", null);
        }

         //网上登记，结构并建立资讯档案编号与发送查询
        public void Register_ArchiveNo(long CID)
        {
            UpdateMode(CID, 51, null, null,"1", null);
        }
        //上传档案编号数据的撤消
        public void Archive_Cancel(long CID)
        {
            UpdateMode(CID, 52, null, null, "1", null);
        }

        //共有档案处理
        //Suff_GD：缩略股东代码
        //Ws_JH：网上透明度
        //LJFS_JH：领取方式
        //C3：是否换证
        public void GDBH(long CID, string Suff_GD, string Ws_JH, string LJFS_JH, bool C1, bool C2, bool C3)
        {
            string BHFS_JH = string.Empty;

            // C2 takes precedence over C3: when both are true, BHFS_JH is "1". When both are
            // false, it stays empty rather than null, unlike the wrappers above.
            if (C2)
            {
                BHFS_JH = "1";
            }
            else
            {
                if (C3) { BHFS_JH = "2"; }
            }

            Int16 Mode = 0;
            // C1 clears any Suff_GD the caller passed and selects mode 60, while mode 55 keeps the
            // caller's Suff_GD. For example, C1=false, C2=false, C3=true sends mode 55 with
            // BHFS_JH "2".
            if (C1)
            {
                Suff_GD = string.Empty;
                Mode = 60;
            }
            else
            {
                Mode = 55;
            }

            UpdateMode(CID, Mode, Suff_GD, Ws_JH, LJFS_JH, BHFS_JH);
        }


       
    }
}
