// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_T calls (the TW complaint cases' statistics and
// registers).
using System.Linq;

namespace SqlServerStandIn
{
    static class ClTo_T
    {
        /// <summary>The complaint cases (016 ComplainOpr: the entries, not categories) under @Node, a WITH clause naming them k, each
        /// with the extra fields 016 registers and handles it with as columns of their names.</summary>
        static readonly string Cases = ClTo_G.Tree + ", k as (select ID, Subject, FileDate" +
            string.Concat(new[] { "所属地区", "台商或台胞", "案件来源", "案件种类", "案件性质", "处理情况", "是否结案" }
                .Select(f => ", (select Value from OtherField o where o.CID = Catalog.ID and o.Name = '" + f + "') as " + f)) +
            " from Catalog where ID in (select ID from tree) and ID <> @Node and ifnull(Suffix, '') not like '#%') ";

        const string InDates = "date(FileDate) between date(@DateFrom) and date(@DateTo)";

        const string Register = "select Subject as 案件, date(FileDate) as 登记日期, 所属地区, 台商或台胞, 案件来源, 案件种类, 案件性质, 处理情况 from k ";

        /// <summary>Cls_TW_TsajTjb (317 TSAJ): the cases under @CID registered (FileDate) from @DateFrom to @DateTo, counted by
        /// 所属地区 (案件数, 台商, 台胞, 已结案), then 合计.</summary>
        [Proc("TW_TsajTjb")]
        static void TW_TsajTjb(ProcContext c)
        {
            c.CheckUser();
            const string counts = "count(*) as 案件数, count(case when 台商或台胞 = '台商' then 1 end) as 台商, count(case when 台商或台胞 = '台胞' then 1 end) as 台胞, " +
                                  "count(case when 是否结案 = '已结案' then 1 end) as 已结案 from k where " + InDates;
            c.Select(Cases + "select * from (select ifnull(所属地区, '') as 地区, " + counts + " group by 1 union all select '合计', " + counts + ") order by 地区 = '合计', 地区",
                     ("Node", c.Long("CID")));
        }

        /// <summary>Cls_TB_djb (273's TBDJ): the register of the cases under @CID, in the order registered.</summary>
        [Proc("TB_djb")]
        static void TB_djb(ProcContext c)
        {
            c.CheckUser();
            c.Select(Cases + Register + "order by FileDate, ID", ("Node", c.Long("CID")));
        }

        /// <summary>Cls_TW_Tsajdjb (273's TZDJ): the register of the cases under @CID registered from @DateFrom to @DateTo.</summary>
        [Proc("TW_Tsajdjb")]
        static void TW_Tsajdjb(ProcContext c)
        {
            c.CheckUser();
            c.Select(Cases + Register + "where " + InDates + " order by FileDate, ID", ("Node", c.Long("CID")));
        }
    }
}
