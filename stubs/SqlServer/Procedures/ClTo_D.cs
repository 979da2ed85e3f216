// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_D calls (deleting
// catalogue entries) and the TW investment statistics.
using System.Linq;

namespace SqlServerStandIn
{
    static class ClTo_D
    {
        /// <summary>
        /// Cls_DeleteCatalog: entry @CID goes into the operator's recycle bin (his folder with Suffix
        /// '#RecycleBin', made at the top when missing; RecycleBin keeps where it was); an entry already in the bin goes for good, with
        /// everything under it. Gives the entries moved or deleted (ID, FileDir: none is kept on disk).
        /// </summary>
        [Proc("DeleteCatalog")]
        static void DeleteCatalog(ProcContext c)
        {
            c.CheckUser();
            const string Bin = "select ID from Catalog where Suffix = '#RecycleBin' and Owner = @OperationUid";
            if (c.Scalar(Bin) == null)
                c.Exec("insert into Catalog (PID, Subject, Suffix, Owner, FileDate) values (null, '回收站', '#RecycleBin', @OperationUid, getdate())");
            var bin = c.Scalar(Bin);
            if (c.Scalar("select PID from Catalog where ID = @CID") is long pid && pid == (long)bin)
            {
                var gone = c.Select(ClTo_G.Tree + "select ID, null as FileDir from Catalog where ID in (select ID from tree)", ("Node", c["CID"]));
                foreach (var row in gone.Rows)
                {
                    c.Exec("delete from Files where ID = @Gone", ("Gone", row[0]));
                    c.Exec("delete from Files_Ext where ID = @Gone", ("Gone", row[0]));
                    c.Exec("delete from Catalog where ID = @Gone", ("Gone", row[0]));
                }
            }
            else
            {
                c.Exec("insert or replace into RecycleBin (ID, PID) select ID, PID from Catalog where ID = @CID");
                c.Exec("update Catalog set PID = @Bin where ID = @CID", ("Bin", bin));
                c.Select("select ID, null as FileDir from Catalog where ID = @CID");
            }
        }

        /// <summary>Cls_DelFile: the photo (personphoto) of person entry @CID goes. Gives the row count.</summary>
        [Proc("DelFile")]
        static void DelFile(ProcContext c)
        {
            c.CheckUser();
            c.Count(c.Exec("delete from personphoto where ID = @CID"));
        }

        /// <summary>Cls_DelFile_Ext_No: extra @Sequence of entry @CID goes (Files_Ext, with its title). Gives the row count.</summary>
        [Proc("Delfile_ext_No")]
        static void DelFileExtNo(ProcContext c)
        {
            c.CheckUser();
            c.Exec("delete from Files_ExtInfo where ID = @CID and Sequence = @Sequence");
            c.Count(c.Exec("delete from Files_Ext where ID = @CID and Sequence = @Sequence"));
        }

        /// <summary>Cls_DelProcessModel: process-mail template @PMID goes, with its form, when the operator wrote it or is a system administrator. Gives the row count.</summary>
        [Proc("DelProcessModel")]
        static void DelProcessModel(ProcContext c)
        {
            c.CheckUser();
            int n = c.Exec("delete from ProcessModel where PMID = @PMID and (PMUID = @OperationUid or @Admin = 1)", ("Admin", c.IsSysAdmin() ? 1 : 0));
            if (n > 0) c.Exec("delete from ProcessModelForm where PMID = @PMID");
            c.Count(n);
        }

        /// <summary>Cls_DelMail_Attach: attachment @Sequence of batch @Batch of process mail @CID goes. Gives the row count.</summary>
        [Proc("DelMail_Attach")]
        static void DelMail_Attach(ProcContext c)
        {
            c.CheckUser();
            c.Count(c.Exec("delete from Mail_Attach where CID = @CID and Batch = @Batch and Sequence = @Sequence"));
        }

        /// <summary>Cls_DelMailtoBatchSequence: step @Batch/@Sequence of process mail @CID loses receiver @MailID (0: all its receivers). Gives the row count.</summary>
        [Proc("DelMailtoBatchSequence")]
        static void DelMailtoBatchSequence(ProcContext c)
        {
            c.CheckUser();
            c.Count(c.Exec("delete from MailTo where CID = @CID and Batch = @Batch and Sequence = @Sequence and (@MailID = 0 or MailID = @MailID)"));
        }

        /// <summary>Cls_DelProcessMMailto (ProcessModel_MailToList.aspx's 删除): step @PMMID of a process model goes. Gives the row count.</summary>
        [Proc("DelProcessMMailto")]
        static void DelProcessMMailto(ProcContext c)
        {
            c.CheckUser();
            c.Count(c.Exec("delete from ProcessMMailto where PMMID = @PMMID"));
        }

        /// <summary>Cls_DelRpt (141 rptlink): report link @RptID (its IDx) deleted.</summary>
        [Proc("DelRpt")]
        static void DelRpt(ProcContext c)
        {
            c.CheckUser();
            c.Count(c.Exec("delete from Rpt where IDx = @RptID"));
        }

        /// <summary>
        /// Cls_DwtzInfo (031 investment, 032 investmentOpr): the investments of enterprise entry @CID by @Operation:
        /// GetCID its rows by Seq, GetID row @ID, Update row @Seq of @CID takes the values sent (added when it has none),
        /// DelID row @ID goes, DelCID all of @CID go.
        /// </summary>
        [Proc("DwtzInfo")]
        static void DwtzInfo(ProcContext c)
        {
            c.CheckUser();
            switch (c.Str("Operation"))
            {
                case "GetCID": c.Select("select * from Dwtz where CID = @CID order by Seq"); break;
                case "GetID": c.Select("select * from Dwtz where ID = @ID"); break;
                case "DelID": c.Count(c.Exec("delete from Dwtz where ID = @ID")); break;
                case "DelCID": c.Count(c.Exec("delete from Dwtz where CID = @CID")); break;
                case "Update":
                    const string values = "TzDate = @TzDate, TzXM = @TzXM, TzDw = @TzDw, TzJe1 = @TzJe1, TzJe2 = @TzJe2, TzJe3 = @TzJe3, TzJe4 = @TzJe4, " +
                                          "TzJe5 = @TzJe5, TzJe6 = @TzJe6, TzJe7 = @TzJe7, TzJe8 = @TzJe8, Desc1 = @Desc1, Desc2 = @Desc2, Desc3 = @Desc3";
                    int n = c.Exec("update Dwtz set " + values + " where CID = @CID and Seq = @Seq");
                    c.Count(n > 0 ? n : c.Exec("insert into Dwtz (CID, Seq, TzDate, TzXM, TzDw, TzJe1, TzJe2, TzJe3, TzJe4, TzJe5, TzJe6, TzJe7, TzJe8, Desc1, Desc2, Desc3) " +
                                               "values (@CID, @Seq, @TzDate, @TzXM, @TzDw, @TzJe1, @TzJe2, @TzJe3, @TzJe4, @TzJe5, @TzJe6, @TzJe7, @TzJe8, @Desc1, @Desc2, @Desc3)"));
                    break;
            }
        }

        /// <summary>
        /// The investments (Dwtz, 031/032) of the enterprise entries under @Node (024), a WITH clause naming them d, each with y, its
        /// year, and n, its enterprise's 台企性质; TzJe1 is read as the agreed investment, TzJe2 the Taiwan capital agreed, TzJe3 that put
        /// in (万); an enterprise's first investment (Seq 1) founds it, a later one adds capital (增资).
        /// </summary>
        const string Investments = ClTo_G.Tree + ", d as (select Dwtz.*, cast(strftime('%Y', TzDate) as integer) as y, " +
                                   "(select Value from OtherField o where o.CID = Dwtz.CID and o.Name = '台企性质') as n from Dwtz where CID in (select ID from tree)) ";

        /// <summary>Cls_DwtzTj_TWtztjb (074 TSTZ): the investments under @CID of year @NianDu by agreed amount, Seq 1 below 1000万,
        /// 2 up to 5000万, 3 up to 1亿, 4 above, 5 all: 宗数 and the sums.</summary>
        [Proc("DwtzTj_TWtztjb")]
        static void DwtzTj_TWtztjb(ProcContext c)
        {
            c.CheckUser();
            c.Select(Investments + ", b(Seq, Lo, Hi) as (values (1, null, 1000), (2, 1000, 5000), (3, 5000, 10000), (4, 10000, null), (5, null, null)) " +
                     "select b.Seq, count(d.ID) as 宗数, total(d.TzJe1) as 协议投资额, total(d.TzJe2) as 协议利用台资额, total(d.TzJe3) as 实际投入台资额 from b left join d " +
                     "on d.y = @NianDu and (b.Lo is null or ifnull(d.TzJe1, 0) >= b.Lo) and (b.Hi is null or ifnull(d.TzJe1, 0) < b.Hi) group by b.Seq order by b.Seq",
                     ("Node", c.Long("CID")));
        }

        /// <summary>Cls_DwtzTj_GDtzqytjb (095 TZQY): the investments under @CID of year @NianDu (xm '01年') and up to it ('02累计'):
        /// the founding ones by the enterprise's 台企性质 (独资, 合资, 合作), those adding capital (增资), the enterprises and the sums.</summary>
        [Proc("DwtzTj_GDtzqytjb")]
        static void DwtzTj_GDtzqytjb(ProcContext c)
        {
            c.CheckUser();
            string Of(string when, string name, params string[] sums) => "count(case when " + when + " then 1 end) as " + name + "宗数" +
                string.Concat(sums.Select((s, i) => ", total(case when " + when + " then d.TzJe" + (i + 1) + " end) as " + name + s));
            c.Select(Investments + ", p(xm, op) as (values ('01年', 0), ('02累计', 1)) select p.xm, " + Of("d.Seq = 1 and d.n = '独资'", "独资", "投资额") + ", " +
                     string.Join(", ", new[] { "合资", "合作" }.Select(n => Of("d.Seq = 1 and d.n = '" + n + "'", n, "协议投资额", "协议利用台资额"))) + ", " +
                     Of("d.Seq > 1", "增资", "协议投资额", "协议利用台资额") + ", count(distinct d.CID) as 企业总数, total(d.TzJe1) as 协议投资总额, " +
                     "total(d.TzJe2) as 协议利用台资总额, total(d.TzJe3) as 实际投入总额 from p left join d on d.y = @NianDu or (p.op = 1 and d.y < @NianDu) group by p.xm order by p.xm",
                     ("Node", c.Long("CID")));
        }

        /// <summary>Cls_DwtzTj_TWZztz (261 ZZQY): the enterprises under @CID that added capital (an investment after their first) in year
        /// @NianDu, by 所属地区 (ID, Subject, Suffix, HuiYuan 1 for a member, 增资宗数 and the sums), then the total (Suffix '#合计').</summary>
        [Proc("DwtzTj_TWZztz")]
        static void DwtzTj_TWZztz(ProcContext c)
        {
            c.CheckUser();
            const string sums = "total(TzJe1) as 协议投资额, total(TzJe2) as 协议利用台资额, total(TzJe3) as 实际投入台资额";
            c.Select(Investments + ", e as (select CID, count(*) as 增资宗数, " + sums + " from d where Seq > 1 and y = @NianDu group by CID) " +
                     "select * from (select k.ID, k.Subject, k.Suffix, (select Value from OtherField o where o.CID = k.ID and o.Name = '所属地区') as 所属地区, " +
                     "(select count(*) from OtherField o where o.CID = k.ID and o.Name = '是否会员' and o.Value = '是') as HuiYuan, e.增资宗数, e.协议投资额, e.协议利用台资额, e.实际投入台资额 " +
                     "from e join Catalog k on k.ID = e.CID union all select null, '合计', '#合计', null, null, ifnull(sum(增资宗数), 0), total(协议投资额), total(协议利用台资额), " +
                     "total(实际投入台资额) from e) order by Suffix like '#%', 所属地区, Subject", ("Node", c.Long("CID")));
        }

        /// <summary>
        /// Cls_DwtzTj_TWXztz (273's XZTZ.ascx, 新增投资): the investments (Dwtz, 031/032) of year @NianDu of the enterprise
        /// entries under @CID, by month and unit: enterprises, investments and the sums of their four amounts; then 合计.
        /// </summary>
        [Proc("DwtzTj_TWXztz")]
        static void DwtzTj_TWXztz(ProcContext c)
        {
            c.CheckUser();
            const string sums = "count(distinct d.CID) as 企业数, count(*) as 项目数, sum(d.TzJe1) as 金额1, sum(d.TzJe2) as 金额2, sum(d.TzJe3) as 金额3, sum(d.TzJe4) as 金额4 ";
            const string year = "from Dwtz d where d.CID in (select ID from tree) and cast(strftime('%Y', d.TzDate) as integer) = @NianDu ";
            c.Select(ClTo_G.Tree + "select cast(strftime('%m', d.TzDate) as integer) as 月份, d.TzDw as 单位, " + sums + year + "group by 1, 2 " +
                     "union all select '合计', d.TzDw, " + sums + year + "group by d.TzDw order by 1, 2", ("Node", c["CID"]));
        }

        /// <summary>
        /// Cls_DwtzTj_TWDqy (273's TZXM.ascx, 投资项目): each enterprise entry under @CID with investments (Dwtz) in year @NianDu,
        /// by unit, the largest first: its investments and the sums of their four amounts.
        /// </summary>
        [Proc("DwtzTj_TWDqy")]
        static void DwtzTj_TWDqy(ProcContext c)
        {
            c.CheckUser();
            c.Select(ClTo_G.Tree + "select k.Subject as 企业, d.TzDw as 单位, count(*) as 项目数, sum(d.TzJe1) as 金额1, sum(d.TzJe2) as 金额2, sum(d.TzJe3) as 金额3, " +
                     "sum(d.TzJe4) as 金额4 from Dwtz d join Catalog k on k.ID = d.CID where d.CID in (select ID from tree) " +
                     "and cast(strftime('%Y', d.TzDate) as integer) = @NianDu group by d.CID, d.TzDw order by sum(d.TzJe1) desc, k.Subject", ("Node", c["CID"]));
        }
    }
}
