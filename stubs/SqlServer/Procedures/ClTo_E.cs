// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_E calls (whether an entry has content; GetExec).
namespace SqlServerStandIn
{
    static class ClTo_E
    {
        /// <summary>Cls_ExistsFileContent (no operator): @IsExist 1 when entry @CID has its own content (Files), else 0.</summary>
        [Proc("ExistsFileContent")]
        static void ExistsFileContent(ProcContext c) =>
            c.Out("IsExist", System.Convert.ToInt64(c.Scalar("select count(*) from Files where ID = @CID")) > 0 ? 1 : 0);

        /// <summary>Cls_ExecFunc, @XType a folder kind ('#OtherFieldTpls' ...): the catalogue entries of that Suffix (ID, Subject ...).</summary>
        [Proc("GetExec")]
        static void GetExec(ProcContext c)
        {
            c.CheckUser();
            if (!(c.Str("XType") ?? "").StartsWith("#")) throw c.Raise("GetExec: unknown @XType " + c.Str("XType"));
            c.Select("select * from Catalog where Suffix = @XType order by ID");
        }
    

        /// <summary>Cls_EatCatalog: what lies in recycle bin @RecycleBinID (the operator's) goes for good. Gives the entries deleted (ID, FileDir: none is kept on disk).</summary>
        [Proc("EatCatalog")]
        static void EatCatalog(ProcContext c)
        {
            c.CheckUser();
            if (c.Scalar("select 1 from Catalog where ID = @RecycleBinID and Suffix = '#RecycleBin' and Owner = @OperationUid") == null) throw c.Raise("不是回收站");
            var gone = c.Select(ClTo_G.Tree + "select ID, null as FileDir from tree where ID <> @Node", ("Node", c["RecycleBinID"]));
            foreach (var row in gone.Rows)
                foreach (var table in new[] { "Files", "Files_Ext", "Files_ExtInfo", "RecycleBin", "Catalog" })
                    c.Exec("delete from " + table + " where ID = @Gone", ("Gone", row[0]));
        }
}
}
