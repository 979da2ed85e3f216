// Stands in for SQL Server: the stored procedure that ZaltaTro's module ClTo_W calls (a file's content
// into its table, after rsToBin has put it into filetemp).
using System;
using System.Linq;

namespace SqlServerStandIn
{
    static class ClTo_W
    {
        /// <summary>
        /// Cls_WriteFile (@TableName, @ID, @Batch): the content of filetemp's row @ID/@Batch becomes the
        /// ConTent of entry @ID in table @TableName ("name,n": its extra number n, in a table with a
        /// Sequence column); a Files entry also takes its size, and a file its type (filetemp's Suffix). The filetemp row goes. Gives the row count.
        /// </summary>
        [Proc("WriteFile")]
        static void WriteFile(ProcContext c)
        {
            var name = (c.Str("TableName") ?? "").Split(',');
            var columns = c.Query("select name from pragma_table_info(@Table)", ("Table", name[0].Trim())).Rows.Select(r => (string)r[0]).ToList();
            // The new chat's room news (002 ChatNew ChatUtility.WriteContent "MRoom") is MNews of room MID.
            bool room = name[0].Trim().Equals("MRoom", StringComparison.OrdinalIgnoreCase);
            if (!room && !columns.Contains("ConTent", StringComparer.OrdinalIgnoreCase)) throw c.Raise("WriteFile: no table " + name[0]);
            // A row with an ID of its own (Mail_Attach's, as AddMail_Attach gives it: its callers send Sequence 0 or the
            // attachment's; its Batch is the mail's) is found by that ID alone.
            bool ownId = Convert.ToString(c.Scalar("select group_concat(name) from pragma_table_info(@Table) where pk > 0", ("Table", name[0].Trim()))) == "ID";
            string table = "\"" + name[0].Trim() + "\"", seq = !ownId && columns.Contains("Sequence", StringComparer.OrdinalIgnoreCase) ? " and Sequence = @Seq" : "";
            // A table with a Batch column and no Sequence (DAYBOOKIMG: a picture of a daybook) keeps a row per batch.
            string batch = !ownId && seq == "" && columns.Contains("Batch", StringComparer.OrdinalIgnoreCase) ? " and Batch = @Batch" : "";
            var content = ("Seq", (object)(name.Length > 1 ? long.Parse(name[1]) : 0L));
            const string from = "(select content from filetemp where id = @ID and Batch = @Batch)";
            if (room) c.Exec("update MRoom set MNews = " + from + " where MID = @ID");
            else if (c.Exec("update " + table + " set ConTent = " + from + " where ID = @ID" + seq + batch, content) == 0)
                c.Exec("insert into " + table + " (ID, " + (seq == "" ? "" : "Sequence, ") + (batch == "" ? "" : "Batch, ") + "ConTent) values (@ID, " +
                       (seq == "" ? "" : "@Seq, ") + (batch == "" ? "" : "@Batch, ") + from + ")", content);
            // Where the table keeps them: the type (Suffix) and the picture's name that rsToBin gives in Temp (ImgID).
            foreach (var (column, temp) in new[] { ("Suffix", "Suffix"), ("ImgID", "Temp") }.Where(k => columns.Contains(k.Item1, StringComparer.OrdinalIgnoreCase)))
                c.Exec("update " + table + " set " + column + " = (select " + temp + " from filetemp where id = @ID and Batch = @Batch) where ID = @ID" + seq + batch, content);
            // A file (not a folder, whose description Files also keeps) takes the type of its new content ("." none given).
            if (name[0].Trim().Equals("Files", StringComparison.OrdinalIgnoreCase))
                c.Exec("update Catalog set Size = (select size from filetemp where id = @ID and Batch = @Batch), Suffix = case when ifnull(Suffix, '') like '#%' then Suffix " +
                       "else ifnull(nullif((select Suffix from filetemp where id = @ID and Batch = @Batch), '.'), Suffix) end where ID = @ID");
            c.Count(c.Exec("delete from filetemp where id = @ID and Batch = @Batch"));
        }
    }
}
