// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_R calls (changing one field
// of an entry, reading a slice of an entry's content).
using System;
using System.Linq;

namespace SqlServerStandIn
{
    static class ClTo_R
    {
        /// <summary>
        /// Cls_ReFieldValue: the column @FieldName of catalogue entry @ID becomes @FieldValue (converted to a
        /// date for a date column, as SQL Server converts it); gives the row count.
        /// </summary>
        [Proc("ReFieldValue")]
        static void ReFieldValue(ProcContext c)
        {
            c.CheckUser();
            var field = c.Query("select name, type from pragma_table_info('Catalog') where name = @FieldName collate nocase").Rows.FirstOrDefault();
            if (field == null) throw c.Raise("ReFieldValue: no field " + c.Str("FieldName"));
            object value = (string)field[1] == "DATETIME" ? ClTo_A.DateOf(c.Str("FieldValue")) : c["FieldValue"];
            c.Count(c.Exec("update Catalog set \"" + field[0] + "\" = @Value where ID = @ID", ("Value", value)));
        }

        /// <summary>
        /// Cls_ReadFileContent: @length bytes from byte @offset (from 0) of the content of entry @CID, in
        /// @TableName Files (its own) or Files_Ext (its extra number @ID). @StartOK (9 on the first slice) is
        /// not needed here.
        /// </summary>
        [Proc("ReadFileContent")]
        static void ReadFileContent(ProcContext c)
        {
            c.CheckUser();
            var table = (c.Str("TableName") ?? "").Trim();
            const string Slice = "select substr(ConTent, @offset + 1, @length) as ConTent from ";
            if (table.Equals("Files", StringComparison.OrdinalIgnoreCase)) c.Select(Slice + "Files where ID = @CID");
            else if (table.Equals("Files_Ext", StringComparison.OrdinalIgnoreCase)) c.Select(Slice + "Files_Ext where ID = @CID and Sequence = @ID");
            else throw c.Raise("ReadFileContent: no table " + table);
        }
    }
}
