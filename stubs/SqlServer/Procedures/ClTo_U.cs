// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_U calls (password change,
// system parameters, the state of a process mail's step).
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

        /// <summary>
        /// Cls_UpdateProcessState: the step @Batch/@Sequence of process mail @CID (only MailTo row
        /// @MailID when given) takes state @ProcessState (0 to do, 1 done, 11 overdue); gives the row count.
        /// </summary>
        [Proc("updateprocessstate")]
        static void UpdateProcessState(ProcContext c)
        {
            c.CheckUser();
            c.Count(c.Exec("update MailTo set ProcessState = @ProcessState where CID = @CID and Batch = @Batch and Sequence = @Sequence and (@MailID is null or MailID = @MailID)"));
        }

        /// <summary>Cls_UpdateQuatatix_Sys: system parameter @InfoName becomes @InfoValue (made when missing); a system administrator's job. Gives the row count.</summary>
        [Proc("UpdateQuatatix_Sys")]
        static void UpdateQuatatix_Sys(ProcContext c)
        {
            if (!c.IsSysAdmin()) throw c.Raise("只有系统管理员可以设置系统参数");
            c.Count(c.Exec("insert into SysPara (SysPara, SysValue) values (@InfoName, @InfoValue) on conflict (SysPara) do update set SysValue = excluded.SysValue"));
        }

        /// <summary>
        /// Cls_UpdateOtherFieldRefers: refreshes MasterID/MasterName of new entry @CID from @FromCID in the
        /// extra-field tables (Archive, Archives, Item, Items), which the stand-in does not keep: nothing to do.
        /// </summary>
        [Proc("UpdateOtherFieldRefers")]
        static void UpdateOtherFieldRefers(ProcContext c)
        {
            c.CheckUser();
            c.Count(0);
        }

        /// <summary>
        /// Cls_UpdateCatalog: the standard fields of catalogue entry @CID (Subject, Author, FileDate, Tag, MjID,
        /// Emergency, Quantity, Pages, BGQX, Rela, State, GeogID, QZH, ZTC, FLH, Description); gives its row.
        /// </summary>
        [Proc("updatecatalog")]
        static void UpdateCatalog(ProcContext c)
        {
            c.CheckUser();
            c.Exec("update Catalog set Subject = @Subject, Author = @Author, FileDate = @Date, Tag = @Tag, MjID = @MjID, Emergency = @Emergency, Quantity = @Quantity, Pages = @Pages, " +
                   "BGQX = @BGQX, Rela = @Rela, State = @State, GeogID = @GeogID, QZH = @QZH, ZTC = @ZTC, FLH = @FLH, Description = @Description where ID = @CID",
                   ("Date", ClTo_A.DateOf(c.Str("FileDate"))));
            c.Select("select * from Catalog where ID = @CID");
        }
    }
}
