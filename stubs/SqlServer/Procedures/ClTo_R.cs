// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_R calls (changing one field
// of an entry, reading a slice of an entry's content, describing a server or database, the tier index).
using System;
using System.Linq;

namespace SqlServerStandIn
{
    static class ClTo_R
    {
        /// <summary>
        /// Cls_ReFieldValue: the column @FieldName of catalogue entry @ID becomes @FieldValue (converted to a
        /// date for a date column, as SQL Server converts it); gives the row count. @FieldName Mult_Tier_Sequence:
        /// each entry the operator put in filetemp (Batch -888) takes its size there as its Tier_Sequence, and
        /// those rows go.
        /// </summary>
        [Proc("ReFieldValue")]
        static void ReFieldValue(ProcContext c)
        {
            c.CheckUser();
            // Mult_Tier_Sequence (165, 335): the entries that filetemp holds for the operator (Batch -888) take its Size
            // as their Tier_Sequence; those rows go.
            if (c.Str("FieldName") == "Mult_Tier_Sequence")
            {
                const string Mine = " from filetemp where Batch = -888 and uid = @OperationUid";
                c.Count(c.Exec("update Catalog set Tier_Sequence = (select size" + Mine + " and id = Catalog.ID) where ID in (select id" + Mine + ")"));
                c.Exec("delete" + Mine);
                return;
            }
            var field = c.Query("select name, type from pragma_table_info('Catalog') where name = @FieldName collate nocase").Rows.FirstOrDefault();
            if (field == null) throw c.Raise("ReFieldValue: no field " + c.Str("FieldName"));
            object value = (string)field[1] == "DATETIME" ? ClTo_A.DateOf(c.Str("FieldValue")) : c["FieldValue"];
            c.Count(c.Exec("update Catalog set \"" + field[0] + "\" = @Value where ID = @ID", ("Value", value)));
        }

        /// <summary>
        /// Cls_ReadFileContent: @length bytes from byte @offset (from 0) of the content of entry @CID, in
        /// @TableName Files (its own) or Files_Ext (its extra number @ID); where the database holds none, of the
        /// file on the file server (FilesDir), as GetFilelist lists it. @StartOK (9 on the first slice) is not needed here.
        /// </summary>
        [Proc("ReadFileContent")]
        static void ReadFileContent(ProcContext c)
        {
            c.CheckUser();
            var table = (c.Str("TableName") ?? "").Trim();
            bool own = table.Equals("Files", StringComparison.OrdinalIgnoreCase);
            if (!own && !table.Equals("Files_Ext", StringComparison.OrdinalIgnoreCase)) throw c.Raise("ReadFileContent: no table " + table);
            var slice = c.Query("select substr(ConTent, @offset + 1, @length) as ConTent from " + (own ? "Files where ID = @CID" : "Files_Ext where ID = @CID and Sequence = @ID"));
            if ((slice.Rows.Count == 0 || slice.Rows[0][0] == null) && ClTo_F.OnFileServer(c, c.Long("CID"), own ? 0 : c.Long("ID")) is string file)
                slice = ResultSet.Of(new[] { "ConTent" }, new[] { new object[] { System.IO.File.ReadAllBytes(file).Skip(c.Int("offset")).Take(c.Int("length")).ToArray() } });
            c.Emit(slice);
        }

        /// <summary>Cls_ReDescribeServer: server @Name takes the description @Description; a system administrator's job. Gives the row count.</summary>
        [Proc("ReDescribeServer")]
        static void ReDescribeServer(ProcContext c)
        {
            if (!c.IsSysAdmin()) throw c.Raise("只有系统管理员可以修改描述");
            c.Count(c.Exec("insert into Servers (Name, Description) values (@Name, @Description) on conflict (Name) do update set Description = excluded.Description"));
        }

        /// <summary>Cls_ReDescribeDataBase: database @DatabaseName of server @ServerName takes the description @Description (getdbname gives it); a system administrator's job.</summary>
        [Proc("ReDescribeDataBase")]
        static void ReDescribeDataBase(ProcContext c)
        {
            if (!c.IsSysAdmin()) throw c.Raise("只有系统管理员可以修改描述");
            c.Count(c.Exec("insert into DataBases (ServerName, DataBaseName, Description) values (@ServerName, @DatabaseName, @Description) " +
                           "on conflict (ServerName, DataBaseName) do update set Description = excluded.Description"));
        }

        /// <summary>Cls_ReTier: rebuilds the tier index of the database: each entry's Tier is its depth (1 at the top, PID NULL). Gives the row count.</summary>
        [Proc("ReTier")]
        static void ReTier(ProcContext c)
        {
            c.CheckUser();
            c.Count(c.Exec("with recursive t(ID, Tier) as (select ID, 1 from Catalog where PID is null union all select k.ID, t.Tier + 1 from Catalog k join t on k.PID = t.ID) " +
                           "update Catalog set Tier = (select Tier from t where t.ID = Catalog.ID) where ID in (select ID from t)"));
        }
    }
}
