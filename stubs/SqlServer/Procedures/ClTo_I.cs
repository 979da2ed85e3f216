// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_I calls (the login checks).
namespace SqlServerStandIn
{
    static class ClTo_I
    {
        /// <summary>
        /// Cls_IsUserName: @UserName, @Pslwd (the MD5 hash, perhaps with ",###LOGIN" after it), @RPW.
        /// @UserID gives the user's id, -1 for no such user, -2 for a wrong password (GARRAVEX UserConn); with an empty
        /// @Pslwd the name is looked for as login or display name, 0 for none (319's check of a new user's names, 096).
        /// An @RPW equal to the system parameter RPW skips the password and gives the stored hash in @UPW.
        /// </summary>
        [Proc("isusername")]
        static void IsUserName(ProcContext c)
        {
            bool byName = string.IsNullOrEmpty(c.Str("Pslwd")); // 319, 096: is the name taken (0: no)
            var user = c.Query("select UID, Pslwd from Users where (Name = @UserName" + (byName ? " or CName = @UserName" : "") + ") and IsMember = 0");
            if (user.Rows.Count == 0) { c.Out("UserID", byName ? 0 : -1); return; }
            long uid = (long)user.Rows[0][0];
            string stored = (string)user.Rows[0][1];
            var rpw = c.Str("RPW");
            bool byRpw = rpw != null && string.Equals(rpw, c.Scalar("select SysValue from SysPara where SysPara = 'RPW'") as string, System.StringComparison.OrdinalIgnoreCase);
            if (byRpw) c.Out("UPW", stored);
            bool ok = byRpw || string.Equals(stored, ProcContext.PasswordPart(c.Str("Pslwd")), System.StringComparison.OrdinalIgnoreCase);
            c.Out("UserID", ok ? uid : -2);
        }

        /// <summary>Cls_IsUser: @IsUser is 1 when @OperationUid and @Pslwd name a user, else 0.</summary>
        [Proc("IsUser")]
        static void IsUser(ProcContext c) => c.Out("IsUser", c.UserOk() ? 1 : 0);

        /// <summary>Cls_IsSysAdmin: @IsSysA is 1 for a system administrator, else 0.</summary>
        [Proc("issysadmin")]
        static void IsSysAdmin(ProcContext c) => c.Out("IsSysA", c.IsSysAdmin() ? 1 : 0);

        /// <summary>Cls_IsGeogID (no operator): @IsGeogID 1 when storage location @GeogID is there, else 0.</summary>
        [Proc("IsGeogID")]
        static void IsGeogID(ProcContext c) =>
            c.Out("IsGeogID", System.Convert.ToInt64(c.Scalar("select count(*) from Geog where GeogID = @GeogID")) > 0 ? 1 : 0);
    }
}
