// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_U calls (password change).
namespace SqlServerStandIn
{
    static class ClTo_U
    {
        /// <summary>Cls_UpdatePassword: the operator's password hash becomes @NewPslwd; gives the row count.</summary>
        [Proc("UpdatePslwd")]
        static void UpdatePslwd(ProcContext c)
        {
            c.CheckUser();
            c.Count(c.Exec("update Users set Pslwd = @NewPslwd where UID = @OperationUid"));
        }
    }
}
