// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_F calls (a body-text template applied; where a file's content lies on the file server).
namespace SqlServerStandIn
{
    static class ClTo_F
    {
        /// <summary>
        /// Cls_FromFileTpls (@FromServerName, @FromDatabaseName: this database; @FromCID the template, @ToCID the entry):
        /// the entry's body (Files) becomes a copy of the template's, with its type and size; gives the row count.
        /// </summary>
        [Proc("FromFileTpls")]
        static void FromFileTpls(ProcContext c)
        {
            c.CheckUser();
            c.Exec("delete from Files where ID = @ToCID");
            int n = c.Exec("insert into Files (ID, ConTent) select @ToCID, ConTent from Files where ID = @FromCID");
            c.Exec("update Catalog set Suffix = (select Suffix from Catalog where ID = @FromCID), Size = (select Size from Catalog where ID = @FromCID) " +
                   "where ID = @ToCID and exists (select 1 from Files where ID = @FromCID)");
            c.Count(n);
        }

        /// <summary>
        /// Cls_FilesDirInfo (@Operation, @DID, @Sequence, @FileDir, @Suffix): where content @Sequence of entry @CID lies on the
        /// file server (FileDir, under the system parameter FileSysDir): GetCIDSeq gives its row (DID, CID, Sequence, Suffix,
        /// FileDir), none when it has none; Add records it and gives the new row; Update sets row @DID's FileDir and Suffix.
        /// </summary>
        [Proc("FilesDirInfo")]
        static void FilesDirInfo(ProcContext c)
        {
            c.CheckUser();
            const string Row = "select DID, CID, Sequence, Suffix, FileDir from FilesDir ";
            switch ((c.Str("Operation") ?? "").ToUpperInvariant())
            {
                case "GETCIDSEQ": c.Select(Row + "where CID = @CID and Sequence = @Sequence"); break;
                case "ADD":
                    c.Exec("insert into FilesDir (CID, Sequence, Suffix, FileDir) values (@CID, @Sequence, @Suffix, @FileDir)");
                    c.Select(Row + "where DID = @New", ("New", c.LastId()));
                    break;
                case "UPDATE": c.Count(c.Exec("update FilesDir set FileDir = @FileDir, Suffix = @Suffix where DID = @DID")); break;
                default: throw c.Raise("FilesDirInfo: no operation " + c.Str("Operation"));
            }
        }
    }
}
