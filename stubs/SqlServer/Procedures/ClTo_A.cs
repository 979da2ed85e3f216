// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_A calls (adding users,
// registering, adding folders, files, process-mail steps and their daybook).
namespace SqlServerStandIn
{
    static class ClTo_A
    {
        /// <summary>
        /// Cls_AddUser: adds a user, or a group when @UidMode is an organisation or group (not 0, the
        /// plain user, nor -2, the temporary user); gives the new row (Uid, CName ...). A login name
        /// that is taken is an error.
        /// </summary>
        [Proc("AddUser")]
        static void AddUser(ProcContext c)
        {
            c.CheckUser();
            if (c.Scalar("select count(*) from Users where Name = @Name") is long n && n > 0) throw c.Raise("用户名已存在: " + c.Str("Name"));
            long mode = c.Long("UidMode");
            c.Exec("insert into Users (Name, CName, Pslwd, UidMode, IsMember, Address, Zip, Tel, MailBox, Email, Description, Pw) " +
                   "values (@Name, @CName, ifnull(@UserPslwd, ''), @Mode, @IsMember, @Address, @Zip, @Tel, @MailBox, @Email, @Description, @Pw)",
                   ("Mode", mode), ("IsMember", mode == 0 || mode == -2 ? 0 : 1), ("Pw", c.Long("Pw")));
            c.Select("select " + ClTo_G.UserColumns + " from Users where UID = @New", ("New", c.LastId()));
        }

        /// <summary>
        /// Cls_AddRegUser (a registration, with no operator): adds user @UserName with his details; @Pslwd
        /// is the password hash, then ",#$#" and a tag and ",###" and the version. The tag mireMexUser
        /// also makes the user's info box (GDBH mireMexUser, Owner the user) under folder @CateGoryID (0:
        /// the top). Gives the new user's row. A login name that is taken is an error. The details are stored, each
        /// in its Users column.
        /// </summary>
        [Proc("RegUser")]
        static void RegUser(ProcContext c)
        {
            if (c.Scalar("select count(*) from Users where Name = @UserName") is long n && n > 0) throw c.Raise("用户名已存在: " + c.Str("UserName"));
            string pslwd = c.Str("Pslwd") ?? "";
            int tagAt = pslwd.IndexOf(",#$#", System.StringComparison.Ordinal);
            string hash = ProcContext.PasswordPart(tagAt < 0 ? pslwd : pslwd.Substring(0, tagAt));
            string tag = tagAt < 0 ? "" : ProcContext.PasswordPart(pslwd.Substring(tagAt + 4));
            c.Exec("insert into Users (Name, CName, Pslwd, Email, xingbie, GZDW, SZBM, DRZW, DWDZ, YDDH, Description, SFZ, BGDH, JTDH, DWYB, JTDZ, JTYB, BirthDay, Tel, Address, Zip) " +
                   "values (@UserName, @UserCName, @Hash, @Email, @XingBie, @GZDW, @SZBM, @DRZW, @DWDZ, @YDDH, @Description, @SFZ, @BGDH, @JTDH, @DWYB, @JTDZ, @JTYB, @BirthDay, @Tel, @Address, @Zip)", ("Hash", hash));
            long uid = c.LastId();
            if (tag == "mireMexUser")
                c.Exec("insert into Catalog (PID, Subject, Suffix, GDBH, Owner, Author, FileDate, Mode) values (nullif(@CateGoryID, 0), ifnull(@UserCName, @UserName), '#Category', 'mireMexUser', @New, ifnull(@UserCName, @UserName), getdate(), " +
                       "ifnull((select Mode from Catalog where ID = @CateGoryID), 1))", ("New", uid));
            c.Select("select " + ClTo_G.UserColumns + " from Users where UID = @New", ("New", uid));
        }

        /// <summary>
        /// Cls_AddCategory, @Operation 新建类型: a new folder @CategoryName (Suffix @Categorysuffix) under
        /// @ToID (NULL or 0: the top), made by the operator. @CategoryTag "mireMexUser,name" makes it that
        /// user's info box (GDBH mireMexUser, Owner the user) when he has none yet, else a plain folder;
        /// another mark of the program's (mireMex...) becomes its GDBH, any other tag (227's 主题词) its Tag. Gives the new entry's row (ID ...).
        /// </summary>
        [Proc("addcategory")]
        static void AddCategory(ProcContext c)
        {
            c.CheckUser();
            if (c.Str("Operation") != "新建类型") throw c.Raise("addcategory: unknown @Operation " + c.Str("Operation"));
            string tag = c.Str("CategoryTag") ?? "";
            bool mark = tag.StartsWith("mireMex", System.StringComparison.Ordinal);
            object gdbh = mark ? tag : null, owner = c.Long("OperationUid");
            if (tag.StartsWith("mireMexUser,", System.StringComparison.Ordinal))
            {
                gdbh = null;
                var user = c.Scalar("select UID from Users where Name = @Who and IsMember = 0 and not exists (select 1 from Catalog where GDBH = 'mireMexUser' and Owner = Users.UID)", ("Who", tag.Substring(12)));
                if (user != null) { gdbh = "mireMexUser"; owner = user; }
            }
            c.Exec("insert into Catalog (PID, Subject, Suffix, GDBH, Tag, Owner, Author, FileDate, Mode, Kind, MjID, Tier, Tier_Sequence, State, BGQX, Rela, QZH, ArchiveNo, GeogID, Description, Operation) " +
                   "values (nullif(@ToID, 0), @CategoryName, ifnull(nullif(@Categorysuffix, ''), '#Category'), @Gdbh, @Tag, @Owner, @Author, getdate(), @Mode, @Kind, @MjID, @Tier, @Tier_Sequence, @State, @BGQX, @Rela, @QZH, @ArchiveNo, @GeogID, @Description, @Operation)",
                   ("Gdbh", gdbh), ("Tag", mark || tag == "" ? null : tag), ("Owner", owner));
            c.Select("select * from Catalog where ID = @New", ("New", c.LastId()));
        }

        /// <summary>
        /// Cls_AddFile, @Operation 新建 (新建条目: 006's entries typed in): a new file @Subject (Suffix its extension, @Size bytes, dated
        /// @FileDate) in folder @ToFolderID, made by the operator. Gives the new entry's row (ID ...).
        /// </summary>
        [Proc("addfile")]
        static void AddFile(ProcContext c)
        {
            c.CheckUser();
            if (c.Str("Operation") != "新建" && c.Str("Operation") != "新建条目") throw c.Raise("addfile: unknown @Operation " + c.Str("Operation"));
            c.Exec("insert into Catalog (PID, Subject, Suffix, GDBH, Owner, Author, FileDate, Size, Mode, Kind, MjID, Tier, Tier_Sequence, State, BGQX, Quantity, Pages, Rela, Emergency, QZH, ArchiveNo, GeogID, ZTC, FLH, Description, Operation) " +
                   "values (nullif(@ToFolderID, 0), @Subject, @Suffix, nullif(@Tag, ''), @OperationUid, @Author, @Date, ifnull(@Size, 0), @Mode, @Kind, @MjID, @Tier, @Tier_Sequence, @State, @BGQX, @Quantity, @Pages, @Rela, @Emergency, @QZH, @ArchiveNo, @GeogID, @ZTC, @FLH, @Description, @Operation)",
                   ("Date", DateOf(c.Str("FileDate"))));
            c.Select("select * from Catalog where ID = @New", ("New", c.LastId()));
        }

        /// <summary>
        /// Cls_AddMailTo: a step (@Batch, @Sequence) of process mail @CID to user @UID (@UID 0, as 003's
        /// NewMail and 196 send it: the user whose name is @Receiver), sent at @MailToTime, not yet
        /// reached (ProcessState 0). @Batch 0 starts the mail's next batch (as the
        /// "提交" step of a new mail does), @Sequence 0 takes the step after the batch's last. Gives
        /// the step's row (MailID, Batch, Sequence ...).
        /// </summary>
        [Proc("addmailto")]
        static void AddMailTo(ProcContext c)
        {
            c.CheckUser();
            long batch = c.Long("Batch"), sequence = c.Long("Sequence");
            if (batch == 0) batch = 1 + (long)c.Scalar("select ifnull(max(Batch), 0) from MailTo where CID = @CID");
            if (sequence == 0) sequence = 1 + (long)c.Scalar("select ifnull(max(Sequence), 0) from MailTo where CID = @CID and Batch = @B", ("B", batch));
            c.Exec("insert into MailTo (CID, Batch, Sequence, UID, MailType, Receiver, IsAnswer, Days, Mode, Process, Officer, Address, Zip, Tel, MailToTime, Description, SMS, Mphone, ProcessDesc) " +
                   "values (@CID, @B, @S, ifnull(nullif(@UID, 0), ifnull((select min(UID) from Users where CName = @Receiver), 0)), @MailType, @Receiver, @IsAnswer, @Days, @Mode, @Process, @Officer, @Address, @Zip, @Tel, @Time, @Description, @SMS, @Mphone, @ProcessDesc)",
                   ("Time", DateOf(c.Str("MailToTime"))), ("B", batch), ("S", sequence));
            c.Select("select * from MailTo where MailID = @New", ("New", c.LastId()));
        }

        /// <summary>
        /// Cls_AddDayBook: an entry of the daybook of mail @CID (step @Batch/@Sequence, MailTo row
        /// @MailID), by the operator at @Time: the answer to that step, which, in progress (ProcessState 1),
        /// is finished (2; MailType 11, 只要其中一人处理: with the other receivers of its step). When no
        /// receiver of its step is left, the batch's next step opens (0 to 1). Gives the entry's row (ID ...).
        /// </summary>
        [Proc("adddaybook")]
        static void AddDayBook(ProcContext c)
        {
            c.CheckUser();
            c.Exec("insert into DayBook (CID, Batch, Sequence, MailID, UID, Time, Process, Author, Address, Description, SendTo, SMS, Mphone, Subject) " +
                   "values (@CID, @Batch, @Sequence, @MailID, @OperationUid, @At, @Process, @Author, @Address, @Description, @SendTo, @SMS, @Mphone, @Subject)",
                   ("At", DateOf(c.Str("Time"))));
            long id = c.LastId();
            const string Step = "from MailTo s where s.CID = m.CID and s.Batch = m.Batch";
            if (c.Exec("update MailTo set ProcessState = 2 where MailID = @MailID and ProcessState = 1") > 0)
            {
                c.Exec("update MailTo set ProcessState = 2 where ProcessState in (0, 1) and exists (select 1 from MailTo m where m.MailID = @MailID and m.MailType = 11 " +
                       "and m.CID = MailTo.CID and m.Batch = MailTo.Batch and m.Sequence = MailTo.Sequence)");
                c.Exec("update MailTo set ProcessState = 1 where MailID in (select n.MailID from MailTo m join MailTo n on n.CID = m.CID and n.Batch = m.Batch where m.MailID = @MailID " +
                       "and not exists (select 1 " + Step + " and s.Sequence = m.Sequence and s.ProcessState in (0, 1)) " +
                       "and n.ProcessState = 0 and n.Sequence = (select min(s.Sequence) " + Step + " and s.Sequence > m.Sequence and s.ProcessState = 0))");
            }
            c.Select("select * from DayBook where ID = @New", ("New", id));
        }

        /// <summary>
        /// A date the client sent as text (in its own culture or the invariant one); now when there is none. Text that is no
        /// date is refused as SQL Server refuses to convert it (Msg 241).
        /// </summary>
        internal static string DateOf(string text)
        {
            System.DateTime d;
            if (string.IsNullOrWhiteSpace(text)) d = System.DateTime.Now;
            else if (!System.DateTime.TryParse(text, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, out d)
                && !System.DateTime.TryParse(text, out d)) throw new ProcError("Conversion failed when converting date and/or time from character string.", 241);
            return d.ToString("yyyy-MM-dd HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Cls_AllFind (Search_Super): the entries under @CID (all when 0) made from day @T1 through day @T2 (today's date: until now) whose
        /// subject is like @KeyX, its part before a condition (###, the program's SQL on the entry's columns, 126's), wrapped in % when it has none (with @OtherField also author, keywords, class number or description),
        /// folders when @CateGory is set and files when @Catalog is; after ",#$#" a condition on the entry's extra fields
        /// (OtherField's Name, Value: 033, 340, 043). Ordered as @StrOrder asks (opencategory), else newest first.
        /// @XML -888 gives only ID and Suffix (the callers fetch the rest by ID). Full text is not searched.
        /// </summary>
        [Proc("AllFind")]
        static void AllFind(ProcContext c)
        {
            c.CheckUser();
            string keyX = c.Str("KeyX") ?? "";
            int otherAt = keyX.IndexOf(",#$#", System.StringComparison.Ordinal);
            string[] keyAndCondition = (otherAt < 0 ? keyX : keyX.Substring(0, otherAt)).Split(new[] { "###" }, 2, System.StringSplitOptions.None);
            string key = keyAndCondition[0], condition = keyAndCondition.Length > 1 ? " and (" + keyAndCondition[1] + ")" : "";
            if (otherAt >= 0) condition += " and ID in (select CID from OtherField where " + keyX.Substring(otherAt + 4) + ")";
            string fields = c.Long("OtherField") != 0 ? "Subject || ' ' || ifnull(Author, '') || ' ' || ifnull(ZTC, '') || ' ' || ifnull(FLH, '') || ' ' || ifnull(Description, '')" : "Subject";
            c.Select((c.Long("CID") == 0 ? "with tree(ID) as (select ID from Catalog) " : ClTo_G.Tree) + "select " + (c.Long("XML") == -888 ? "ID, Suffix" : "*") + " from Catalog where ID in (select ID from tree) and ID <> @Node " +
                     "and " + fields + " like @Key and date(CreateDate) between date(@From) and date(@To) " +
                     "and (case when ifnull(Suffix, '') like '#%' then @CateGory else @Catalog end) <> 0" + condition + ClTo_O.OrderBy(c, " order by CreateDate desc, ID desc"),
                     ("Node", c.Long("CID")), ("Key", key.Contains('%') ? key : "%" + key + "%"), ("From", DateOf(c.Str("T1"))), ("To", DateOf(c.Str("T2"))));
        }

        /// <summary>Cls_ArchiveNoFound (no operator): @IsFound 1 when an entry already has archive number @ArchiveNo, else 0.</summary>
        [Proc("ArchiveNoFound")]
        static void ArchiveNoFound(ProcContext c) =>
            c.Out("IsFound", c.Scalar("select count(*) from Catalog where ArchiveNo = @ArchiveNo and ifnull(@ArchiveNo, '') <> ''") is long n && n > 0 ? 1 : 0);

        /// <summary>Cls_AddUserRight: user or group @Uid gets the right bits @SlRole on entry @ID with the security level @SlMj.</summary>
        [Proc("AddUserRight")]
        static void AddUserRight(ProcContext c)
        {
            c.CheckUser();
            c.Count(c.Exec("insert into CatalogRight (CID, UID, RightCode, SlMj) values (@ID, @Uid, @SlRole, ifnull(@SlMj, 0)) on conflict (CID, UID) do update set RightCode = excluded.RightCode, SlMj = excluded.SlMj"));
        }

        /// <summary>
        /// Cls_AutoTotalF: the entries under @CID made from @Sdate to @Edate (CreateDate), @TP 1 the
        /// categories, 2 the folders ('#Folder'), counted by year and @TM: 1 security level, 2 retention
        /// period, 3 creator (the owner's display name; @CreatorF given, only that one's).
        /// </summary>
        [Proc("AutoTotalF")]
        static void AutoTotalF(ProcContext c)
        {
            c.CheckUser();
            string kind = c.Long("TP") switch { 1 => ClTo_G.CategoryOnly, 2 => "Suffix = '#Folder'", _ => throw c.Raise("AutoTotalF: @TP " + c.Long("TP") + " is not written") };
            string by = c.Long("TM") switch
            {
                1 => "ifnull((select Name from Mj where Mj.MjID = k.MjID), k.MjID) as 密级",
                2 => "ifnull((select BGQX from BGQX where BGQX.ID = k.BGQX), k.BGQX) as 保管期限",
                3 => "ifnull(u.CName, u.Name) as 创建者",
                _ => throw c.Raise("AutoTotalF: @TM " + c.Long("TM") + " is not written")
            };
            c.Select(ClTo_G.Tree + "select strftime('%Y', k.CreateDate) as 年度, " + by + ", count(*) as 数量 from Catalog k left join Users u on u.UID = k.Owner " +
                     "where k.ID in (select ID from tree) and k.ID <> @Node and " + kind.Replace("Suffix", "k.Suffix") + " and k.CreateDate between @Sdate and @Edate " +
                     "and (@CreatorF is null or u.CName = @CreatorF or u.Name = @CreatorF) group by 1, 2 order by 1, 2", ("Node", c.Long("CID")));
        }

        /// <summary>Cls_AddMail_Attach: a new attachment (@Subject, @Suffix, @Size, @FileDate) of batch @Batch of process mail @CID, numbered (Sequence) after the batch's last; gives its row (ID, Sequence), the content comes by WriteFile.</summary>
        [Proc("AddMail_Attach")]
        static void AddMail_Attach(ProcContext c)
        {
            c.CheckUser();
            c.Exec("insert into Mail_Attach (CID, Batch, Sequence, Subject, Suffix, Size, FileDate) values (@CID, @Batch, " +
                   "(select ifnull(max(Sequence), 0) + 1 from Mail_Attach where CID = @CID and Batch = @Batch), @Subject, @Suffix, @Size, @Date)", ("Date", DateOf(c.Str("FileDate"))));
            c.Select("select ID, Sequence from Mail_Attach where ID = @New", ("New", c.LastId()));
        }

        /// <summary>
        /// Cls_AddFile_Ext: a new extra of entry @CID, the number after its last (Files_Ext, content to come
        /// through rsToBin/WriteFile; its @Subject, @Suffix, @FileDate are not kept). Gives its row (ID, Sequence).
        /// </summary>
        [Proc("AddFile_Ext")]
        static void AddFile_Ext(ProcContext c)
        {
            c.CheckUser();
            c.Exec("insert into Files_Ext (ID, Sequence) values (@CID, 1 + (select ifnull(max(Sequence), 0) from Files_Ext where ID = @CID))");
            c.Exec("insert or replace into Files_ExtInfo (ID, Sequence, Subject, Suffix, FileDate) select ID, max(Sequence), @Subject, @Suffix, @Date from Files_Ext where ID = @CID",
                   ("Date", DateOf(c.Str("FileDate"))));
            c.Select("select ID, max(Sequence) as Sequence from Files_Ext where ID = @CID");
        }

        /// <summary>Cls_AddPaper: entry @CID gets paper copies (state 正常) up to @Quantity in all; gives the row count.</summary>
        [Proc("AddPaper")]
        static void AddPaper(ProcContext c)
        {
            c.CheckUser();
            int added = 0;
            for (long n = 1 + System.Convert.ToInt64(c.Scalar("select count(*) from Papers where CID = @CID")); n <= c.Long("Quantity"); n++)
                added += c.Exec("insert into Papers (CID, Sequence) values (@CID, @N)", ("N", n));
            c.Count(added);
        }
            /// <summary>Cls_AddMailAgent: user @CUID's process mails go to @AUID from @FromTime to @ToTime (the one delegation in force, state 0); refused when it ends before it starts.</summary>
        [Proc("AddMailAgent")]
        static void AddMailAgent(ProcContext c)
        {
            c.CheckUser();
            c.Exec("update MailAgent set State = 1 where CUID = @CUID and State = 0");
            c.Exec("insert into MailAgent (CUID, AUID, Subject, FromTime, ToTime, Description) values (@CUID, @AUID, @Subject, @From, @To, @Description)",
                   ("From", DateOf(c.Str("FromTime"))), ("To", DateOf(c.Str("ToTime"))));
            c.Select("select * from MailAgent where ID = last_insert_rowid()");
        }

        /// <summary>
        /// Cls_AddProcessTrace: a reminder (@Mode 1 SMS, 2 printed, 3 phone, 4 prompt) by @CNameT to
        /// @CNameR on the step @MailID (@Batch/@Sequence) of mail @CID. Gives the row.
        /// </summary>
        [Proc("AddProcessTrace")]
        static void AddProcessTrace(ProcContext c)
        {
            c.CheckUser();
            c.Exec("insert into ProcessTrace (CID, MailID, Batch, Sequence, PSDate, Mode, Process, CNameR, CNameT, SMSPhone, Description) " +
                   "values (@CID, @MailID, @Batch, @Sequence, @At, @Mode, @Process, @CNameR, @CNameT, @SMSPhone, @Description)", ("At", DateOf(c.Str("PSDate"))));
            c.Select("select * from ProcessTrace where ID = @New", ("New", c.LastId()));
        }

        /// <summary>
        /// Cls_AddGroupMembers (052, 042): user or group @MemberUid joins group @GroupUid (administrators only); a
        /// group may not hold itself, nor a group it is in, nor what is no user (357's -1, 未加入组的用户). Gives the row count (0: refused or already a member). @Seq above 0
        /// is the member's place (357; a member already in takes it), else he comes last; group 4096 makes him a system administrator (339).
        /// </summary>
        [Proc("AddGroupMembers")]
        static void AddGroupMembers(ProcContext c)
        {
            c.CheckUser();
            bool loop = System.Convert.ToInt64(c.Scalar("with recursive up(UID) as (select cast(@GroupUid as integer) union select g.GroupUID from GroupMembers g join up on g.MemberUID = up.UID) " +
                                                 "select count(*) from up where UID = cast(@MemberUid as integer)")) > 0;
            bool known = c.Scalar("select 1 from Users where UID = @MemberUid") != null;
            if (!c.IsSysAdmin() || loop || !known) { c.Count(0); return; }
            if (c.Long("GroupUid") == 4096) { c.Count(c.Exec("update Users set IsSysAdmin = 1 where UID = @MemberUid and IsSysAdmin = 0")); return; } // 339: the administrators
            c.Count(c.Long("Seq") > 0 ? c.Exec("insert into GroupMembers (GroupUID, MemberUID, Seq) values (@GroupUid, @MemberUid, @Seq) on conflict (GroupUID, MemberUID) do update set Seq = excluded.Seq")
                : c.Exec("insert or ignore into GroupMembers (GroupUID, MemberUID, Seq) values (@GroupUid, @MemberUid, (select ifnull(max(Seq), 0) + 1 from GroupMembers where GroupUID = @GroupUid))"));
        }
    

        /// <summary>Cls_AddRole (306): post @Name with right bits @RightID added (@ID 0) or post @ID changed; gives its row.</summary>
        [Proc("AddRole")]
        static void AddRole(ProcContext c)
        {
            c.CheckUser();
            long id = c.Long("ID");
            if (id == 0) { c.Exec("insert into Role (Name, RightID, Description) values (@Name, @RightID, @Description)"); id = c.LastId(); }
            else c.Exec("update Role set Name = @Name, RightID = @RightID, Description = @Description where ID = @ID");
            c.Select("select ID, Name, RightID, Description from Role where ID = @Which", ("Which", id));
        }
        /// <summary>
        /// Cls_AddFileTemp (@ID, @Size, @Suffix, @Batch, @Temp): the filetemp row, empty, for the operator, that a file's
        /// content sent in blocks (SerZaltatro upDataFile) fills; a row left from before goes. Gives the row count.
        /// </summary>
        [Proc("AddFileTemp")]
        static void AddFileTemp(ProcContext c)
        {
            c.CheckUser();
            c.Exec("delete from filetemp where id = @ID and Batch = @Batch");
            c.Count(c.Exec("insert into filetemp (id, uid, size, Suffix, Batch, Temp, content) values (@ID, @OperationUid, @Size, @Suffix, @Batch, @Temp, x'')"));
        }

        /// <summary>
        /// Cls_AddBorrow: paper copy @Sequence of entry @CID lent (@Mode, @Borrower, @Address, @Bo_Time, @Ratifier,
        /// @Description, the operator as Bo_Officer; @Bo_Time a date, DateOf's); the copy takes the borrower and counts one more lending; gives the new ID.
        /// </summary>
        [Proc("AddBorrow")]
        static void AddBorrow(ProcContext c)
        {
            c.CheckUser();
            c.Exec("insert into Borrow (CID, Sequence, Mode, Borrower, Bo_Officer, Ratifier, Address, Bo_Time, Description) " +
                   "values (@CID, @Sequence, @Mode, @Borrower, (select CName from Users where UID = @OperationUid), @Ratifier, @Address, @At, @Description)", ("At", DateOf(c.Str("Bo_Time"))));
            long id = c.LastId();
            c.Exec("update Papers set Borrower = @Borrower, borrowid = @ID, Frequency = Frequency + 1 where CID = @CID and Sequence = @Sequence", ("ID", id));
            c.Select("select @ID as ID", ("ID", id));
        }

        /// <summary>Cls_AddGoodsIn (no operator, 108): @Quantity of entry @CID taken in on @InDate by @Officer; the entry's Quantity grows by it.</summary>
        [Proc("addgoodsin")]
        static void AddGoodsIn(ProcContext c)
        {
            c.Exec("insert into GoodsInOut (CID, Quantity, InOutDate, Officer, Description) values (@CID, @Quantity, @Date, @Officer, @Description)", ("Date", DateOf(c.Str("InDate"))));
            c.Count(c.Exec("update Catalog set Quantity = ifnull(Quantity, 0) + @Quantity where ID = @CID"));
        }

        /// <summary>Cls_AddGoodsOut (no operator, 108): @Quantity of entry @CID given out to @GoodsUser on @OutDate by @Officer; the entry's Pages (the count given out) grows by it.</summary>
        [Proc("addgoodsout")]
        static void AddGoodsOut(ProcContext c)
        {
            c.Exec("insert into GoodsInOut (CID, Quantity, InOutDate, Officer, Description, GoodsUser) values (@CID, @Quantity, @Date, @Officer, @Description, ifnull(@GoodsUser, ''))", ("Date", DateOf(c.Str("OutDate"))));
            c.Count(c.Exec("update Catalog set Pages = ifnull(Pages, 0) + @Quantity where ID = @CID"));
        }

        /// <summary>Cls_AddServer (252): server @Name with its description (and the SQL login @RoleName/@RolePslwd, not kept) in table Servers; gives the row count.</summary>
        [Proc("AddServer")]
        static void AddServer(ProcContext c)
        {
            c.CheckUser();
            c.Count(c.Exec("insert or replace into Servers (Name, Description) values (@Name, @Description)"));
        }

        /// <summary>Cls_AddDbname (366): database @DatabaseName of server @ServerName with its description in table DataBases (@Status not kept); gives the row count.</summary>
        [Proc("AddDbname")]
        static void AddDbname(ProcContext c)
        {
            c.CheckUser();
            c.Count(c.Exec("insert or replace into DataBases (ServerName, DataBaseName, Description) values (@ServerName, @DatabaseName, @Description)"));
        }
    }
}
