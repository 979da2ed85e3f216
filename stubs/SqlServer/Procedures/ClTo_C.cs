// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_C calls (an entry's extra fields cleared; a subject term, a retention period deleted; the content kept on the file server cleared).
namespace SqlServerStandIn
{
    static class ClTo_C
    {
        /// <summary>
        /// Cls_ClearOtherField: the extra fields of entry @CID go: all (@Sequence NULL), those still parked at
        /// 10000 and above by UpdateOtherField (22222), or field @Sequence. Gives the row count.
        /// </summary>
        [Proc("ClearOtherField")]
        static void ClearOtherField(ProcContext c)
        {
            c.CheckUser();
            c.Count(c.Exec("delete from OtherField where CID = @CID and (@Sequence is null or (@Sequence = 22222 and Sequence >= 10000) or Sequence = @Sequence)"));
        }

        /// <summary>Cls_ClearZTC: subject term @ZTCID goes (ZTCTab's delete); gives the row count.</summary>
        [Proc("ClearZTC")]
        static void ClearZTC(ProcContext c)
        {
            c.CheckUser();
            c.Count(c.Exec("delete from t_ZTC where ZTCID = @ZTCID"));
        }

        /// <summary>Cls_ClearBGQX: retention period @ID goes (BGQXTab's delete); gives the row count.</summary>
        [Proc("ClearBGQX")]
        static void ClearBGQX(ProcContext c)
        {
            c.CheckUser();
            c.Count(c.Exec("delete from BGQX where ID = @ID"));
        }
            /// <summary>Cls_CancelMailAgent: user @CUID's delegation in force ends (state 1); gives the row count.</summary>
        [Proc("CancelMailAgent")]
        static void CancelMailAgent(ProcContext c)
        {
            c.CheckUser();
            c.Count(c.Exec("update MailAgent set State = 1 where CUID = @CUID and State = 0"));
        }

        /// <summary>
        /// Cls_ClearFiles: the stored content (Files, Files_Ext) that FilesDir records on the file server is cleared from the
        /// database (the rows stay, their ConTent NULL); a system administrator's job. @State 'OK'; gives the row count.
        /// </summary>
        [Proc("ClearFiles")]
        static void ClearFiles(ProcContext c)
        {
            if (!c.IsSysAdmin()) throw c.Raise("只有系统管理员可以清除正文");
            int n = c.Exec("update Files set ConTent = null where exists (select 1 from FilesDir d where d.CID = Files.ID and d.Sequence = 0)") +
                    c.Exec("update Files_Ext set ConTent = null where exists (select 1 from FilesDir d where d.CID = Files_Ext.ID and d.Sequence = Files_Ext.Sequence)");
            c.Out("State", "OK");
            c.Count(n);
        }

        /// <summary>Cls_ClearGroupMembers (042): @MemberUid leaves group @GroupUid (administrators only; 4096: no longer a system administrator, 339); gives the row count.</summary>
        [Proc("ClearGroupMembers")]
        static void ClearGroupMembers(ProcContext c)
        {
            c.CheckUser();
            c.Count(!c.IsSysAdmin() ? 0 : c.Long("GroupUid") == 4096 ? c.Exec("update Users set IsSysAdmin = 0 where UID = @MemberUid and IsSysAdmin = 1")
                : c.Exec("delete from GroupMembers where GroupUID = @GroupUid and MemberUID = @MemberUid"));
        }
    

        /// <summary>Cls_ClearRole (306): post @ID deleted; gives the row count.</summary>
        [Proc("ClearRole")]
        static void ClearRole(ProcContext c)
        {
            c.CheckUser();
            c.Count(c.Exec("delete from Role where ID = @ID"));
        }

        /// <summary>Cls_ClearUserRight (283): the rights of user or group @Uid on entry @CID taken away; gives the row count.</summary>
        [Proc("ClearUserRight")]
        static void ClearUserRight(ProcContext c)
        {
            c.CheckUser();
            c.Count(c.Exec("delete from CatalogRight where CID = @CID and UID = @Uid"));
        }
    

        /// <summary>
        /// Cls_CopyCatalog (@FromServerName, @FromDatabaseName: this database): entry @FromCID, with everything under it,
        /// its content and extras, copied under folder @ToFolderID. Gives each entry copied (Id) with its copy (NewCid).
        /// </summary>
        [Proc("CopyCatalog")]
        static void CopyCatalog(ProcContext c)
        {
            c.CheckUser();
            var rows = new System.Collections.Generic.List<(string name, object value)[]>();
            void Copy(object id, object to)
            {
                c.Exec("insert into Catalog (PID, Subject, Suffix, GDBH, Owner, Author, FileDate, Size, Mode, Kind, MjID, Tier, Tier_Sequence, State, BGQX, Quantity, Pages, Rela, Emergency, QZH, ArchiveNo, GeogID, ZTC, FLH, Description, Tag, FileNO, Category_No, StartDate, EndDate, Operation) " +
                       "select nullif(@To, 0), Subject, Suffix, GDBH, @OperationUid, Author, FileDate, Size, Mode, Kind, MjID, ifnull((select Tier from Catalog where ID = @To), 0) + 1, Tier_Sequence, State, BGQX, Quantity, Pages, Rela, Emergency, QZH, ArchiveNo, GeogID, ZTC, FLH, Description, Tag, FileNO, Category_No, StartDate, EndDate, Operation from Catalog where ID = @Id", ("Id", id), ("To", to));
                long copy = c.LastId();
                c.Exec("insert into Files (ID, ConTent) select @New, ConTent from Files where ID = @Id", ("Id", id), ("New", copy));
                c.Exec("insert into Files_Ext (ID, Sequence, ConTent) select @New, Sequence, ConTent from Files_Ext where ID = @Id", ("Id", id), ("New", copy));
                c.Exec("insert into Files_ExtInfo (ID, Sequence, Subject, Suffix, FileDate) select @New, Sequence, Subject, Suffix, FileDate from Files_ExtInfo where ID = @Id", ("Id", id), ("New", copy));
                rows.Add(new (string, object)[] { ("Id", id), ("NewCid", copy) });
                foreach (var child in c.Query("select ID from Catalog where PID = @Id order by Tier_Sequence, ID", ("Id", id)).Rows)
                    Copy(child[0], copy);
            }
            if (c.Scalar(ClTo_G.Tree + "select 1 from tree where ID = @ToFolderID", ("Node", c["FromCID"])) != null) throw c.Raise("不能复制到自身或其下级目录中");
            Copy(c["FromCID"], c["ToFolderID"]);
            string sql = "select 0 as Id, 0 as NewCid where 0";
            for (int i = 0; i < rows.Count; i++) sql += " union all select @i" + i + ", @n" + i;
            c.Select(sql, System.Linq.Enumerable.ToArray(System.Linq.Enumerable.SelectMany(rows, (r, i) => new[] { ("i" + i, r[0].value), ("n" + i, r[1].value) })));
        }
}
}
