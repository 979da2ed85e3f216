// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_G calls (user names,
// user lists, registration details, system parameters, rights).
using System;

namespace SqlServerStandIn
{
    static class ClTo_G
    {
        /// <summary>The user columns that GetUsers' callers read.</summary>
        public const string UserColumns = "UID, Name, CName, Address, Zip, Tel, MailBox, Email, Description, UidMode, IsMember, IsSysAdmin, Pw, xingbie, GZDW, SZBM, DRZW, DWDZ, YDDH, RightID";

        /// <summary>Cls_GetUserName: @UserID gives @UserName and @UserCName.</summary>
        [Proc("GetUserName")]
        static void GetUserName(ProcContext c)
        {
            var rs = c.Query("select Name, CName from Users where UID = @UserID");
            if (rs.Rows.Count == 0) return;
            c.Out("UserName", rs.Rows[0][0]);
            c.Out("UserCName", rs.Rows[0][1]);
        }

        /// <summary>
        /// Cls_GetUsers (@Mode, @Name): Name "MemberList" lists the members of group @Mode; else mode 0
        /// finds users and groups by login or display name (all when @Name is empty), 1 the system
        /// administrators, 2 all users and groups, 4 the groups; a larger @Mode is one user's id.
        /// </summary>
        [Proc("GetUsers")]
        static void GetUsers(ProcContext c)
        {
            c.CheckUser();
            string from = "select " + UserColumns + " from Users ";
            if (string.Equals(c.Str("Name"), "MemberList", StringComparison.OrdinalIgnoreCase))
            {
                c.Select(from + "where UID in (select MemberUID from GroupMembers where GroupUID = @Mode) order by IsMember desc, CName");
                return;
            }
            switch (c.Long("Mode"))
            {
                case 0: c.Select(from + "where ifnull(@Name, '') = '' or Name = @Name or CName = @Name order by IsMember desc, CName"); break;
                case 1: c.Select(from + "where IsSysAdmin = 1 order by CName"); break;
                case 2: c.Select(from + "order by IsMember desc, CName"); break;
                case 4: c.Select(from + "where IsMember = 1 order by CName"); break;
                default: c.Select(from + "where UID = @Mode"); break;
            }
        }

        /// <summary>Cls_GetRegUser: the registration details of user @UID.</summary>
        [Proc("GetRegUserInfo")]
        static void GetRegUserInfo(ProcContext c)
        {
            c.CheckUser();
            c.Select("select UID, Name as UserName, CName as UserCName, xingbie, GZDW, SZBM, DRZW, DWDZ, YDDH, Tel, Email, Address, Zip, Description from Users where UID = @UID");
        }

        /// <summary>Cls_GetSysPara: @sysPara gives @sysValue (NULL when it is not set).</summary>
        [Proc("GetSysPara")]
        static void GetSysPara(ProcContext c) => c.Out("sysValue", c.Scalar("select SysValue from SysPara where SysPara = @sysPara"));

        /// <summary>
        /// Cls_GetRight: @ID (a catalog entry) gives @RightCode, the right bits of the user and of the
        /// groups the user is in (all bits for a system administrator), and @Owner, the entry's owner.
        /// </summary>
        [Proc("GetRight")]
        static void GetRight(ProcContext c)
        {
            c.CheckUser();
            long code = 0;
            if (c.IsSysAdmin()) code = 0x7FFF;
            else foreach (var row in c.Query("select RightCode from CatalogRight where CID = @ID and (UID = @OperationUid or UID in (select GroupUID from GroupMembers where MemberUID = @OperationUid))").Rows)
                    code |= Convert.ToInt64(row[0]);
            c.Out("RightCode", code);
            object owner = 0;
            try { owner = c.Scalar("select Owner from Catalog where ID = @ID") ?? 0; }
            catch (Microsoft.Data.Sqlite.SqliteException) { } // no catalog table in this database yet
            c.Out("Owner", owner);
        }
    }
}
