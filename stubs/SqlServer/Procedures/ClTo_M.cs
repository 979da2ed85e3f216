// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_M calls (menu rights).
using System.Text.RegularExpressions;

namespace SqlServerStandIn
{
    static class ClTo_M
    {
        /// <summary>
        /// Cls_MenuRight (@CID, @RightCode, @IsTreeView, @Para): the menu rows (No, Name, Enable, Visible,
        /// Sequence) of the level @Para names ("DB,1", "SERVER,1", "ALLNET,1" ...); @RightCode 0 gives
        /// every row, another value only that row (999: the version row the login reads). Items for
        /// administrators only are disabled for other users; a user whose password fails gets no rows.
        /// </summary>
        [Proc("MenuRight")]
        static void MenuRight(ProcContext c)
        {
            var kind = Regex.Match(c.Str("Para") ?? "", @"([A-Za-z]+)\s*,\s*\d+\s*$");
            string where = c.UserOk() ? "(@Kind is null or upper(Kind) = @Kind) and (@RightCode = 0 or No = @RightCode)" : "0";
            c.Select("select No, Name, case when AdminOnly = 0 or @Admin = 1 then 1 else 0 end as Enable, 1 as Visible, Sequence from Menu where " + where + " order by No",
                ("Kind", kind.Success ? kind.Groups[1].Value.ToUpperInvariant() : null), ("Admin", c.IsSysAdmin() ? 1 : 0));
        }
    }
}
