// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_F calls (a body-text template applied).
namespace SqlServerStandIn
{
    static class ClTo_F
    {
        /// <summary>
        /// Cls_FromFileTpls (@FromServerName, @FromDatabaseName: this database; @FromCID the template, @ToCID the entry):
        /// the entry's body (Files) becomes a copy of the template's, with its type and size; gives the row count.
        /// </summary>
        [Proc("FromFileTpls")]
        static void FromFileTpls(ProcContext c)
        {
            c.CheckUser();
            c.Exec("delete from Files where ID = @ToCID");
            int n = c.Exec("insert into Files (ID, ConTent) select @ToCID, ConTent from Files where ID = @FromCID");
            c.Exec("update Catalog set Suffix = (select Suffix from Catalog where ID = @FromCID), Size = (select Size from Catalog where ID = @FromCID) " +
                   "where ID = @ToCID and exists (select 1 from Files where ID = @FromCID)");
            c.Count(n);
        }
    }
}
