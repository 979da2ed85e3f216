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
}
}
