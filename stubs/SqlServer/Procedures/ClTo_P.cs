// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_P calls (display names of a folder's fields).
namespace SqlServerStandIn
{
    static class ClTo_P
    {
        /// <summary>
        /// Cls_PropDispInfo, @Operation GetNextT: the display names (FieldName, DispName, comma-separated)
        /// that folder @CID gives its fields; none are kept, so no row comes and the defaults stand.
        /// GetDisp (and Get, 089's first call): the display set of a card of entry @CID (ID, CID, FieldName,
        /// DispName comma-separated, SorO, DefDisp, Description the fields again, as 089 reads them), the one of @CID or
        /// of the nearest entry above that has one, whatever kind @Description names (sets are kept per entry, not per
        /// kind); with none, no row when a kind is named (326), else every standard field of an archive file
        /// (Cls_ProName.strWich(0)) under its default name.
        /// Add: a set for @CID (FieldName, or 089's fields in @Description), no row when @CID has one (326); Update:
        /// set @ID; Delete: set @ID, or with @ID 0 the set of @CID (089). Kept by 287, 089 and 326 (table PropDisp).
        /// </summary>
        [Proc("PropDispInfo")]
        static void PropDispInfo(ProcContext c)
        {
            c.CheckUser();
            var fields = ("Fields", (object)(c.Str("FieldName") == "" ? c.Str("Description") : c.Str("FieldName")));
            switch (c.Str("Operation"))
            {
                case "Add":
                    if (c.Scalar("select ID from PropDisp where CID = @CID") != null) { c.Select("select ID, CID from PropDisp where 0"); return; }
                    c.Exec("insert into PropDisp (CID, FieldName, DispName, DefDisp, SorO) values (@CID, @Fields, @DispName, @DefDisp, @SorO)", fields); break;
                case "Update": c.Exec("update PropDisp set CID = @CID, FieldName = @Fields, DispName = @DispName, DefDisp = @DefDisp, SorO = @SorO where ID = @ID", fields); break;
                case "Delete": c.Exec("delete from PropDisp where ID = @ID or (@ID = 0 and CID = @CID)"); break;
            }
            if (c.Str("Operation") is "GetDisp" or "Get" or "Add" or "Update" or "Delete")
            {
                c.Select(ClTo_G.Up + "select ID, CID, FieldName, DispName, SorO, DefDisp, FieldName as Description from PropDisp where CID = (select up.ID from up join PropDisp d on d.CID = up.ID order by Depth limit 1) union all " +
                         "select 0, @CID, @Standard, '', 0, 0, @Standard where @Description = '' and not exists (select 1 from up join PropDisp d on d.CID = up.ID) order by ID",
                         ("Standard", "Subject,Author,FileDate,Tag,Emergency,Mj,GeogID,BGQX,Pages,Quantity,QZH,ArchiveNo,Tier_Sequence,ZTC,FLH,Description,Rela,State,FileNo,GDBH,Category_No,StartDate,EndDate"));
                return;
            }
            if (c.Str("Operation") != "GetNextT") throw c.Raise("PropDispInfo: unknown @Operation " + c.Str("Operation"));
            c.Select("select '' as FieldName, '' as DispName where 0");
        }

        /// <summary>
        /// Cls_ProcessModelFormInfo, @Operation Get: the form file of process model @PMID (PMFID, PMID, Description,
        /// Size, Content); Update (145 Processmail_BDnew.aspx): it becomes @Content (@Size, @Description), made
        /// when the model has none. Gives the form's row.
        /// </summary>
        [Proc("ProcessModelFormInfo")]
        static void ProcessModelFormInfo(ProcContext c)
        {
            c.CheckUser();
            if (c.Str("Operation") == "Update")
                c.Exec("insert into ProcessModelForm (PMID, Description, Size, Content) values (@PMID, @Description, @Size, @Content) " +
                       "on conflict (PMID) do update set Description = excluded.Description, Size = excluded.Size, Content = excluded.Content");
            else if (c.Str("Operation") == "UpdateFile") // 280's 保存: the edited form, only where the model has one
                c.Exec("update ProcessModelForm set Size = @Size, Content = @Content where PMID = @PMID");
            else if (c.Str("Operation") != "Get") throw c.Raise("ProcessModelFormInfo: unknown @Operation " + c.Str("Operation"));
            c.Select("select PMFID, PMID, Description, Size, Content from ProcessModelForm where PMID = @PMID");
        }
    
        /// <summary>
        /// Cls_ProcessModelFormControlInfo (280): Del_PMFID drops the fields of form @PMFID; Update adds field @Name
        /// (@Sequence, @OfType, @SubItems, @Value, @CanWrite, @Description) and gives its row (PMFcID).
        /// </summary>
        [Proc("ProcessModelFormControlInfo")]
        static void ProcessModelFormControlInfo(ProcContext c)
        {
            c.CheckUser();
            switch (c.Str("Operation"))
            {
                case "Del_PMFID": c.Exec("delete from ProcessMcD where PMFcID in (select PMFcID from ProcessModelFormControl where PMFID = @PMFID)");
                    c.Count(c.Exec("delete from ProcessModelFormControl where PMFID = @PMFID")); break;
                case "Update": c.Exec("insert into ProcessModelFormControl (PMFID, Sequence, Name, OfType, SubItems, Value, CanWrite, Description) " +
                                      "values (@PMFID, @Sequence, @Name, @OfType, @SubItems, @Value, @CanWrite, @Description)");
                    c.Select("select * from ProcessModelFormControl where PMFcID = @Id", ("Id", c.LastId())); break;
                case "Get": c.Select("select * from ProcessModelFormControl where PMFID = @PMFID order by Sequence"); break;
                default: throw c.Raise("ProcessModelFormControlInfo: unknown @Operation " + c.Str("Operation"));
            }
        }

        /// <summary>Cls_ProcessMcDInfo (280): Update ties form field @PMFcID to step @PMMID, whose opinion it shows.</summary>
        [Proc("ProcessMcDInfo")]
        static void ProcessMcDInfo(ProcContext c)
        {
            c.CheckUser();
            if (c.Str("Operation") != "Update") throw c.Raise("ProcessMcDInfo: unknown @Operation " + c.Str("Operation"));
            c.Count(c.Exec("insert into ProcessMcD (PMMID, PMFcID) values (@PMMID, @PMFcID)"));
        }

        /// <summary>
        /// Cls_PromptInfo, a file's reminders (table PromptInfo; 232 PromptInfoSet.aspx, 292 promptset.aspx, 277
        /// PromptInfoService.aspx, 310 Card_Pa_Borrow.aspx, 172 Card_OT.aspx). @Action GET: the reminder of @CID whose ID
        /// is @ID (the desktop, 258, links it through its step's UID, which GetUserProcessing gives as this ID); with @ID 0
        /// every reminder of @CID. GETSQL: those of @CID that @Decription (the caller's condition, e.g. Promint3=lending)
        /// picks. ADD: a reminder of @CID to @AdminUID (@Promint1 its period, 9 once or a lending's return; @Promint2 1
        /// also by SMS to @PromCHR2; @Promint3 the lending), with its step in MailTo (Process 提醒) that the desktop
        /// lists; UPDATE: reminder @ID; OK: reminder @ID's @Status (9 done: its step too). Gives the reminders asked for or changed.
        /// </summary>
        [Proc("PromptInfo")]
        static void PromptInfo(ProcContext c)
        {
            c.CheckUser();
            const string Cols = "select ID, CID, OperUID, AdminUID, Decription, StartTime, EndTime, Status, Promint1, Promint2, Promint3, PromCHR1, PromCHR2, PromCHR3, MailID from PromptInfo ";
            switch (c.Str("Action"))
            {
                case "ADD":
                    c.Exec("insert into MailTo (CID, UID, Process, MailToTime, Description, ProcessState) values (@CID, @AdminUID, '提醒', @StartTime, @Decription, 1)");
                    long mail = c.LastId();
                    c.Exec("insert into PromptInfo (CID, OperUID, AdminUID, Decription, StartTime, EndTime, Status, Promint1, Promint2, Promint3, PromCHR1, PromCHR2, PromCHR3, MailID) " +
                           "values (@CID, @OperUID, @AdminUID, @Decription, @StartTime, @EndTime, @Status, @Promint1, @Promint2, @Promint3, @PromCHR1, @PromCHR2, @PromCHR3, @Mail)", ("Mail", mail));
                    c.Select(Cols + "where ID = last_insert_rowid()");
                    return;
                case "UPDATE":
                    c.Exec("update PromptInfo set AdminUID = @AdminUID, Decription = @Decription, StartTime = @StartTime, EndTime = @EndTime, Promint1 = @Promint1, Promint2 = @Promint2, PromCHR2 = @PromCHR2 where ID = @ID");
                    c.Exec("update MailTo set UID = @AdminUID, MailToTime = @StartTime, Description = @Decription where MailID = (select MailID from PromptInfo where ID = @ID)");
                    break;
                case "OK":
                    c.Exec("update PromptInfo set Status = @Status where ID = @ID");
                    c.Exec("update MailTo set ProcessState = 3 where @Status = 9 and MailID = (select MailID from PromptInfo where ID = @ID)");
                    break;
                case "GETSQL":
                    c.Select(Cols + "where CID = @CID and " + c.Str("Decription"));
                    return;
                case "GET":
                    if (c.Long("ID") == 0) { c.Select(Cols + "where CID = @CID order by ID"); return; }
                    c.Select(Cols + "where CID = @CID and ID = @ID");
                    return;
                default: throw c.Raise("PromptInfo: unknown @Action " + c.Str("Action"));
            }
            c.Select(Cols + "where ID = @ID");
        }
}
}
