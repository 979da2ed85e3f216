// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_P calls (display names of a folder's fields).
namespace SqlServerStandIn
{
    static class ClTo_P
    {
        /// <summary>
        /// Cls_PropDispInfo, @Operation GetNextT: the display names (FieldName, DispName, comma-separated)
        /// that folder @CID gives its fields; none are kept, so no row comes and the defaults stand.
        /// GetDisp: the fields a card of entry @CID shows (ID, CID, FieldName, DispName, SorO, DefDisp): the display
        /// set (table PropDisp, kept by 326's Card_MuFr.aspx) of the kind @Description names (. files, #Archive,
        /// #Folder, # categories; none or empty: the kind of @CID itself) at @CID or the nearest folder above it; none
        /// there, no row when a @Description is sent, else every standard field of an archive file under its default
        /// name. Add: a set for @CID and that kind (no row when it has one), Update: set @ID, Delete: set @ID.
        /// </summary>
        [Proc("PropDispInfo")]
        static void PropDispInfo(ProcContext c)
        {
            c.CheckUser();
            string op = c.Str("Operation"), given = c.Str("Description"), kind = string.IsNullOrEmpty(given) ? DispKind(c) : given;
            const string cols = "select ID, CID, FieldName, DispName, SorO, DefDisp from PropDisp ";
            if (op == "Add")
            {
                if (c.Scalar("select ID from PropDisp where CID = @CID and Description = @Kind", ("Kind", kind)) == null)
                {
                    c.Exec("insert into PropDisp (CID, Description, FieldName, DispName, SorO, DefDisp) values (@CID, @Kind, @FieldName, @DispName, @SorO, @DefDisp)", ("Kind", kind));
                    c.Select(cols + "where ID = @New", ("New", c.LastId()));
                }
                else c.Select(cols + "where 0");
                return;
            }
            if (op == "Update" || op == "Delete")
            {
                if (op == "Update") c.Exec("update PropDisp set CID = @CID, FieldName = @FieldName, DispName = @DispName, SorO = @SorO, DefDisp = @DefDisp where ID = @ID");
                else c.Exec("delete from PropDisp where ID = @ID");
                c.Select(cols + "where ID = @ID");
                return;
            }
            if (op == "GetDisp")
            {
                object node = c["CID"];
                for (int depth = 0; node != null && depth < 100; depth++)
                {
                    if (c.Scalar("select ID from PropDisp where CID = @Node and Description = @Kind", ("Node", node), ("Kind", kind)) != null)
                    {
                        c.Select(cols + "where CID = @Node and Description = @Kind", ("Node", node), ("Kind", kind));
                        return;
                    }
                    node = c.Scalar("select PID from Catalog where ID = @Node", ("Node", node));
                }
                if (!string.IsNullOrEmpty(given)) { c.Select(cols + "where 0"); return; }
                c.Select("select 0 as ID, @CID as CID, 'Subject,Author,FileDate,Tag,Emergency,Mj,GeogID,BGQX,Pages,Quantity,QZH,ArchiveNo,Tier_Sequence,ZTC,FLH,Description,Rela,State,FileNo,GDBH,Category_No,StartDate,EndDate' as FieldName, " +
                         "'' as DispName, 0 as SorO, 0 as DefDisp");
                return;
            }
            if (c.Str("Operation") != "GetNextT") throw c.Raise("PropDispInfo: unknown @Operation " + c.Str("Operation"));
            c.Select("select '' as FieldName, '' as DispName where 0");
        }

        /// <summary>The kind of display set entry @CID takes by its suffix: . a file, #Archive, #Folder, # another category.</summary>
        static string DispKind(ProcContext c)
        {
            string suffix = c.Scalar("select Suffix from Catalog where ID = @CID") as string ?? ".";
            if (suffix.StartsWith("#Archive", System.StringComparison.OrdinalIgnoreCase)) return "#Archive";
            if (suffix.StartsWith("#Folder", System.StringComparison.OrdinalIgnoreCase)) return "#Folder";
            return suffix.StartsWith("#") ? "#" : ".";
        }
    }
}
