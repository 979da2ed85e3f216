// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_F calls (a body-text template applied; where a file's content lies on the file server; the search by author and states).
namespace SqlServerStandIn
{
    static class ClTo_F
    {
        /// <summary>
        /// Cls_FromFileTpls (@FromServerName, @FromDatabaseName: this database; @FromCID the template, @ToCID the entry):
        /// the entry's body (Files) becomes a copy of the template's (in Files, else its file on the file server), with its
        /// type and size; the entry's own file on the file server, where it has one, takes the copy too. Gives the row count.
        /// </summary>
        [Proc("FromFileTpls")]
        static void FromFileTpls(ProcContext c)
        {
            c.CheckUser();
            c.Exec("delete from Files where ID = @ToCID");
            int n = c.Exec("insert into Files (ID, ConTent) select @ToCID, ConTent from Files where ID = @FromCID");
            if (n == 0 && OnFileServer(c, c.Long("FromCID")) is string from) n = c.Exec("insert into Files (ID, ConTent) values (@ToCID, @Content)", ("Content", System.IO.File.ReadAllBytes(from)));
            if (n > 0 && OnFileServer(c, c.Long("ToCID")) is string to) System.IO.File.WriteAllBytes(to, c.Scalar("select ConTent from Files where ID = @ToCID") as byte[] ?? new byte[0]);
            c.Exec("update Catalog set Suffix = (select Suffix from Catalog where ID = @FromCID), Size = (select Size from Catalog where ID = @FromCID) " +
                   "where ID = @ToCID and @Copied > 0", ("Copied", n));
            c.Count(n);
        }

        /// <summary>
        /// The file of content number <paramref name="seq"/> of entry <paramref name="cid"/> on the file server: its FilesDir row's FileDir
        /// under the system parameter FileSysDir, where rsToBin writes it (FileSysDir\FileDir, the site's backslashes as separators);
        /// null when none is there.
        /// </summary>
        internal static string OnFileServer(ProcContext c, long cid, long seq = 0)
        {
            var fileDir = c.Scalar("select FileDir from FilesDir where CID = @Cid and Sequence = @Seq and ifnull(FileDir, '') <> ''", ("Cid", cid), ("Seq", seq)) as string;
            var dir = c.Scalar("select SysValue from SysPara where SysPara = 'FileSysDir'") as string;
            string path = (dir + "\\" + fileDir).Replace('\\', '/');
            return fileDir != null && dir != null && System.IO.File.Exists(path) ? path : null;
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

        /// <summary>
        /// Cls_FindCL (Search_processStates, 282's 按责任者查找): the entries under @CID (all when 0) whose author holds @CName,
        /// made from the start date up to the end date that @Pslwd carries after ",###" ("start,end"); folders when @Jyed's
        /// tens are set, files when @Jying's are; @Jyed's units 1 only those ever lent (已借阅), @Jying's units 1 only those
        /// lent out now (借阅中), either when both; @Pzed 1 only those whose process steps are all done (已批准), @Pzing 1
        /// only those with a step still to do (审批中). Newest first; @XML -888 gives only ID and Suffix.
        /// </summary>
        [Proc("FindCL")]
        static void FindCL(ProcContext c)
        {
            c.CheckUser();
            string pslwd = c.Str("Pslwd") ?? "";
            string[] dates = pslwd.Substring(pslwd.IndexOf(",###", System.StringComparison.Ordinal) + 4).Split(',');
            const string Steps = "select 1 from MailTo m where m.CID = k.ID", ToDo = Steps + " and m.ProcessState in (0, 11)";
            c.Select((c.Long("CID") == 0 ? "with tree(ID) as (select ID from Catalog) " : ClTo_G.Tree) +
                     "select " + (c.Long("XML") == -888 ? "ID, Suffix" : "*") + " from Catalog k where ID in (select ID from tree) and ID <> @Node " +
                     "and ifnull(Author, '') like @Name and CreateDate >= @From and CreateDate < @To " +
                     "and (case when ifnull(Suffix, '') like '#%' then @Jyed / 10 else @Jying / 10 end) <> 0 " +
                     "and (@Jyed % 10 = 0 and @Jying % 10 = 0 or @Jyed % 10 = 1 and exists (select 1 from Borrow b where b.CID = k.ID) " +
                     "or @Jying % 10 = 1 and exists (select 1 from Borrow b where b.CID = k.ID and b.Re_Time is null)) " +
                     "and (@Pzed = 0 or exists (" + Steps + ") and not exists (" + ToDo + ")) and (@Pzing = 0 or exists (" + ToDo + ")) " +
                     "order by CreateDate desc, ID desc",
                     ("Node", c.Long("CID")), ("Name", "%" + (c.Str("CName") ?? "") + "%"),
                     ("From", ClTo_A.DateOf(dates[0])), ("To", ClTo_A.DateOf(dates.Length > 1 ? dates[1] : "")));
        }
    }
}
