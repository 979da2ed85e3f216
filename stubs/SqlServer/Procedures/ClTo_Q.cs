// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_Q calls (who may read or
// write one extra field of an entry).
namespace SqlServerStandIn
{
    static class ClTo_Q
    {
        /// <summary>
        /// Cls_QtRightInfo, extra field @Sequence of entry @CID: @Para OtAdd gives user @UID the right @RID
        /// (0, 1, 2, 4: the boxes of 286's page), OtUpd sets right row @ID to @UID/@RID, OtDel drops row @ID;
        /// each, and OtGet, then gives the field's rows (ID, UID, RID).
        /// </summary>
        [Proc("QtRightInfo")]
        static void QtRightInfo(ProcContext c)
        {
            c.CheckUser();
            switch (c.Str("Para"))
            {
                case "OtAdd": c.Exec("insert into OtherFieldRight (CID, Sequence, UID, RID) values (@CID, @Sequence, @UID, @RID)"); break;
                case "OtUpd": c.Exec("update OtherFieldRight set UID = @UID, RID = @RID where ID = @ID"); break;
                case "OtDel": c.Exec("delete from OtherFieldRight where ID = @ID"); break;
                case "OtGet": break;
                default: throw c.Raise("QtRightInfo: @Para " + c.Str("Para") + " is not written");
            }
            c.Select("select ID, UID, RID from OtherFieldRight where CID = @CID and Sequence = @Sequence order by ID");
        }
    }
}
