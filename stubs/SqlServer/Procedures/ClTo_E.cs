// Stands in for SQL Server: the stored procedure that ZaltaTro's module ClTo_E calls (GetExec).
namespace SqlServerStandIn
{
    static class ClTo_E
    {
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
