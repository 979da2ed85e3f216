// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_L calls (the login log).
namespace SqlServerStandIn
{
    static class ClTo_L
    {
        const string Row = "select * from LoginLog where LID = @Id";

        /// <summary>
        /// Cls_LoginInfo by @Action: Login (a new row, online; gives it with its lid), Exit (ends row
        /// @LID), Get (the user's rows still online), GETTJ (the rows that the condition in
        /// @Description selects), ActiveTime (row @LID's last activity).
        /// </summary>
        [Proc("logininfo")]
        static void LoginInfo(ProcContext c)
        {
            switch ((c.Str("Action") ?? "").ToUpperInvariant())
            {
                case "LOGIN":
                    c.Exec("insert into LoginLog (UID, StartTime, LoginIP, Lsession, CBrowser, OnlineStatus, Description, LPurpose) " +
                           "values (@UID, ifnull(@StartTime, getdate()), @LoginIP, @Lsession, @CBrowser, 1, @Description, @LPurpose)");
                    c.Select(Row, ("Id", c.LastId()));
                    break;
                case "EXIT":
                    c.Exec("update LoginLog set EndTime = ifnull(@EndTime, getdate()), LEffect = @LEffect, OnlineStatus = 0 where LID = @LID");
                    c.Select(Row, ("Id", c.Long("LID")));
                    break;
                case "GET":
                    c.Select("select * from LoginLog where UID = @UID and OnlineStatus = 1 order by LID");
                    break;
                case "GETTJ":
                    // The condition is SQL text the program itself writes (e.g. "OnlineStatus = 1").
                    c.Select("select * from LoginLog where " + (string.IsNullOrWhiteSpace(c.Str("Description")) ? "1" : c.Str("Description")) + " order by LID");
                    break;
                case "ACTIVETIME":
                    c.Exec("update LoginLog set ActiveTime = ifnull(@ActiveTime, getdate()) where LID = @LID");
                    c.Select(Row, ("Id", c.Long("LID")));
                    break;
                default:
                    throw c.Raise("logininfo: unknown @Action " + c.Str("Action"));
            }
        }

        /// <summary>Cls_LPEOtherInfo, @Action ADD: keeps @LPOther and @LEOther on login row @LID; gives the row.</summary>
        [Proc("LPEOtherInfo")]
        static void LPEOtherInfo(ProcContext c)
        {
            if (!string.Equals(c.Str("Action"), "ADD", System.StringComparison.OrdinalIgnoreCase)) throw c.Raise("LPEOtherInfo: unknown @Action " + c.Str("Action"));
            c.Exec("update LoginLog set LPOther = ifnull(@LPOther, LPOther), LEOther = ifnull(@LEOther, LEOther) where LID = @LID");
            c.Select(Row, ("Id", c.Long("LID")));
        }
    }
}
