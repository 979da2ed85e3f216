// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_P calls (display names of a folder's fields).
using System.Linq;

namespace SqlServerStandIn
{
    static class ClTo_P
    {
        /// <summary>
        /// Cls_PropDispInfo, @Operation GetNextT: the display names (FieldName, DispName, comma-separated)
        /// that folder @CID gives its fields; none are kept, so no row comes and the defaults stand.
        /// GetDisp: the fields a card of entry @CID shows (FieldName, DispName, SorO, DefDisp); no style is
        /// kept, so every standard field of an archive file (Cls_ProName.strWich(0)) under its default name;
        /// with a display style on the entry or above it (PropDisp), its fields and DefDisp; Description the fields too.
        /// The display styles (089 Card_MuSie): Get the style nearest @CID (its own or its nearest folder's:
        /// ID, CID, DefDisp, Description), none when there is none; Add a style of @CID; Update style @ID;
        /// Delete the style of @CID.
        /// </summary>
        [Proc("PropDispInfo")]
        static void PropDispInfo(ProcContext c)
        {
            c.CheckUser();
            const string Standard = "Subject,Author,FileDate,Tag,Emergency,Mj,GeogID,BGQX,Pages,Quantity,QZH,ArchiveNo,Tier_Sequence,ZTC,FLH,Description,Rela,State,FileNo,GDBH,Category_No,StartDate,EndDate";
            const string Nearest = "with recursive up(ID, PID, Depth) as (select ID, PID, 0 from Catalog where ID = @CID union all " +
                                   "select k.ID, k.PID, up.Depth + 1 from Catalog k join up on k.ID = up.PID) " +
                                   "select s.ID, s.CID, s.DefDisp, s.Description from PropDisp s join up on s.CID = up.ID order by up.Depth limit 1";
            switch (c.Str("Operation"))
            {
                case "GetDisp":
                    var style = c.Query(Nearest).Rows.FirstOrDefault();
                    c.Select("select ifnull(@ID, 0) as ID, ifnull(@Of, @CID) as CID, ifnull(@Fields, @Standard) as FieldName, " +
                             "'' as DispName, 0 as SorO, ifnull(@Disp, 0) as DefDisp, ifnull(@Fields, @Standard) as Description",
                             ("ID", style?[0]), ("Of", style?[1]), ("Disp", style?[2]), ("Fields", style?[3]), ("Standard", Standard));
                    return;
                case "Get": c.Select(Nearest); return;
                case "Add": c.Count(c.Exec("insert into PropDisp (CID, DefDisp, Description) values (@CID, @DefDisp, @Description) on conflict (CID) do update set DefDisp = excluded.DefDisp, Description = excluded.Description")); return;
                case "Update": c.Count(c.Exec("update PropDisp set DefDisp = @DefDisp, Description = @Description where ID = @ID")); return;
                case "Delete": c.Count(c.Exec("delete from PropDisp where CID = @CID")); return;
            }
            if (c.Str("Operation") != "GetNextT") throw c.Raise("PropDispInfo: unknown @Operation " + c.Str("Operation"));
            c.Select("select '' as FieldName, '' as DispName where 0");
        }
    }
}
