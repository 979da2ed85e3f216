// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_U calls (password change,
// system parameters, the state of a process mail's step, archive numbers).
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
        /// Cls_UpdateMode, @Mode 55 or 60 (205 gdbh.aspx): the files (not the folders) of category @CID are
        /// given new archive numbers (ArchiveNo): a prefix (55: the one sent; 60: the category's own ArchiveNo),
        /// the joint (LJFS_JH 1 '-', 2 '/', 3 '.', else none) and their number, 1 up, padded to Ws_JH digits,
        /// numbered by FileDate (BHFS_JH 1), Subject (2) or as made. The settings come after ",###" in @Pslwd
        /// (Suff_GD,Ws_JH,LJFS_JH,BHFS_JH). Gives the row count.
        /// </summary>
        [Proc("UpdateMode")]
        static void UpdateMode(ProcContext c)
        {
            c.CheckUser();
            string pslwd = c.Str("Pslwd") ?? "";
            var set = (pslwd.Contains(",###") ? pslwd.Substring(pslwd.IndexOf(",###", System.StringComparison.Ordinal) + 4) : "").Split(',');
            string Set(int i) => i < set.Length ? set[i] : "";
            long mode = c.Long("Mode");
            if (mode != 55 && mode != 60) throw c.Raise("UpdateMode: mode " + mode);
            string prefix = mode == 60 ? c.Scalar("select ifnull(ArchiveNo, '') from Catalog where ID = @CID") as string ?? "" : Set(0);
            string joint = Set(2) switch { "1" => "-", "2" => "/", "3" => ".", _ => "" };
            int digits = int.TryParse(Set(1), out var d) && d > 0 && d < 20 ? d : 1;
            string order = Set(3) switch { "1" => "FileDate, ID", "2" => "Subject, ID", _ => "ID" };
            var files = c.Query("select ID from Catalog where PID = @CID and ifnull(Suffix, '') not like '#%' order by " + order).Rows;
            for (int n = 0; n < files.Count; n++)
                c.Exec("update Catalog set ArchiveNo = @No where ID = @File", ("No", prefix + joint + (n + 1).ToString().PadLeft(digits, '0')), ("File", files[n][0]));
            c.Count(files.Count);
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

        /// <summary>Cls_UpdateGoodsMaxMin: the stock limits @MaxQuantity, @MinQuantity of goods entry @CID; gives the row count.</summary>
        [Proc("updateGoodsMaxMin")]
        static void UpdateGoodsMaxMin(ProcContext c)
        {
            c.CheckUser();
            c.Count(c.Exec("insert into GoodsMaxMin (CID, MaxQuantity, MinQuantity) values (@CID, @MaxQuantity, @MinQuantity) " +
                           "on conflict (CID) do update set MaxQuantity = excluded.MaxQuantity, MinQuantity = excluded.MinQuantity"));
        }

        /// <summary>
        /// Cls_UpdateArchiveNO (336 ArchiveNoUpdate.aspx): entry @CID's archive number @FromArchiveNO becomes @ToArchiveNO, and
        /// so does that start of the numbers of the entries below it; gives the row count.
        /// </summary>
        [Proc("UpdateArchiveNO")]
        static void UpdateArchiveNO(ProcContext c)
        {
            c.CheckUser();
            c.Count(c.Exec("with recursive Below(ID) as (select ID from Catalog where PID = @CID union all select Catalog.ID from Catalog join Below on Catalog.PID = Below.ID) " +
                           "update Catalog set ArchiveNo = case when ID = @CID then @ToArchiveNO else @ToArchiveNO || substr(ArchiveNo, length(@FromArchiveNO) + 1) end " +
                           "where ID = @CID or (ID in (select ID from Below) and ifnull(@FromArchiveNO, '') <> '' and substr(ArchiveNo, 1, length(@FromArchiveNO)) = @FromArchiveNO)"));
        }
    }
}
