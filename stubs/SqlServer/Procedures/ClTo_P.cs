// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_P calls (display names of a folder's fields).
namespace SqlServerStandIn
{
    static class ClTo_P
    {
        /// <summary>
        /// Cls_PropDispInfo, @Operation GetNextT: the display names (FieldName, DispName, comma-separated)
        /// that folder @CID gives its fields; none are kept, so no row comes and the defaults stand.
        /// GetDisp: the fields a card of entry @CID shows (FieldName, DispName, SorO, DefDisp); no style is
        /// kept, so every standard field of an archive file (Cls_ProName.strWich(0)) under its default name.
        /// </summary>
        [Proc("PropDispInfo")]
        static void PropDispInfo(ProcContext c)
        {
            c.CheckUser();
            if (c.Str("Operation") == "GetDisp")
            {
                c.Select("select 0 as ID, @CID as CID, 'Subject,Author,FileDate,Tag,Emergency,Mj,GeogID,BGQX,Pages,Quantity,QZH,ArchiveNo,Tier_Sequence,ZTC,FLH,Description,Rela,State,FileNo,GDBH,Category_No,StartDate,EndDate' as FieldName, " +
                         "'' as DispName, 0 as SorO, 0 as DefDisp");
                return;
            }
            if (c.Str("Operation") != "GetNextT") throw c.Raise("PropDispInfo: unknown @Operation " + c.Str("Operation"));
            c.Select("select '' as FieldName, '' as DispName where 0");
        }
    }
}
