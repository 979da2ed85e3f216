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
        /// @MailID when given) takes state @ProcessState (0 not yet reached, 1 in progress, 2 finished, 4 stopped, 11 overdue); gives the row count.
        /// </summary>
        [Proc("updateprocessstate")]
        static void UpdateProcessState(ProcContext c)
        {
            c.CheckUser();
            c.Count(c.Exec("update MailTo set ProcessState = @ProcessState where CID = @CID and Batch = @Batch and Sequence = @Sequence and (@MailID is null or MailID = @MailID)"));
        }

        /// <summary>
        /// Cls_UpdateQuatatix_Sys: system parameter @InfoName becomes @InfoValue (made when missing); a system administrator's job,
        /// but for a user's own boxes (067's states 37, 107, 108): his inbox g&lt;uid&gt;, send box gSEND&lt;uid&gt;, address book gMyTXL&lt;uid&gt;. Gives the row count.
        /// </summary>
        [Proc("UpdateQuatatix_Sys")]
        static void UpdateQuatatix_Sys(ProcContext c)
        {
            string uid = c.Long("OperationUid").ToString(), name = c.Str("InfoName") ?? "";
            bool own = System.Array.Exists(new[] { "g", "gSEND", "gMyTXL" }, k => string.Equals(name, k + uid, System.StringComparison.OrdinalIgnoreCase)) && c.UserOk();
            if (!own && !c.IsSysAdmin()) throw c.Raise("只有系统管理员可以设置系统参数");
            c.Count(c.Exec("insert into SysPara (SysPara, SysValue) values (@InfoName, @InfoValue) on conflict (SysPara) do update set SysValue = excluded.SysValue"));
        }

        /// <summary>
        /// Cls_UpdateOtherFieldRefers (@FromCID of this database): entry @CID's extra fields become copies of
        /// @FromCID's (names, kinds, items, values), and @FromCID is kept as where they came from
        /// (GetOtherFieldRefer); gives the count of fields. Nothing when @FromCID is @CID or no entry.
        /// </summary>
        [Proc("UpdateOtherFieldRefers")]
        static void UpdateOtherFieldRefers(ProcContext c)
        {
            c.CheckUser();
            if (c.Long("FromCID") == c.Long("CID") || c.Scalar("select ID from Catalog where ID = @FromCID") == null) { c.Count(0); return; }
            c.Exec("delete from OtherField where CID = @CID");
            int n = c.Exec("insert into OtherField (CID, Sequence, Name, OfType, SubItems, Value) select @CID, Sequence, Name, OfType, SubItems, Value from OtherField where CID = @FromCID");
            c.Exec("insert into OtherFieldRefer (CID, FromCID) values (@CID, @FromCID) on conflict (CID) do update set FromCID = excluded.FromCID");
            c.Count(n);
        }

        /// <summary>
        /// Cls_UpdateMode, @Mode 55 or 60 (205 gdbh.aspx): the files (not the folders) of category @CID are
        /// given new archive numbers (ArchiveNo): a prefix (55: the one sent; 60: the category's own ArchiveNo),
        /// the joint (LJFS_JH 1 '-', 2 '/', 3 '.', else none) and their number, 1 up, padded to Ws_JH digits,
        /// numbered by FileDate (BHFS_JH 1), Subject (2) or as made. The settings come after ",###" in @Pslwd
        /// (Suff_GD,Ws_JH,LJFS_JH,BHFS_JH). Gives the row count. @Mode 52 (116 cancel.aspx, ArchiveBase.Archive_Cancel):
        /// entry @CID's archive number is cancelled (ArchiveNo NULL).
        /// </summary>
        [Proc("UpdateMode")]
        static void UpdateMode(ProcContext c)
        {
            c.CheckUser();
            if (c.Long("Mode") == 52) { c.Count(c.Exec("update Catalog set ArchiveNo = null where ID = @CID")); return; }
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
            if (c.Long("State") == -999) { UpdateExt(c); return; }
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

        /// <summary>Cls_UpdateZTC: subject term @ZTCID (added when new) takes @ZTC, @Gfc, @FLH, @Description; gives the row count.</summary>
        [Proc("UpdateZTC")]
        static void UpdateZTC(ProcContext c)
        {
            c.CheckUser();
            c.Count(c.Exec("insert into t_ZTC (ZTCID, ZTC, Gfc, FLH, Description) values (@ZTCID, @ZTC, @Gfc, @FLH, @Description) " +
                           "on conflict (ZTCID) do update set ZTC = excluded.ZTC, Gfc = excluded.Gfc, FLH = excluded.FLH, Description = excluded.Description"));
        }

        /// <summary>Cls_UpdatePaperState: paper copy @Sequence of entry @CID takes @State and @Description; gives the row count.</summary>
        [Proc("UpdatePaperState")]
        static void UpdatePaperState(ProcContext c)
        {
            c.CheckUser();
            c.Count(c.Exec("update Papers set State = @State, Description = @Description where CID = @CID and Sequence = @Sequence"));
        }

        /// <summary>Cls_UpdateSearchPara: the search conditions of saved-search category @CID; @SearchWord '&&&Delete' drops them. Gives the row count.</summary>
        [Proc("UpdateSearchPara")]
        static void UpdateSearchPara(ProcContext c)
        {
            c.CheckUser();
            if (c.Str("SearchWord") == "&&&Delete") { c.Count(c.Exec("delete from SearchPara where CID = @CID")); return; }
            c.Count(c.Exec("insert or replace into SearchPara (CID, SearchWord, StartDate, EndDate, FullText, OtherField, Category, Catalog, XMLa, StrOrder, CategoryID, Description) " +
                           "values (@CID, @SearchWord, @StartDate, @EndDate, @FullText, @OtherField, @Category, @Catalog, @XMLa, @StrOrder, @CategoryID, @Desc)"));
        }

        /// <summary>Cls_UpdateOtherFieldValue: the value of extra field @Sequence of entry @CID becomes @Value; gives the row count.</summary>
        [Proc("UpdateOtherFieldValue")]
        static void UpdateOtherFieldValue(ProcContext c)
        {
            c.CheckUser();
            c.Count(c.Exec("update OtherField set Value = @Value where CID = @CID and Sequence = @Sequence"));
        }

        /// <summary>
        /// Cls_UpdateOtherField: extra field @OldSequence of entry @CID moves to @Sequence (@Name '9999####'), or takes
        /// @Sequence, @Name, @OfType, @SubItems and @Value; with @OldSequence NULL a new field @Sequence; with both NULL
        /// (the TW pages) the field named @Name takes @OfType, @SubItems and @Value, or is added after the last. Gives the row count.
        /// </summary>
        [Proc("UpdateOtherField")]
        static void UpdateOtherField(ProcContext c)
        {
            c.CheckUser();
            if (!c.Has("Sequence") && !c.Has("OldSequence"))
            {
                int n = c.Exec("update OtherField set OfType = @OfType, SubItems = @SubItems, Value = @Value where CID = @CID and Name = @Name");
                c.Count(n > 0 ? n : c.Exec("insert into OtherField (CID, Sequence, Name, OfType, SubItems, Value) " +
                                           "select @CID, ifnull(max(Sequence), 0) + 1, @Name, @OfType, @SubItems, @Value from OtherField where CID = @CID"));
            }
            else if (!c.Has("OldSequence"))
                c.Count(c.Exec("insert or replace into OtherField (CID, Sequence, Name, OfType, SubItems, Value) values (@CID, @Sequence, @Name, @OfType, @SubItems, @Value)"));
            else if (c.Str("Name") == "9999####")
                c.Count(c.Exec("update OtherField set Sequence = @Sequence where CID = @CID and Sequence = @OldSequence"));
            else
                c.Count(c.Exec("update OtherField set Sequence = @Sequence, Name = @Name, OfType = @OfType, SubItems = @SubItems, Value = @Value where CID = @CID and Sequence = @OldSequence"));
        }

        /// <summary>
        /// Cls_UpdateProp (256 ProName.aspx): entry @CID's field labels ("label,2,label,2,..."), @Prop its own,
        /// @PropSub those it and the entries below it take (GetProp); a NULL leaves that one as it is. Gives 1.
        /// </summary>
        [Proc("UpdateProp")]
        static void UpdateProp(ProcContext c)
        {
            c.CheckUser();
            c.Count(c.Exec("insert into Prop (CID, Prop, PropSub) values (@CID, @Prop, @PropSub) " +
                           "on conflict (CID) do update set Prop = coalesce(excluded.Prop, Prop), PropSub = coalesce(excluded.PropSub, PropSub)"));
        }

        /// <summary>
        /// updatecatalog with @State -999 (341's card edit): extra @Quantity (getfile_ext's ID) of entry @CID takes
        /// number @Pages (the extra that had it takes the old one), title @Subject and date @FileDate.
        /// </summary>
        static void UpdateExt(ProcContext c)
        {
            var old = ("Old", c.Scalar("select Sequence from Files_Ext where rowid = @Quantity and ID = @CID"));
            if (old.Item2 == null) { c.Count(0); return; }
            foreach (var table in new[] { "Files_Ext", "Files_ExtInfo" })
            {
                c.Exec("update " + table + " set Sequence = -1 where ID = @CID and Sequence = @Pages");
                c.Exec("update " + table + " set Sequence = @Pages where ID = @CID and Sequence = @Old", old);
                c.Exec("update " + table + " set Sequence = @Old where ID = @CID and Sequence = -1", old);
            }
            c.Exec("insert or ignore into Files_ExtInfo (ID, Sequence) values (@CID, @Pages)");
            c.Exec("update Files_ExtInfo set Subject = @Subject, FileDate = @Date where ID = @CID and Sequence = @Pages", ("Date", ClTo_A.DateOf(c.Str("FileDate"))));
            c.Select("select * from Catalog where ID = @CID");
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

        /// <summary>The Prop of a process model kept for @UID: 0 shared (UID 0), 1 a group's, 2 a user's.</summary>
        internal const string ModelProp = "case when @UID = 0 then 0 when (select IsMember from Users where UID = @UID) = 1 then 1 else 2 end";

        /// <summary>
        /// Cls_UpdateProcessModel (155 save.aspx): process model @PMID (0: a new one) takes @Subject, @Tag, @UID (its
        /// owner, 0 shared), @PMUID (its author), @Desc, its Prop from @UID. Gives its PMID and Prop.
        /// </summary>
        [Proc("UpdateProcessModel")]
        static void UpdateProcessModel(ProcContext c)
        {
            c.CheckUser();
            long id = c.Long("PMID");
            if (id == 0)
            {
                c.Exec("insert into ProcessModel (Subject, Tag, UID, Sequence, PMUID, \"Desc\", Prop) values (@Subject, @Tag, @UID, ifnull(@Sequence, 0), @PMUID, @Desc, " + ModelProp + ")");
                id = c.LastId();
            }
            else c.Exec("update ProcessModel set Subject = @Subject, Tag = @Tag, UID = @UID, PMUID = @PMUID, \"Desc\" = @Desc, Prop = " + ModelProp + " where PMID = @PMID");
            c.Select("select PMID, Prop from ProcessModel where PMID = @Id", ("Id", id));
        }

        /// <summary>
        /// Cls_UpdatePModelForm (230 ProcessModel.aspx): the form of process model @PMID and its fields, their values
        /// empty, become the form of the process mail of step @MailID (MailForm, MailFormControl), as 230's own
        /// AddProcessForm would copy them; a model without a form gives nothing. Gives the mail's form.
        /// </summary>
        [Proc("UpdatePModelForm")]
        static void UpdatePModelForm(ProcContext c)
        {
            c.CheckUser();
            if (c.Exec("insert into MailForm (CID, MailID, Description, Size, Content) select t.CID, t.MailID, f.Description, f.Size, f.Content " +
                       "from ProcessModelForm f join MailTo t on t.MailID = @MailID where f.PMID = @PMID") == 0) { c.Select("select * from MailForm where 0"); return; }
            long form = c.LastId();
            c.Exec("insert into MailFormControl (MailFID, CID, Sequence, Name, OfType, SubItems, Value, CanWrite, Description) " +
                   "select @Form, (select CID from MailForm where MailFID = @Form), Sequence, Name, OfType, SubItems, '', CanWrite, Description " +
                   "from ProcessModelFormControl where PMFID = (select PMFID from ProcessModelForm where PMID = @PMID) order by Sequence", ("Form", form));
            c.Select("select * from MailForm where MailFID = @Form", ("Form", form));
        }

        /// <summary>Cls_UpdateGeog (245 addgeog.aspx): storage location @GeogID added, or its @Zone and @Description changed.</summary>
        [Proc("UpdateGeog")]
        static void UpdateGeog(ProcContext c)
        {
            c.CheckUser();
            c.Count(c.Exec("insert into Geog (GeogID, Zone, Description) values (@GeogID, @Zone, @Description) " +
                           "on conflict(GeogID) do update set Zone = @Zone, Description = @Description"));
        }

        /// <summary>
        /// Cls_UpdateMailTo: step @MailID of a process mail takes the values sent (process, receiver, Tel's
        /// named values, days, answer, SMS ...); @UID and @SMS NULL keep theirs. Gives the row count.
        /// </summary>
        [Proc("UpdateMailTo")]
        static void UpdateMailTo(ProcContext c)
        {
            c.CheckUser();
            c.Count(c.Exec("update MailTo set Mode = @Mode, MailType = @MailType, Process = @Process, Address = @Address, Receiver = @Receiver, Zip = @Zip, Tel = @Tel, " +
                           "Officer = @Officer, IsAnswer = @IsAnswer, Days = @Days, Description = @Description, UID = ifnull(@UID, UID), SMS = ifnull(@SMS, SMS), " +
                           "Mphone = @Mphone, ProcessDesc = @ProcessDesc where MailID = @MailID"));
        }

        /// <summary>
        /// Cls_UpdateUser (052): the details of user or group @Uid that are sent (Name, CName, Address, Zip, Tel, MailBox,
        /// Email, Description; @UserPslwd a new password hash, ********** keeps it, as 081's GARRAVEX_UpDateUser sends) are stored; gives its row. A name another has is an error.
        /// @Address UPDATEPW stores the password alone (215), AllSize (319's quota) nothing.
        /// </summary>
        [Proc("UpdateUser")]
        static void UpdateUser(ProcContext c)
        {
            c.CheckUser();
            string op = c.Str("Address");
            if (op == "UPDATEPW") c.Exec("update Users set Pslwd = @UserPslwd where UID = @Uid"); // 215: the password alone
            if (op == "UPDATEPW" || op == "AllSize") { c.Select("select " + ClTo_G.UserColumns + " from Users where UID = @Uid"); return; } // AllSize (319): no quota kept
            if (System.Convert.ToInt64(c.Scalar("select count(*) from Users where Name = @Name and UID <> @Uid")) > 0) throw c.Raise("用户名已存在: " + c.Str("Name"));
            c.Exec("update Users set Name = ifnull(@Name, Name), CName = ifnull(@CName, CName), Address = ifnull(@Address, Address), Zip = ifnull(@Zip, Zip), " +
                   "Tel = ifnull(@Tel, Tel), MailBox = ifnull(@MailBox, MailBox), Email = ifnull(@Email, Email), Description = ifnull(@Description, Description), " +
                   "Pslwd = case when ifnull(@UserPslwd, '**********') = '**********' then Pslwd else @UserPslwd end where UID = @Uid");
            c.Select("select " + ClTo_G.UserColumns + " from Users where UID = @Uid");
        }

        /// <summary>
        /// Cls_UpdateRegUserInfo (135): the registration details of the user that @Pslwd names after ",#$#" (else the
        /// operator's own), by himself or a system administrator: display name, phones, employer, department, addresses,
        /// sex, birthday. Gives his row.
        /// </summary>
        [Proc("UpdateUserUseInfo")]
        static void UpdateUserUseInfo(ProcContext c)
        {
            c.CheckUser();
            string pslwd = c.Str("Pslwd") ?? "";
            int at = pslwd.IndexOf(",#$#", System.StringComparison.Ordinal);
            long uid = at < 0 ? c.Long("OperationUid") : long.Parse(pslwd.Substring(at + 4));
            if (uid != c.Long("OperationUid") && !c.IsSysAdmin()) throw c.Raise("没有修改此用户资料的权限");
            c.Exec("update Users set CName = @UserCName, Email = @Email, SFZ = @SFZ, BGDH = @BGDH, JTDH = @JTDH, YDDH = @YDDH, GZDW = @GZDW, DWDZ = @DWDZ, " +
                   "DWYB = @DWYB, SZBM = @SZBM, DRZW = @DRZW, JTDZ = @JTDZ, JTYB = @JTYB, Description = @Description, xingbie = @XingBie, BirthDay = @BirthDay where UID = @Who",
                   ("Who", uid));
            c.Select("select " + ClTo_G.UserColumns + " from Users where UID = @Who", ("Who", uid));
        }

        /// <summary>
        /// Cls_UpdateFileTempContent (@ID, @Suffix, @Batch, @Temp, @block): the block goes on at the end of the content of
        /// filetemp's row @ID/@Batch (AddFileTemp's). Gives the row count, 0 when there is no such row.
        /// </summary>
        [Proc("UpdateFileTempContent")]
        static void UpdateFileTempContent(ProcContext c)
        {
            c.CheckUser();
            var had = c.Scalar("select content from filetemp where id = @ID and Batch = @Batch") as byte[] ?? new byte[0];
            var block = c["block"] as byte[] ?? new byte[0];
            var all = new byte[had.Length + block.Length];
            had.CopyTo(all, 0);
            block.CopyTo(all, had.Length);
            c.Count(c.Exec("update filetemp set content = @All, Suffix = @Suffix, Temp = @Temp where id = @ID and Batch = @Batch", ("All", all)));
        }
    

        /// <summary>Cls_UnDeleteCatalog: entry @ID, in the recycle bin, goes back under the folder it was deleted from (RecycleBin); one that is not there stays where it is. Gives that folder's ID (0: the top).</summary>
        [Proc("UnDeleteCatalog")]
        static void UnDeleteCatalog(ProcContext c)
        {
            c.CheckUser();
            var back = c.Query("select PID from RecycleBin where ID = @ID").Rows;
            var pid = back.Count > 0 ? back[0][0] : c.Scalar("select PID from Catalog where ID = @ID");
            c.Exec("update Catalog set PID = @Pid where ID = @ID", ("Pid", pid));
            c.Exec("delete from RecycleBin where ID = @ID");
            c.Select("select ifnull(@Pid, 0) as PID", ("Pid", pid));
        }

        /// <summary>
        /// Cls_UpdateRpt (141 rptlink): with @CID, template @RptID linked to entry @CID (连接); with @CID 0, link @RptID's
        /// name, order, tag and description changed (修改).
        /// </summary>
        [Proc("UpdateRpt")]
        static void UpdateRpt(ProcContext c)
        {
            c.CheckUser();
            if (c.Long("CID") != 0)
                c.Count(c.Exec("insert into Rpt (CID, RptCID, RptName, Sx, Tag, Description) values (@CID, @RptID, @RptName, @Sx, @Tag, @Description)"));
            else
                c.Count(c.Exec("update Rpt set RptName = @RptName, Sx = @Sx, Tag = @Tag, Description = @Description where IDx = @RptID"));
        }

        /// <summary>Cls_UpdateUserMQ (274): the operator's password-recovery question @Para1 and answer @Para2; gives his row of them.</summary>
        [Proc("updateusermq")]
        static void UpdateUserMQ(ProcContext c)
        {
            c.CheckUser();
            c.Exec("insert or replace into UserMQ (UID, Para1, Para2) values (@OperationUid, @Para1, @Para2)");
            c.Select("select UID, Para1, Para2 from UserMQ where UID = @OperationUid");
        }

        /// <summary>Cls_UpdateBGQX (AddBGQX.aspx, from 328): retention period @ID (added when new) takes the name @BGQX; gives the row count.</summary>
        [Proc("UpdateBGQX")]
        static void UpdateBGQX(ProcContext c)
        {
            c.CheckUser();
            c.Count(c.Exec("insert into BGQX (ID, BGQX) values (@ID, @BGQX) on conflict (ID) do update set BGQX = excluded.BGQX"));
        }
    }
}
