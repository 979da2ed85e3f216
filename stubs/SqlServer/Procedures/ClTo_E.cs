// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_E calls (whether an entry has content).
namespace SqlServerStandIn
{
    static class ClTo_E
    {
        /// <summary>Cls_ExistsFileContent (no operator): @IsExist 1 when entry @CID has its own content (Files), else 0.</summary>
        [Proc("ExistsFileContent")]
        static void ExistsFileContent(ProcContext c) =>
            c.Out("IsExist", System.Convert.ToInt64(c.Scalar("select count(*) from Files where ID = @CID")) > 0 ? 1 : 0);
    }
}
