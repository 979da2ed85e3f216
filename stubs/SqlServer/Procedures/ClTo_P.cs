// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_P calls (display names of a folder's fields).
namespace SqlServerStandIn
{
    static class ClTo_P
    {
        /// <summary>
        /// Cls_PropDispInfo, @Operation GetNextT: the display names (FieldName, DispName, comma-separated)
        /// that folder @CID gives its fields; none are kept, so no row comes and the defaults stand.
        /// GetDisp: the display styles of a card of entry @CID (ID, CID, FieldName, DispName comma-separated, SorO,
        /// DefDisp): those of @CID or of the nearest entry above that has some (287's modcardmu.aspx keeps them:
        /// Add under @CID, Update and Delete by @ID); with none, every standard field of an archive file
        /// (Cls_ProName.strWich(0)) under its default name.
        /// </summary>
        [Proc("PropDispInfo")]
        static void PropDispInfo(ProcContext c)
        {
            c.CheckUser();
            switch (c.Str("Operation"))
            {
                case "Add": c.Exec("insert into PropDisp (CID, FieldName, DispName, DefDisp, SorO) values (@CID, @FieldName, @DispName, @DefDisp, @SorO)"); break;
                case "Update": c.Exec("update PropDisp set CID = @CID, FieldName = @FieldName, DispName = @DispName, DefDisp = @DefDisp, SorO = @SorO where ID = @ID"); break;
                case "Delete": c.Exec("delete from PropDisp where ID = @ID"); break;
            }
            if (c.Str("Operation") is "GetDisp" or "Add" or "Update" or "Delete")
            {
                c.Select(ClTo_G.Up + "select ID, CID, FieldName, DispName, SorO, DefDisp from PropDisp where CID = (select up.ID from up join PropDisp d on d.CID = up.ID order by Depth limit 1) union all " +
                         "select 0, @CID, 'Subject,Author,FileDate,Tag,Emergency,Mj,GeogID,BGQX,Pages,Quantity,QZH,ArchiveNo,Tier_Sequence,ZTC,FLH,Description,Rela,State,FileNo,GDBH,Category_No,StartDate,EndDate', " +
                         "'', 0, 0 where not exists (select 1 from up join PropDisp d on d.CID = up.ID) order by ID");
                return;
            }
            if (c.Str("Operation") != "GetNextT") throw c.Raise("PropDispInfo: unknown @Operation " + c.Str("Operation"));
            c.Select("select '' as FieldName, '' as DispName where 0");
        }

        /// <summary>
        /// Cls_ProcessModelFormInfo: the HTML form of process-mail template @PMID (PMFID, PMID, Description, Size,
        /// Content): @Operation Get gives it, Update stores @Description, @Size, @Content as it (made when missing).
        /// </summary>
        [Proc("ProcessModelFormInfo")]
        static void ProcessModelFormInfo(ProcContext c)
        {
            c.CheckUser();
            switch (c.Str("Operation"))
            {
                case "Get": break;
                case "Update":
                    c.Exec("insert or ignore into ProcessModelForm (PMID) values (@PMID)");
                    c.Exec("update ProcessModelForm set Description = @Description, Size = @Size, Content = @Content where PMID = @PMID");
                    break;
                default: throw c.Raise("ProcessModelFormInfo: unknown @Operation " + c.Str("Operation"));
            }
            c.Select("select PMFID, PMID, Description, Size, Content from ProcessModelForm where PMID = @PMID");
        }
    }
}
