// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_P calls (display names of a folder's fields).
namespace SqlServerStandIn
{
    static class ClTo_P
    {
        /// <summary>
        /// Cls_PropDispInfo, @Operation GetNextT: the display names (FieldName, DispName, comma-separated)
        /// that folder @CID gives its fields; none are kept, so no row comes and the defaults stand.
        /// </summary>
        [Proc("PropDispInfo")]
        static void PropDispInfo(ProcContext c)
        {
            c.CheckUser();
            if (c.Str("Operation") != "GetNextT") throw c.Raise("PropDispInfo: unknown @Operation " + c.Str("Operation"));
            c.Select("select '' as FieldName, '' as DispName where 0");
        }
    }
}
