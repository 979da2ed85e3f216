// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_O calls (opening a folder
// of the catalogue).
namespace SqlServerStandIn
{
    static class ClTo_O
    {
        /// <summary>
        /// Cls_OpenCategory: the entries directly under @CID (0: the top ones), folders first, then in their order
        /// (Tier_Sequence) and as they came; @ToSeq above 0, only the @FromSeq-th to the @ToSeq-th
        /// (counted from 1), each with Children, the count of entries under it (120's list), and uid, its ID (174's groups). @FromSeq -999 gives their count (quantity), -888 their IDs.
        /// @StrOrder ("column [asc|desc]", a column of Catalog) orders them instead.
        /// </summary>
        [Proc("opencategory")]
        static void OpenCategory(ProcContext c)
        {
            c.CheckUser();
            const string Under = " from Catalog where PID is nullif(@CID, 0)", Entries = "select *, (select count(*) from Catalog k where k.PID = Catalog.ID) as Children, ID as uid";
            string Order = OrderBy(c, " order by case when ifnull(Suffix, '') like '#%' then 0 else 1 end, Tier_Sequence, ID");
            switch (c.Long("FromSeq"))
            {
                case -999: c.Select("select count(*) as quantity" + Under); break;
                case -888: c.Select("select ID" + Under + Order); break;
                default:
                    // Children: the entries under each (141's template list reads it, as getcatalog gives it).
                    const string All = "select *, (select count(*) from Catalog s where s.PID = Catalog.ID) as Children";
                    if (c.Long("ToSeq") > 0)
                        c.Select(Entries + Under + Order + " limit @Count offset @Skip",
                                 ("Count", System.Math.Max(0, c.Long("ToSeq") - System.Math.Max(1, c.Long("FromSeq")) + 1)), ("Skip", System.Math.Max(1, c.Long("FromSeq")) - 1));
                    else c.Select(Entries + Under + Order);
                    break;
            }
        }

        /// <summary>The order @StrOrder asks for ("column [asc|desc]", a column of Catalog; ties by ID the same way), else <paramref name="fallback"/>.</summary>
        public static string OrderBy(ProcContext c, string fallback)
        {
            var m = System.Text.RegularExpressions.Regex.Match(c.Str("StrOrder") ?? "", @"^\s*(\w+)(\s+(asc|desc))?\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase);
            if (!m.Success || c.Scalar("select name from pragma_table_info('Catalog') where name = @Column collate nocase", ("Column", m.Groups[1].Value)) is not string column) return fallback;
            return " order by " + column + (m.Groups[3].Success ? " " + m.Groups[3].Value + ", ID " + m.Groups[3].Value : ", ID");
        }
    }
}
