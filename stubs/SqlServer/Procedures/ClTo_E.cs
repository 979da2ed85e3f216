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
    }
}
