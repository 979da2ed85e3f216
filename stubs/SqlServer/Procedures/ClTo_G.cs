// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_G calls (user names,
// user lists, registration details, system parameters, rights, catalogue entries and their content,
// the user's process mails).
using System;
using System.Linq;

namespace SqlServerStandIn
{
    static class ClTo_G
    {
        /// <summary>The user columns that GetUsers' callers read.</summary>
        public const string UserColumns = "UID, Name, CName, Address, Zip, Tel, MailBox, Email, Description, UidMode, IsMember, IsSysAdmin, Pw, xingbie, GZDW, SZBM, DRZW, DWDZ, YDDH, RightID";

        /// <summary>Cls_GetUserName: @UserID gives @UserName and @UserCName.</summary>
        [Proc("GetUserName")]
        static void GetUserName(ProcContext c)
        {
            var rs = c.Query("select Name, CName from Users where UID = @UserID");
            if (rs.Rows.Count == 0) return;
            c.Out("UserName", rs.Rows[0][0]);
            c.Out("UserCName", rs.Rows[0][1]);
        }

        /// <summary>
        /// Cls_GetUsers (@Mode, @Name): Name "MemberList" lists the members of group @Mode; else mode 0
        /// finds users and groups by login or display name, a LIKE pattern (all when @Name is empty), 1 and 2 all users
        /// and groups, 4 the groups; a larger @Mode is one user's id. Each row has seq (its order) and the attendance WorkerID (142's tree, 196's search).
        /// </summary>
        [Proc("GetUsers")]
        static void GetUsers(ProcContext c)
        {
            c.CheckUser();
            string from = "select " + UserColumns + ", UID as seq, (select WorkerID from KQUserInfo k where k.UID = Users.UID) as WorkerID from Users ";
            if (string.Equals(c.Str("Name"), "MemberList", StringComparison.OrdinalIgnoreCase))
            {
                c.Select(from + "where UID in (select MemberUID from GroupMembers where GroupUID = @Mode) order by IsMember desc, CName");
                return;
            }
            switch (c.Long("Mode"))
            {
                case 0: c.Select(from + "where ifnull(@Name, '') = '' or Name like @Name or CName like @Name order by IsMember desc, CName"); break;
                case 1:
                case 2: c.Select(from + "order by IsMember desc, CName"); break;
                case 4: c.Select(from + "where IsMember = 1 order by CName"); break;
                default: c.Select(from + "where UID = @Mode"); break;
            }
        }

        /// <summary>
        /// Cls_GetRegUser: the registration details of user @UID, with the user's info box (CID, 0 when
        /// none) and what lies under it: CategoryCounts folders, filecount files of Size bytes in all.
        /// AllowSize, the user's quota, is NULL (no limit): no quota is kept yet.
        /// </summary>
        [Proc("GetRegUserInfo")]
        static void GetRegUserInfo(ProcContext c)
        {
            c.CheckUser();
            long box = Convert.ToInt64(c.Scalar("select ifnull(min(ID), 0) from Catalog where GDBH = 'mireMexUser' and Owner = @UID"));
            var sums = c.Query(Tree + "select count(case when ifnull(Suffix, '') like '#%' then 1 end), count(case when ifnull(Suffix, '') not like '#%' then 1 end), " +
                               "ifnull(sum(case when ifnull(Suffix, '') not like '#%' then Size end), 0) from Catalog where ID in (select ID from tree) and ID <> @Node", ("Node", box)).Rows[0];
            c.Select("select UID, Name as UserName, CName as UserCName, xingbie, GZDW, SZBM, DRZW, DWDZ, YDDH, Tel, Email, Address, Zip, Description, JTDH, BGDH, DWYB, JTDZ, JTYB, SFZ, BirthDay, " +
                     "@Box as CID, @Folders as CategoryCounts, @Files as filecount, @Size as Size, null as AllowSize from Users where UID = @UID",
                     ("Box", box), ("Folders", sums[0]), ("Files", sums[1]), ("Size", sums[2]));
        }

        /// <summary>The IDs of catalogue entry @Node and of everything under it (a WITH clause naming them tree).</summary>
        public const string Tree = "with recursive tree(ID) as (select ID from Catalog where ID = @Node union all select Catalog.ID from Catalog join tree on Catalog.PID = tree.ID) ";

        /// <summary>Cls_GetCatalog: catalogue entry @CID (Subject, Owner, Mode, GDBH, Suffix ...), with Mj, its security level's name, Children, the count of the entries under it,
        /// and RecycleID, the parent it is kept under while it is not in a recycle bin (the stand-in keeps none: its PID);
        /// then each of its extra fields (OtherField) as a column of the field's name (the TW pages read them so), unless a column has that name.</summary>
        [Proc("getcatalog")]
        static void GetCatalog(ProcContext c)
        {
            c.CheckUser();
            var taken = new System.Collections.Generic.HashSet<string>(c.Query("select * from Catalog where 0").Columns.Select(k => k.Name), StringComparer.OrdinalIgnoreCase) { "Mj", "Children", "RecycleID" };
            var fields = c.Query("select distinct Name from OtherField where CID = @CID and Name is not null").Rows.Select(r => (string)r[0]).Where(taken.Add).ToList();
            c.Select("select *, (select Name from Mj where Mj.MjID = Catalog.MjID) as Mj, (select count(*) from Catalog s where s.PID = Catalog.ID) as Children, PID as RecycleID" +
                     string.Concat(fields.Select((f, i) => ", (select Value from OtherField o where o.CID = Catalog.ID and o.Name = @F" + i + ") as \"" + f.Replace("\"", "\"\"") + "\"")) +
                     " from Catalog where ID = @CID", fields.Select((f, i) => ("F" + i, (object)f)).ToArray());
        }

        /// <summary>
        /// Cls_GetOrgCategory: the organisation tree, the organisations (Suffix '#OrgCategory', GDBH
        /// mireMexOrg) and the users' info boxes (GDBH mireMexUser, Owner the user), parents first;
        /// @ID given, only what lies under entry @ID. The desktop version (",###NETCS" after @Pslwd: 307 FileSavePro's
        /// tree of a database) gets the top entries of the catalogue (PID NULL).
        /// </summary>
        [Proc("getorgcategory")]
        static void GetOrgCategory(ProcContext c)
        {
            c.CheckUser();
            if ((c.Str("Pslwd") ?? "").EndsWith(",###NETCS")) { c.Select("select * from Catalog where PID is null order by Tier_Sequence, ID"); return; }
            c.Select((c.Has("ID") ? Tree : "with tree(ID) as (select ID from Catalog) ") +
                     "select * from Catalog where (Suffix = '#OrgCategory' or GDBH in ('mireMexOrg', 'mireMexUser')) and ID in (select ID from tree) and (@ID is null or ID <> @ID) " +
                     "order by PID, Tier_Sequence, ID", ("Node", c["ID"]));
        }

        /// <summary>
        /// Cls_GetFileContent: the stored content (ConTent) of entry @CID with the entry's Subject and Suffix (extras keep
        /// no name): @TableName Files its own, Files_Ext its extra number @ID, DayBookImg the pictures of daybook @CID (@ID 0:
        /// all; else that batch); ",###<image id>" after the name is not kept apart here (getImgData picks by ImgID).
        /// </summary>
        [Proc("GetFileContent")]
        static void GetFileContent(ProcContext c)
        {
            c.CheckUser();
            var table = ProcContext.PasswordPart(c.Str("TableName")).Trim();
            if (table.Equals("Files", StringComparison.OrdinalIgnoreCase)) c.Select("select f.ID, k.Subject, k.Suffix, f.ConTent from Files f left join Catalog k on k.ID = f.ID where f.ID = @CID");
            else if (table.Equals("Files_Ext", StringComparison.OrdinalIgnoreCase)) c.Select("select e.ID, e.Sequence, k.Subject, k.Suffix, e.ConTent from Files_Ext e left join Catalog k on k.ID = e.ID where e.ID = @CID and e.Sequence = @ID");
            else if (table.Equals("DayBookImg", StringComparison.OrdinalIgnoreCase)) c.Select("select ID, Batch, ImgID, Suffix, ConTent from DayBookImg where ID = @CID and (@ID = 0 or Batch = @ID) order by Batch");
            else throw c.Raise("GetFileContent: no table " + table);
        }

        /// <summary>Cls_GetAllPath: @Path, the subjects from the top down to entry @CID, each after a backslash.</summary>
        [Proc("GetAllPath")]
        static void GetAllPath(ProcContext c)
        {
            c.CheckUser();
            var path = new System.Text.StringBuilder();
            object id = c["CID"];
            for (int depth = 0; depth < 100; depth++)
            {
                var rs = c.Query("select PID, Subject from Catalog where ID = @Node", ("Node", id));
                if (rs.Rows.Count == 0) break;
                path.Insert(0, "\\" + rs.Rows[0][1]);
                id = rs.Rows[0][0];
            }
            c.Out("Path", path.ToString());
        }

        /// <summary>
        /// Cls_GetUserProcessing, @Para 1: the operator's process-mail steps in progress (ProcessState 1,
        /// 11 overdue) sent from @StartDate to @EndDate, newest first, with the mail's subject as
        /// description; @ParaKeyWord given, only those whose subject holds it. A reminder's step (提醒) gives as UID
        /// its reminder's ID (PromptInfo), which the desktop's link (258) hands to PromptInfoService.aspx as Id.
        /// </summary>
        [Proc("GetUserProcessing")]
        static void GetUserProcessing(ProcContext c)
        {
            c.CheckUser();
            if (c.Long("Para") != 1) throw c.Raise("GetUserProcessing: @Para " + c.Long("Para") + " is not written");
            c.Select("select m.MailID, m.CID, m.Batch, m.Sequence, ifnull((select p.ID from PromptInfo p where p.MailID = m.MailID), m.UID) as UID, m.Process, ifnull(k.Subject, m.Description) as description, m.Tel, m.MailToTime, m.ProcessState, m.IsAnswer, m.Officer " +
                     "from MailTo m left join Catalog k on k.ID = m.CID where m.UID = @OperationUid and m.ProcessState in (1, 11) " +
                     "and m.MailToTime >= @StartDate and m.MailToTime <= @EndDate and (ifnull(@ParaKeyWord, '') = '' or instr(k.Subject, @ParaKeyWord) > 0) order by m.MailToTime desc");
        }

        /// <summary>
        /// Cls_GetMailTo: the steps (MailTo rows) of process mail @CID, of batch @Batch (NULL: every
        /// batch) in step order; @Batch -9999 gives the one step whose MailID is @CID. Each with the
        /// daybook entry of its answer (Re_Time its time, DayBookID, AUID its writer; NULL before it).
        /// </summary>
        [Proc("getmailto")]
        static void GetMailTo(ProcContext c)
        {
            c.CheckUser();
            const string Answer = "(select {0} from DayBook d where d.MailID = m.MailID order by d.ID desc limit 1) as {1}";
            string steps = "select m.*, " + string.Format(Answer, "Time", "Re_Time") + ", " + string.Format(Answer, "ID", "DayBookID") + ", " + string.Format(Answer, "UID", "AUID") + " from MailTo m ";
            if (c.Long("Batch") == -9999) c.Select(steps + "where MailID = @CID");
            else c.Select(steps + "where CID = @CID and (@Batch is null or Batch = @Batch) order by Batch, Sequence, MailID");
        }

        /// <summary>Cls_GetSysPara: @sysPara gives @sysValue ('' when it is not set: ZaltaTro's callers read NULL as that, BraneRa's can't read NULL).</summary>
        [Proc("GetSysPara")]
        static void GetSysPara(ProcContext c) => c.Out("sysValue", c.Scalar("select ifnull((select SysValue from SysPara where SysPara = @sysPara), '')"));

        /// <summary>
        /// Cls_GetRight: @ID (a catalog entry) gives @RightCode, the right bits of the user and of the
        /// groups the user is in (all bits for a system administrator), and @Owner, the entry's owner.
        /// </summary>
        [Proc("GetRight")]
        static void GetRight(ProcContext c)
        {
            c.CheckUser();
            c.Out("RightCode", Rights(c, c["ID"]));
            object owner = 0;
            try { owner = c.Scalar("select Owner from Catalog where ID = @ID") ?? 0; }
            catch (Microsoft.Data.Sqlite.SqliteException) { } // no catalog table in this database yet
            c.Out("Owner", owner);
        }

        /// <summary>
        /// Cls_GetDbName: the databases of server @ServerName (this stand-in, under the name the caller
        /// gives it; with none, every server's: this one under the name the caller connected with), master aside;
        /// @DatabaseName, when given, only that one, each with the description ReDescribeDataBase gave it
        /// (else empty), and Sequence, its number (from 1).
        /// </summary>
        [Proc("getdbname")]
        static void GetDbName(ProcContext c)
        {
            c.CheckUser();
            string db = c.Str("DatabaseName") ?? "";
            var names = new Store(System.IO.Path.GetDirectoryName(c.Db.DataSource)).Names()
                .Where(n => !Store.IsMaster(n) && (db == "" || string.Equals(n, db, StringComparison.OrdinalIgnoreCase))).ToList();
            string sv = string.IsNullOrEmpty(c.Str("ServerName")) ? (c.ServerName != "" ? c.ServerName : Environment.MachineName) : c.Str("ServerName");
            string sql = "select @Sv as ServerName, '' as DataBaseName, '' as Description, 0 as Sequence where 0";
            for (int i = 0; i < names.Count; i++)
                sql += " union all select @Sv, @n" + i + ", ifnull((select Description from DataBases where ServerName = @Sv and DataBaseName = @n" + i + "), ''), " + (i + 1);
            c.Select(sql, names.Select((n, i) => ("n" + i, (object)n)).Append(("Sv", sv)).ToArray());
        }

        /// <summary>The right bits of the user and of the groups the user is in on catalog entry <paramref name="cid"/> (all bits for a system administrator, 32768 the right to the extra fields' titles among them).</summary>
        public static long Rights(ProcContext c, object cid)
        {
            if (c.IsSysAdmin()) return 0xFFFF;
            long code = 0;
            foreach (var row in c.Query("select RightCode from CatalogRight where CID = @Node and (UID = @OperationUid or UID in (select GroupUID from GroupMembers where MemberUID = @OperationUid))", ("Node", cid)).Rows)
                code |= Convert.ToInt64(row[0]);
            return code;
        }

        /// <summary>
        /// Cls_GetCatalogFromCID: the catalogue entries whose IDs @CIDs lists (comma-separated), in that
        /// order, each with Children, the count of entries under it, and a column for each extra field (OtherField)
        /// that a listed entry has, by its name (255 reads 移动电话, 272 台商姓名).
        /// </summary>
        [Proc("GetCatalogFromCID")]
        static void GetCatalogFromCID(ProcContext c)
        {
            c.CheckUser();
            const string At = "instr(',' || replace(@CIDs, ' ', '') || ',', ',' || ID || ',')";
            var names = new System.Collections.Generic.List<(string name, object value)>();
            string extra = "";
            foreach (var row in c.Query("select distinct Name from OtherField where ifnull(Name, '') <> '' and " + At.Replace("|| ID ||", "|| CID ||") + " > 0").Rows)
            {
                names.Add(("Extra" + names.Count, row[0]));
                extra += ", (select Value from OtherField o where o.CID = Catalog.ID and o.Name = @Extra" + (names.Count - 1) + ") as \"" + row[0].ToString().Replace("\"", "\"\"") + "\"";
            }
            c.Select("select *, (select count(*) from Catalog k where k.PID = Catalog.ID) as Children" + extra + " from Catalog where " + At + " > 0 order by " + At, names.ToArray());
        }

        /// <summary>
        /// Cls_GetFile_Ext: the extras (Files_Ext) of entry @CID: ID (the extra's own), CID, Sequence, size (bytes, 0 before its content comes),
        /// and the Subject, Suffix and FileDate that AddFile_Ext kept (Files_ExtInfo; NULL for one written without it).
        /// </summary>
        [Proc("getfile_ext")]
        static void GetFileExt(ProcContext c)
        {
            c.CheckUser();
            c.Select("select e.rowid as ID, e.ID as CID, e.Sequence, i.Subject, i.Suffix, ifnull(length(e.ConTent), 0) as size, i.FileDate from Files_Ext e " +
                     "left join Files_ExtInfo i on i.ID = e.ID and i.Sequence = e.Sequence where e.ID = @CID order by e.Sequence");
        }

        /// <summary>Cls_GetMj (no operator): the security levels (MjID, Name, Description).</summary>
        [Proc("GetMj")]
        static void GetMj(ProcContext c) => c.Select("select MjID, Name, Description from Mj order by MjID");

        /// <summary>
        /// Cls_GetFileList: the files of entry @CID (CID, Sequence, Subject, Suffix, Size, FileDate): Sequence 0
        /// its own content (Files), then its numbered extras (Files_Ext, which keep no name: the entry's is given);
        /// those that lie on the file server alone (FilesDir, as rsToBin puts them with FileSysSW on) too; a size that the
        /// database doesn't give (an extra whose content lies there) is its file's there.
        /// </summary>
        [Proc("GetFilelist")]
        static void GetFileList(ProcContext c)
        {
            c.CheckUser();
            var files = c.Query("select k.ID as CID, 0 as Sequence, k.Subject, k.Suffix, length(f.ConTent) as Size, k.FileDate from Catalog k join Files f on f.ID = k.ID where k.ID = @CID " +
                     "union all select k.ID, e.Sequence, k.Subject, k.Suffix, length(e.ConTent), k.FileDate from Catalog k join Files_Ext e on e.ID = k.ID where k.ID = @CID " +
                     "union all select k.ID, d.Sequence, k.Subject, k.Suffix, case d.Sequence when 0 then k.Size end, k.FileDate from FilesDir d join Catalog k on k.ID = d.CID where d.CID = @CID " +
                     "and not exists (select 1 from Files where ID = d.CID and d.Sequence = 0) and not exists (select 1 from Files_Ext where ID = d.CID and Sequence = d.Sequence) order by 2");
            foreach (var row in files.Rows.Where(r => r[4] == null))
                if (ClTo_F.OnFileServer(c, Convert.ToInt64(row[0]), Convert.ToInt64(row[1])) is string file) row[4] = new System.IO.FileInfo(file).Length;
            if (files.Columns[4].Type.Type != Tds.IntN) files.Columns[4].Type = TypeInfo.Of(Tds.IntN, 4);
            c.Emit(files);
        }

        /// <summary>Cls_GetBGQX: the retention periods (ID, BGQX) that the search forms offer.</summary>
        [Proc("GetBGQX")]
        static void GetBGQX(ProcContext c) => c.Select("select ID, BGQX from BGQX order by ID");

        /// <summary>
        /// Cls_GetProp (@CID, @Para): @Prop, the field labels of entry @CID ("label,2,..."), its own (UpdateProp's
        /// @Prop) or else the @PropSub of it or the nearest entry above; a row count of 1 when it has some, else 0
        /// and Cls_ProName's defaults apply.
        /// </summary>
        [Proc("GetProp")]
        static void GetProp(ProcContext c)
        {
            var prop = c.Scalar(Up + "select coalesce((select nullif(Prop, '') from Prop where CID = @CID), " +
                                "(select p.PropSub from up join Prop p on p.CID = up.ID where ifnull(p.PropSub, '') <> '' order by Depth limit 1))");
            c.Out("Prop", prop);
            c.Count(prop is string ? 1 : 0);
        }

        /// <summary>Entry @CID and those above it (up: ID, Depth 0 for @CID).</summary>
        public const string Up = "with recursive up(ID, PID, Depth) as (select ID, PID, 0 from Catalog where ID = @CID union all select k.ID, k.PID, Depth + 1 from Catalog k join up on k.ID = up.PID) ";

        /// <summary>
        /// Cls_GetCategoryInfo (no operator): what lies under category @FolderID: CategoryCounts the
        /// sub-categories (Suffix '#...' but '#Archive' and '#Folder'), CategoryCount the archives
        /// ('#Archive'), FolderCount the folders ('#Folder'), ArchiveCount the files, FileCount their
        /// extras (Files_Ext), Pages and Size (bytes) the files' sums (NULL when none).
        /// </summary>
        [Proc("GetCategoryInfo")]
        static void GetCategoryInfo(ProcContext c) =>
            c.Select(Tree + "select count(case when " + CategoryOnly + " then 1 end) as CategoryCounts, count(case when Suffix = '#Archive' then 1 end) as CategoryCount, " +
                     "count(case when Suffix = '#Folder' then 1 end) as FolderCount, count(case when ifnull(Suffix, '') not like '#%' then 1 end) as ArchiveCount, " +
                     "(select count(*) from Files_Ext where ID in (select ID from tree) and ID <> @Node) as FileCount, " +
                     "sum(case when ifnull(Suffix, '') not like '#%' then Pages end) as Pages, sum(case when ifnull(Suffix, '') not like '#%' then Size end) as Size " +
                     "from Catalog where ID in (select ID from tree) and ID <> @Node", ("Node", c["FolderID"]));

        /// <summary>A catalogue entry that is a category: Suffix '#...', neither an archive nor a folder.</summary>
        public const string CategoryOnly = "Suffix like '#%' and Suffix not in ('#Archive', '#Folder')";

        /// <summary>Cls_GetMail_Attach: the attachments of batch @Batch of process mail @CID (@Sequence 0), or its attachment @Sequence.</summary>
        [Proc("GetMail_Attach")]
        static void GetMail_Attach(ProcContext c)
        {
            c.CheckUser();
            c.Select("select * from Mail_Attach where CID = @CID and Batch = @Batch and (@Sequence = 0 or Sequence = @Sequence) order by Sequence, ID");
        }

        /// <summary>
        /// Cls_GetServers (@LocalServerName, @Name): the servers of the network (ID, Name, Description) that 252's AddServer (or
        /// ReDescribeServer) put in table Servers, @Name's alone when it is given; Description NULL when none was given. This server
        /// is one of them unregistered: by @Name where that names it, in the list by @LocalServerName or else this computer's name;
        /// it is described by its name when it has no description (223's rootprops reads its description as text).
        /// </summary>
        [Proc("getservers")]
        static void GetServers(ProcContext c)
        {
            c.CheckUser();
            string name = c.Str("Name") ?? "", local = c.Str("LocalServerName") ?? "";
            string self = name != "" ? (IsThisServer(name) ? name : null)
                : c.Query("select Name from Servers").Rows.Select(r => (string)r[0]).FirstOrDefault(IsThisServer) ?? (local != "" ? local : Environment.MachineName);
            c.Select("select 0 as ID, @Self as Name, @Self as Description where @Self is not null and not exists (select 1 from Servers where Name = @Self) " +
                     "union all select rowid, Name, case when Name = @Self then ifnull(nullif(Description, ''), Name) else nullif(Description, '') end from Servers " +
                     "where @Which = '' or Name = @Which order by ID", ("Self", self), ("Which", name));
        }

        /// <summary>True when a server name as the program writes it ("host,port") names this server: this computer and the port it listens on.</summary>
        static bool IsThisServer(string name)
        {
            string[] parts = name.Split(',');
            string host = parts[0].Trim();
            bool here = host == "." || host == "(local)" || host.Equals("localhost", StringComparison.OrdinalIgnoreCase) || host.Equals(Environment.MachineName, StringComparison.OrdinalIgnoreCase)
                || System.Net.IPAddress.TryParse(host, out var a) && (System.Net.IPAddress.IsLoopback(a) || QuatatixDbTo.MachineAddresses().Contains(a));
            return here && (parts.Length < 2 ? 1433 : int.TryParse(parts[1], out int port) ? port : -1) == Program.Port;
        }

        /// <summary>Cls_GetState (@ID): the states of an entry or a process step (ID, StateName, OFR, PSR, Description).</summary>
        [Proc("GetState")]
        static void GetState(ProcContext c) => c.Select("select ID, StateName, OFR, PSR, Description from State order by ID");

        /// <summary>Cls_GetRelaSele (@CID): the categories (ID, Subject) that entry @CID's relation (Rela "prefix#ID*info") can name.</summary>
        [Proc("GetRelaSele")]
        static void GetRelaSele(ProcContext c) => c.Select("select ID, Subject from Catalog where Suffix = '#Category' order by ID");

        /// <summary>Cls_GetGoodsMaxMin: the stock limits (maxquantity, minquantity) of goods entry @CID, none when unset.</summary>
        [Proc("GetGoodsMaxMin")]
        static void GetGoodsMaxMin(ProcContext c)
        {
            c.CheckUser();
            c.Select("select MaxQuantity as maxquantity, MinQuantity as minquantity from GoodsMaxMin where CID = @CID");
        }

        /// <summary>Cls_GetOtherFieldRefer (@CID): where entry @CID took its extra fields from (fromcid, UpdateOtherFieldRefers); no row when from nowhere.</summary>
        [Proc("GetOtherFieldRefer")]
        static void GetOtherFieldRefer(ProcContext c) => c.Select("select FromCID as fromcid from OtherFieldRefer where CID = @CID");

        /// <summary>Cls_GetUserScript: the operator's script, his signature picture (QuatatixUserScript: Suffix, Content), none when he has none.</summary>
        [Proc("GetUserScript")]
        static void GetUserScript(ProcContext c)
        {
            c.CheckUser();
            c.Select("select ID, Suffix, ConTent as Content from QuatatixUserScript where ID = @OperationUid");
        }

        /// <summary>
        /// Cls_GetFile2Disk: entry @CID and everything under it, parents first (ID, Subject, Suffix), each
        /// with Path, the subjects of the folders from @CID down to its parent, each after a backslash ('' for @CID).
        /// </summary>
        [Proc("GetFile2Disk")]
        static void GetFile2Disk(ProcContext c)
        {
            c.CheckUser();
            c.Select("with recursive tree(ID, Path, Depth) as (select ID, '', 0 from Catalog where ID = @CID union all " +
                     "select k.ID, tree.Path || '\\' || p.Subject, Depth + 1 from Catalog k join tree on k.PID = tree.ID join Catalog p on p.ID = tree.ID) " +
                     "select k.ID, k.Subject, k.Suffix, tree.Path from tree join Catalog k on k.ID = tree.ID order by Depth, k.ID");
        }

        /// <summary>
        /// Cls_GetOtherField (@CID, @Sequence: all when NULL): the extra fields of entry @CID (Name, OfType, Value,
        /// SubItems, Sequence, OldSequence), each with otright, the operator's right on it: with the entry's
        /// extra-field write right (16384) that bit plus his own right on the field (QtRightInfo's RID; 7 when he
        /// has none), else 0.
        /// </summary>
        [Proc("GetOtherField")]
        static void GetOtherField(ProcContext c)
        {
            c.CheckUser();
            c.Select("select Name, OfType, Value, SubItems, Sequence, Sequence as OldSequence, case when @Write = 0 then 0 else 16384 + ifnull((select RID from OtherFieldRight r " +
                     "where r.CID = o.CID and r.Sequence = o.Sequence and r.UID = @OperationUid), 7) end as otright from OtherField o where CID = @CID and (@Sequence is null or Sequence = @Sequence) order by Sequence",
                     ("Write", Rights(c, c["CID"]) & 16384));
        }

        /// <summary>Cls_GetQZH: the fonds (QZH, QZName) that a card offers; none are kept.</summary>
        [Proc("getQZH")]
        static void GetQZH(ProcContext c) => c.Select("select '' as QZH, '' as QZName where 0");

        /// <summary>Cls_GetEmergency: the urgencies (Emergency) a card offers.</summary>
        [Proc("GetEmergency")]
        static void GetEmergency(ProcContext c) => c.Select("select Emergency from Emergency order by ID");

        /// <summary>Cls_GetAuthor (@ID, @CID): the authors (Author) to pick for entry @CID: those of the entries in its folder.</summary>
        [Proc("GetAuthor")]
        static void GetAuthor(ProcContext c) =>
            c.Select("select distinct Author from Catalog where PID = (select PID from Catalog where ID = @CID) and ifnull(Author, '') <> '' order by Author");

        /// <summary>Cls_GetZTC (@ZTCID, empty for all): the subject terms (ZTCID, ZTC, Gfc, FLH, Description).</summary>
        [Proc("getZTC")]
        static void GetZTC(ProcContext c) =>
            c.Select("select ZTCID, ZTC, Gfc, FLH, Description from t_ZTC where ifnull(@ZTCID, '') = '' or ZTCID = @ZTCID order by ZTCID");

        /// <summary>Cls_GetPapers (@CID, @Sequence, 0 for all): the paper copies of entry @CID (Sequence, State, Borrower, Frequency, Description).</summary>
        [Proc("getpapers")]
        static void GetPapers(ProcContext c)
        {
            c.CheckUser();
            c.Select("select * from Papers where CID = @CID and (ifnull(@Sequence, 0) = 0 or Sequence = @Sequence) order by Sequence");
        }

        /// <summary>
        /// Cls_GeogMapInfo (@Operation, @MapID, @MapName, @MapWidth, @MapHeith, @Suffix, @Size): AddMap a new map (its
        /// picture comes through rsToBin into GeogMap), giving its MapID; GetMap map @MapID (MapName, Suffix, Content ...),
        /// every map for @MapID 0; DelMap map @MapID and its points.
        /// </summary>
        [Proc("GeogMapInfo")]
        static void GeogMapInfo(ProcContext c)
        {
            c.CheckUser();
            long id = c.Long("MapID");
            if (c.Str("Operation") == "AddMap")
            {
                c.Exec("insert into GeogMap (MapName, MapWidth, MapHeith, Suffix, Size) values (@MapName, @MapWidth, @MapHeith, @Suffix, @Size)");
                id = c.LastId();
            }
            else if (c.Str("Operation") == "DelMap")
            {
                c.Exec("delete from GeogMapPoint where MapID = @MapID");
                c.Exec("delete from GeogMap where ID = @MapID");
            }
            else if (c.Str("Operation") != "GetMap") throw c.Raise("GeogMapInfo: unknown @Operation " + c.Str("Operation"));
            c.Select("select ID as MapID, MapName, MapWidth, MapHeith, Suffix, Size, ConTent as Content from GeogMap where ID = @ID or @ID = 0 order by ID", ("ID", id));
        }

        /// <summary>Cls_GetSearchPara: the search conditions of saved-search category @CID (UpdateSearchPara), none when unset.</summary>
        [Proc("GetSearchPara")]
        static void GetSearchPara(ProcContext c)
        {
            c.CheckUser();
            c.Select("select SearchWord, StartDate, EndDate, FullText, OtherField, Category, Catalog, XMLa, StrOrder, CategoryID, Description from SearchPara where CID = @CID");
        }

        /// <summary>Cls_GetPath (@CID): @Path, the subjects from the top down to category @CID, each after a backslash; empty for what is no category.</summary>
        [Proc("getpath")]
        static void GetPath(ProcContext c)
        {
            var path = new System.Text.StringBuilder();
            object id = c["CID"];
            if (Convert.ToString(c.Scalar("select Suffix from Catalog where ID = @CID") ?? "").StartsWith("#"))
                for (int depth = 0; depth < 100; depth++)
                {
                    var rs = c.Query("select PID, Subject from Catalog where ID = @Node", ("Node", id));
                    if (rs.Rows.Count == 0) break;
                    path.Insert(0, "\\" + rs.Rows[0][1]);
                    id = rs.Rows[0][0];
                }
            c.Out("Path", path.ToString());
            c.Count(1);
        }

        /// <summary>Cls_GetKind (no operator): @Kind, the kind of entry @CID (0 archive file, 1 person, 2 unit, 3 asset, 4 goods).</summary>
        [Proc("GetKind")]
        static void GetKind(ProcContext c)
        {
            c.Out("Kind", c.Scalar("select Kind from Catalog where ID = @CID") ?? 0L);
        }

        /// <summary>Cls_GetDaybook: the daybook of entry @CID (ID, Time, Process, Author, Address, Description); "NotMail" after ",###" in @Pslwd, only the notes, not the mails' steps.</summary>
        [Proc("getdaybook")]
        static void GetDayBook(ProcContext c)
        {
            c.CheckUser();
            bool notMail = (c.Str("Pslwd") ?? "").Contains(",###NotMail");
            c.Select("select ID, Time, Process, Author, Address, Description from DayBook where CID = @CID" + (notMail ? " and ifnull(MailID, 0) = 0" : "") + " order by Time, ID");
        }

        /// <summary>Cls_GetBorrow: the lendings of entry @CID (AddBorrow's rows).</summary>
        [Proc("getborrow")]
        static void GetBorrow(ProcContext c) =>
            c.Select("select ID, Sequence, Mode, Borrower, Bo_Officer, Ratifier, Address, Bo_Time, Re_Time, Re_Officer from Borrow where CID = @CID order by ID");

        /// <summary>Cls_GetHistory: the change log of entry @CID (Operation, UpdateUser, UpdateTime, Description); none is kept.</summary>
        [Proc("gethistory")]
        static void GetHistory(ProcContext c) =>
            c.Select("select '' as Operation, '' as UpdateUser, null as UpdateTime, '' as Description where 0");

        /// <summary>Cls_GetGoodsIn, Cls_GetGoodsOut: the goods taken in and given out of entry @CID (108's GoodInOut.aspx, table GoodsInOut).</summary>
        [Proc("getgoodsin")]
        static void GetGoodsIn(ProcContext c) => c.Select("select Officer as officer, InOutDate as indate, Quantity as quantity, Description from GoodsInOut where CID = @CID and GoodsUser is null order by ID");

        [Proc("getgoodsout")]
        static void GetGoodsOut(ProcContext c) => c.Select("select GoodsUser as goodsuser, InOutDate as outdate, Quantity as quantity, Officer as officer, Description from GoodsInOut where CID = @CID and GoodsUser is not null order by ID");

        /// <summary>
        /// Cls_GetRelaInfo (no operator): the entries related to entry @CID (ID, Subject, Suffix, FileDate): those whose relation
        /// (Rela "prefix#ID*info") names @CID or the category @CID's names, @CID aside; a relation naming nothing (" | # *") relates none.
        /// </summary>
        [Proc("GetRelaInfo")]
        static void GetRelaInfo(ProcContext c)
        {
            const string Named = "cast(nullif(trim(substr(Rela, instr(Rela, '#') + 1, instr(Rela, '*') - instr(Rela, '#') - 1)), '') as integer)";
            c.Select("select ID, Subject, Suffix, FileDate from Catalog where ID <> @CID and instr(ifnull(Rela, ''), '#') > 0 and instr(Rela, '*') > 0 and " +
                     "(" + Named + " = @CID or " + Named + " = (select " + Named + " from Catalog where ID = @CID and instr(ifnull(Rela, ''), '#') > 0 and instr(Rela, '*') > 0)) order by FileDate, ID");
        }

        /// <summary>
        /// Cls_GetRtfFile (@TableName): the stored content (Content) of entry @CID in table @TableName (personphoto
        /// a person's photo, Files its own, a description table), with its Suffix (the table's own, else the entry's).
        /// </summary>
        [Proc("getrtffile")]
        static void GetRtfFile(ProcContext c)
        {
            c.CheckUser();
            string name = (c.Str("TableName") ?? "").Trim();
            var columns = c.Query("select name from pragma_table_info(@Table)", ("Table", name)).Rows.Select(r => (string)r[0]).ToList();
            if (!columns.Contains("ConTent", StringComparer.OrdinalIgnoreCase)) throw c.Raise("getrtffile: no table " + name);
            string suffix = columns.Contains("Suffix", StringComparer.OrdinalIgnoreCase) ? "t.Suffix" : "k.Suffix";
            c.Select("select t.ID, " + suffix + " as Suffix, t.ConTent as Content from \"" + name + "\" t left join Catalog k on k.ID = t.ID where t.ID = @CID");
        }

        /// <summary>Cls_GetDayBookFile (@DayBookID): the text (Content) of daybook entry @DayBookID of mail @CID, or with @CID 0 (a forum reply; 069, 122 give none) of any entry (DAYBOOKFILES); the text third, where 028 and 003 read it; its type (Suffix), which MailBase.GetDayBookFileStr reads.</summary>
        [Proc("getdaybookfile")]
        static void GetDayBookFile(ProcContext c)
        {
            c.CheckUser();
            c.Select("select f.ID, d.CID, f.ConTent as Content, f.Suffix from DAYBOOKFILES f join DayBook d on d.ID = f.ID where f.ID = @DayBookID and (@CID = 0 or d.CID = @CID)");
        }

        /// <summary>
        /// Cls_GetProcessModel: process-mail template @PMID, or with @PMID 0 the templates (PMID, Subject, Tag, UID,
        /// PMUID, Desc, Prop, UIDName who uses it, PMmName its author, CreateName the same for 295) that the operator may use (@Para 1: public, his
        /// own, his groups'), with @Para 5 also those he wrote (a system administrator: all).
        /// </summary>
        [Proc("GetProcessModel")]
        static void GetProcessModel(ProcContext c)
        {
            c.CheckUser();
            string which = c.Long("PMID") != 0 ? "m.PMID = @PMID" : c.IsSysAdmin() && c.Long("Para") == 5 ? "1" :
                "(m.UID in (0, @OperationUid) or m.UID in (select GroupUID from GroupMembers where MemberUID = @OperationUid)" + (c.Long("Para") == 5 ? " or m.PMUID = @OperationUid)" : ")");
            c.Select("select m.PMID, m.Subject, m.Tag, m.UID, m.PMUID, m.Sequence, m.\"Desc\", m.Prop, case when m.UID = 0 then '共享' else ifnull(u.CName, u.Name) end as UIDName, " +
                     "ifnull(a.CName, a.Name) as PMmName, ifnull(a.CName, a.Name) as CreateName from ProcessModel m left join Users u on u.UID = m.UID left join Users a on a.UID = m.PMUID where " + which + " order by m.Prop, m.PMID");
        }

        /// <summary>
        /// Cls_GeogMapPointInfo (@Operation, @PointID, @GeogStr, @MapID, @PointX, @PointY, @ShowMode), the marker points of
        /// the maps: AddPoint, DelPoint @PointID, GetPoint @PointID, SearchPoint those whose GeogStr holds @GeogStr.
        /// </summary>
        [Proc("GeogMapPointInfo")]
        static void GeogMapPointInfo(ProcContext c)
        {
            c.CheckUser();
            const string columns = "select PointID as PointId, GeogStr, MapID as MapId, PointX, PointY, ShowMode from GeogMapPoint ";
            switch (c.Str("Operation"))
            {
                case "AddPoint":
                    c.Exec("insert into GeogMapPoint (GeogStr, MapID, PointX, PointY, ShowMode) values (@GeogStr, @MapID, @PointX, @PointY, @ShowMode)");
                    c.Select(columns + "where PointID = @ID", ("ID", c.LastId()));
                    break;
                case "DelPoint": c.Count(c.Exec("delete from GeogMapPoint where PointID = @PointID")); break;
                case "GetPoint": c.Select(columns + "where PointID = @PointID"); break;
                case "SearchPoint": c.Select(columns + "where instr(lower(GeogStr), lower(ifnull(@GeogStr, ''))) > 0 order by PointID"); break;
                default: throw c.Raise("GeogMapPointInfo: unknown @Operation " + c.Str("Operation"));
            }
        }

        /// <summary>Cls_GetGeog: the storage locations (GeogID, Zone, Description).</summary>
        [Proc("GetGeog")]
        static void GetGeog(ProcContext c) => c.Select("select GeogID, Zone, Description from Geog order by GeogID");
            /// <summary>Cls_GetMailAgent (@CUID, @State): user @CUID's delegations in state @State (0: in force), newest first.</summary>
        [Proc("GetMailAgent")]
        static void GetMailAgent(ProcContext c)
        {
            c.CheckUser();
            c.Select("select * from MailAgent where CUID = @CUID and State = @State order by ID desc");
        }

        /// <summary>
        /// Cls_GetGroupMembers (@GroupUid): the members of group @GroupUid (users and groups, seq their order); 0 the groups
        /// in no group, -1 the users in no group, 4096 the system administrators, -2 the groups the operator is in; a group's members
        /// in their order (GroupMembers.Seq, 357).
        /// </summary>
        [Proc("GetGroupMembers")]
        static void GetGroupMembers(ProcContext c)
        {
            c.CheckUser();
            string which;
            switch (c.Long("GroupUid"))
            {
                case -2: which = "UID in (select GroupUID from GroupMembers where MemberUID = @OperationUid)"; break;
                case 0: which = "IsMember = 1 and UID not in (select MemberUID from GroupMembers)"; break;
                case -1: which = "IsMember = 0 and UID not in (select MemberUID from GroupMembers)"; break;
                case 4096: which = "IsSysAdmin = 1"; break;
                default: which = "UID in (select MemberUID from GroupMembers where GroupUID = @GroupUid)"; break;
            }
            string seq = c.Long("GroupUid") > 0 && c.Long("GroupUid") != 4096 ? "(select Seq from GroupMembers g where g.GroupUID = @GroupUid and g.MemberUID = Users.UID)" : "UID";
            c.Select("select " + UserColumns + ", " + seq + " as seq from Users where " + which + " order by seq, CName");
        }

        /// <summary>Cls_GetProcessMMailto: the steps of process model @PMID (@PMMID, when not 0, only that one).</summary>
        [Proc("GetProcessMMailto")]
        static void GetProcessMMailto(ProcContext c)
        {
            c.CheckUser();
            c.Select("select * from ProcessMMailto where PMID = @PMID and (ifnull(@PMMID, 0) = 0 or PMMID = @PMMID) order by Sequence");
        }

        /// <summary>Cls_GetProcessTrace: the reminders of mail @CID's batch @Batch (of step @Sequence unless 0), oldest first.</summary>
        [Proc("GetProcessTrace")]
        static void GetProcessTrace(ProcContext c) =>
            c.Select("select * from ProcessTrace where CID = @CID and Batch = @Batch and (@Sequence = 0 or Sequence = @Sequence) order by ID");

        /// <summary>Cls_GetQuatatix_Sys (no operator): the system parameters (InfoName, InfoValue).</summary>
        [Proc("GetQuatatix_Sys")]
        static void GetQuatatix_Sys(ProcContext c) => c.Select("select SysPara as InfoName, SysValue as InfoValue from SysPara");

        /// <summary>
        /// Cls_GetUserAllRight (195): the rights on catalogue entries of user @UID, his own and those of the groups he is in
        /// (CID, Subject, RightCode, Holder the user or group that holds the right).
        /// </summary>
        [Proc("GetUserAllRight")]
        static void GetUserAllRight(ProcContext c)
        {
            c.CheckUser();
            c.Select("select r.CID, k.Subject, r.RightCode, u.CName as Holder from CatalogRight r join Catalog k on k.ID = r.CID join Users u on u.UID = r.UID " +
                     "where r.UID = @UID or r.UID in (select GroupUID from GroupMembers where MemberUID = @UID) order by r.CID, u.CName");
        }
    

        /// <summary>Cls_GetRole (306, 283): the posts (ID, Name, RightID their right bits, Description); @ID not 0 only that one.</summary>
        [Proc("GetRole")]
        static void GetRole(ProcContext c) => c.Select("select ID, Name, RightID, Description from Role where ifnull(@ID, 0) = 0 or ID = @ID order by ID");

        /// <summary>
        /// Cls_GetCIDRight (283): the users and groups with rights on entry @CID (UID, Name, CName, IsMember, Rid the right bits,
        /// MJid the security level).
        /// </summary>
        [Proc("GetCIDRight")]
        static void GetCIDRight(ProcContext c)
        {
            c.CheckUser();
            c.Select("select u.UID, u.Name, u.CName, u.IsMember, r.RightCode as Rid, r.SlMj as MJid from CatalogRight r join Users u on u.UID = r.UID where r.CID = @CID order by u.CName");
        }

        /// <summary>
        /// Cls_GetCategoryRight (278, 088's organisation, 003's NewMail): the users and groups holding a right on entry @ID (UID, Name, CName,
        /// RightCode, MjName the security level; also as RID, UserName, UserCName, RightBZ).
        /// </summary>
        [Proc("GetCategoryRight")]
        static void GetCategoryRight(ProcContext c)
        {
            c.CheckUser();
            c.Select("select u.UID, u.Name, u.CName, r.RightCode, (select Name from Mj where Mj.MjID = r.SlMj) as MjName, r.RightCode as RID, u.Name as UserName, " +
                     "u.CName as UserCName, '' as RightBZ from CatalogRight r join Users u on u.UID = r.UID where r.CID = @ID order by u.CName");
        }

        /// <summary>Cls_GetLPurpose: the purposes of use (LPID, LPName; @LPID, when not 0, only that one), Quantity the logins that gave it.</summary>
        [Proc("GetLPurpose")]
        static void GetLPurpose(ProcContext c) =>
            c.Select("select LPID, LPName, (select count(*) from LoginLog where LPurpose = LPID) as Quantity from LPurpose where ifnull(@LPID, 0) = 0 or LPID = @LPID order by LPID");

        /// <summary>Cls_GetLEffect: the effects of use (LEID, LEName; @LEID, when not 0, only that one), Quantity the logins that gave it.</summary>
        [Proc("GetLEffect")]
        static void GetLEffect(ProcContext c) =>
            c.Select("select LEID, LEName, (select count(*) from LoginLog where LEffect = LEID) as Quantity from LEffect where ifnull(@LEID, 0) = 0 or LEID = @LEID order by LEID");

        /// <summary>
        /// Cls_GetRpt: the report templates linked to entry @CID or an entry above it (141 rptlink, 158 tbprint): IDx the link,
        /// CID where it was made, RptCID the template, RptName, Sx, Tag, Description; @IDx, when not 0, only that link; @Tag, when not empty, only that tag.
        /// </summary>
        [Proc("GetRpt")]
        static void GetRpt(ProcContext c)
        {
            c.CheckUser();
            c.Select(Up + "select r.* from Rpt r join up on up.ID = r.CID where (ifnull(@IDx, 0) = 0 or r.IDx = @IDx) and (ifnull(@Tag, '') = '' or r.Tag = @Tag) order by up.Depth, r.Sx, r.IDx");
        }

        /// <summary>Cls_GetUpCategoryID (no operator): the entry above @CID (ID, Subject; 354 GazDefl's Mid, the folder of the newest issue).</summary>
        [Proc("getupcategoryid")]
        static void GetUpCategoryID(ProcContext c) =>
            c.Select("select ID, Subject from Catalog where ID = (select PID from Catalog where ID = @CID)");
    }
}
