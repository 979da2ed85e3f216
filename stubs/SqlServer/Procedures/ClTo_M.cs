// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_M calls (menu rights, a mail's attachments,
// moving an entry).
using System.Text.RegularExpressions;

namespace SqlServerStandIn
{
    static class ClTo_M
    {
        /// <summary>
        /// Cls_Mail_Attach_Append: batch @Batch of process mail @CID takes on the attachments of its
        /// earlier batch @OldBatch; with none (@Para 999) the mail entry itself as attachment 1, the body (its
        /// content from Files, none for an entry without a document), and its extras (Files_Ext) when the batch
        /// has no attachments yet; gives the batch's attachments.
        /// </summary>
        [Proc("Mail_Attach_Append")]
        static void Mail_Attach_Append(ProcContext c)
        {
            c.CheckUser();
            if (c.Long("OldBatch") > 0)
                c.Exec("insert into Mail_Attach (CID, Batch, Sequence, Subject, Suffix, Size, FileDate, ConTent) " +
                       "select CID, @Batch, Sequence, Subject, Suffix, Size, FileDate, ConTent from Mail_Attach where CID = @CID and Batch = @OldBatch");
            else if (c.Long("Para") == 999 && c.Scalar("select count(*) from Mail_Attach where CID = @CID and Batch = @Batch") is long n && n == 0)
            {
                c.Exec("insert into Mail_Attach (CID, Batch, Sequence, Subject, Suffix, Size, FileDate, ConTent) " +
                       "select k.ID, @Batch, 1, k.Subject, k.Suffix, ifnull(length(f.ConTent), 0), k.FileDate, f.ConTent from Catalog k left join Files f on f.ID = k.ID where k.ID = @CID");
                c.Exec("insert into Mail_Attach (CID, Batch, Sequence, Subject, Suffix, Size, FileDate, ConTent) " +
                       "select e.ID, @Batch, e.Sequence + 1, ifnull(i.Subject, k.Subject), ifnull(i.Suffix, k.Suffix), length(e.ConTent), ifnull(i.FileDate, k.FileDate), e.ConTent " +
                       "from Files_Ext e join Catalog k on k.ID = e.ID left join Files_ExtInfo i on i.ID = e.ID and i.Sequence = e.Sequence where e.ID = @CID");
            }
            c.Select("select * from Mail_Attach where CID = @CID and Batch = @Batch order by ID");
        }

        /// <summary>
        /// Cls_MenuRight (@CID, @RightCode, @IsTreeView, @Para): the menu rows (No, Name, Enable, Visible,
        /// Sequence) of the level @Para names ("DB,1", "SERVER,1", "ALLNET,1" ...); @RightCode 0 gives
        /// every row, another value only that row (999: the version row the login reads). Items for
        /// administrators only are disabled for other users; a row that needs rights (NeedRight) comes
        /// only when the user has one of them on the node @CID; a user whose password fails gets no rows.
        /// </summary>
        [Proc("MenuRight")]
        static void MenuRight(ProcContext c)
        {
            var kind = Regex.Match(c.Str("Para") ?? "", @"([A-Za-z]+)\s*,\s*\d+\s*$");
            string where = c.UserOk() ? "(@Kind is null or upper(Kind) = @Kind) and (@RightCode = 0 or No = @RightCode) and (NeedRight = 0 or (NeedRight & @Rights) <> 0)" : "0";
            c.Select("select No, Name, case when AdminOnly = 0 or @Admin = 1 then 1 else 0 end as Enable, 1 as Visible, Sequence from Menu where " + where + " order by No",
                ("Kind", kind.Success ? kind.Groups[1].Value.ToUpperInvariant() : null), ("Admin", c.IsSysAdmin() ? 1 : 0), ("Rights", ClTo_G.Rights(c, c["CID"])));
        }

        /// <summary>
        /// Cls_MoveCatalog (@FromServerName, @FromDatabaseName: this database): entry @FromID goes under folder
        /// @ToID (0: the top), its tier (and those below it) following; refused into itself or below itself,
        /// or under what is no folder. @State (9) is not needed here. Gives the entry moved.
        /// </summary>
        [Proc("MoveCatalog")]
        static void MoveCatalog(ProcContext c)
        {
            c.CheckUser();
            if (c.Long("ToID") != 0 && c.Scalar("select 1 from Catalog where ID = @ToID and Suffix like '#%'") == null) throw c.Raise("目标不是目录");
            if (c.Scalar(ClTo_G.Tree + "select 1 from tree where ID = @ToID", ("Node", c["FromID"])) != null) throw c.Raise("不能移动到自身或其下级目录中");
            c.Exec(ClTo_G.Tree + "update Catalog set Tier = Tier - (select Tier from Catalog where ID = @FromID) + ifnull((select Tier from Catalog where ID = @ToID), 0) + 1 where ID in (select ID from tree)", ("Node", c["FromID"]));
            c.Exec("update Catalog set PID = nullif(@ToID, 0) where ID = @FromID");
            c.Select("select * from Catalog where ID = @FromID");
        }

        /// <summary>
        /// Cls_MailToFiles: the attachments of batch @Batch of process mail @CID become the mail entry's extras, each
        /// under its own number (Files_Ext, its title, type and date in Files_ExtInfo). Gives the row count.
        /// </summary>
        [Proc("MailToFiles")]
        static void MailToFiles(ProcContext c)
        {
            c.CheckUser();
            c.Exec("insert or replace into Files_ExtInfo (ID, Sequence, Subject, Suffix, FileDate) select CID, Sequence, Subject, Suffix, FileDate from Mail_Attach where CID = @CID and Batch = @Batch");
            c.Count(c.Exec("insert or replace into Files_Ext (ID, Sequence, ConTent) select CID, Sequence, ConTent from Mail_Attach where CID = @CID and Batch = @Batch"));
        }
            /// <summary>
        /// Cls_MailToInbox: process mail @CID, as batch @Batch has it, is copied into the operator's box (GDBH mireMexUser, 0 when
        /// none): a new entry (owner the operator) with the mail's content and the batch's other attachments as its extras. Gives the new entry (Id).
        /// </summary>
        [Proc("MailToCatalog")]
        static void MailToCatalog(ProcContext c)
        {
            c.CheckUser();
            if (c.Scalar("select 1 from Catalog where ID = @CID") == null) throw c.Raise("该邮件不存在");
            long box = System.Convert.ToInt64(c.Scalar("select ifnull(min(ID), 0) from Catalog where GDBH = 'mireMexUser' and Owner = @OperationUid"));
            c.Exec("insert into Catalog (PID, Subject, Suffix, Owner, Author, FileDate, Size, Tier) select nullif(@Box, 0), Subject, Suffix, @OperationUid, Author, FileDate, Size, " +
                   "ifnull((select Tier from Catalog where ID = @Box), 0) + 1 from Catalog where ID = @CID", ("Box", box));
            long id = c.LastId();
            c.Exec("insert into Files (ID, ConTent) select @Id, ConTent from Files where ID = @CID", ("Id", id));
            c.Exec("insert into Files_Ext (ID, Sequence, ConTent) select @Id, Sequence - 1, ConTent from Mail_Attach where CID = @CID and Batch = @Batch and Sequence > 1", ("Id", id));
            c.Exec("insert into Files_ExtInfo (ID, Sequence, Subject, Suffix, FileDate) select @Id, Sequence - 1, Subject, Suffix, FileDate from Mail_Attach where CID = @CID and Batch = @Batch and Sequence > 1", ("Id", id));
            c.Select("select ID as Id, Subject from Catalog where ID = @Id", ("Id", id));
        }

        /// <summary>
        /// Cls_MailFormInfo: the form of process mail @CID. Get, that of step @MailID; GetC (152), the mail's newest;
        /// Update adds it for step @MailID (@Description, @Size, @Content); UpdateFile (280) changes form @MailFID.
        /// Gives the form's row (MailFID, CID, MailID, Description, Size, Content).
        /// </summary>
        [Proc("MailFormInfo")]
        static void MailFormInfo(ProcContext c)
        {
            c.CheckUser();
            switch (c.Str("Operation"))
            {
                case "Get": c.Select("select * from MailForm where CID = @CID and MailID = @MailID"); break;
                case "GetC": c.Select("select * from MailForm where CID = @CID order by MailFID desc limit 1"); break;
                case "Update": c.Exec("insert into MailForm (CID, MailID, Description, Size, Content) values (@CID, @MailID, @Description, @Size, @Content)");
                    c.Select("select * from MailForm where MailFID = @Id", ("Id", c.LastId())); break;
                case "UpdateFile": c.Exec("update MailForm set Description = @Description, Size = @Size, Content = @Content where MailFID = @MailFID");
                    c.Select("select * from MailForm where MailFID = @MailFID"); break;
                default: throw c.Raise("MailFormInfo: unknown @Operation " + c.Str("Operation"));
            }
        }

        /// <summary>
        /// Cls_MailFormControlInfo: the fields of mail form @MailFID. Get them; UpdateValue (152) sets field @MFcID's @Value;
        /// Del_MailFID (280) drops them; Update (280) adds field @Name of mail @CID and gives its row (MFcID).
        /// </summary>
        [Proc("MailFormControlInfo")]
        static void MailFormControlInfo(ProcContext c)
        {
            c.CheckUser();
            switch (c.Str("Operation"))
            {
                case "Get": c.Select("select * from MailFormControl where MailFID = @MailFID order by Sequence"); break;
                case "UpdateValue": c.Count(c.Exec("update MailFormControl set Value = @Value where MFcID = @MFcID")); break;
                case "Del_MailFID": c.Exec("delete from MailFcD where MFcID in (select MFcID from MailFormControl where MailFID = @MailFID)");
                    c.Count(c.Exec("delete from MailFormControl where MailFID = @MailFID")); break;
                case "Update": c.Exec("insert into MailFormControl (MailFID, CID, Sequence, Name, OfType, SubItems, Value, CanWrite, Description) " +
                                      "values (@MailFID, @CID, @Sequence, @Name, @OfType, @SubItems, @Value, @CanWrite, @Description)");
                    c.Select("select * from MailFormControl where MFcID = @Id", ("Id", c.LastId())); break;
                default: throw c.Raise("MailFormControlInfo: unknown @Operation " + c.Str("Operation"));
            }
        }

        /// <summary>Cls_MailFcDInfo: Update ties form field @MFcID to step @MailID, whose opinion it shows; Get_MFcID gives that tie.</summary>
        [Proc("MailFcDInfo")]
        static void MailFcDInfo(ProcContext c)
        {
            c.CheckUser();
            switch (c.Str("Operation"))
            {
                case "Update": c.Count(c.Exec("insert into MailFcD (MailID, MFcID) values (@MailID, @MFcID)")); break;
                case "Get_MFcID": c.Select("select * from MailFcD where MFcID = @MFcID"); break;
                default: throw c.Raise("MailFcDInfo: unknown @Operation " + c.Str("Operation"));
            }
        }

        // ---- the old chat (002 Chat.ChatCls.DbBoxOperate): rooms, their members, records and styles ----
        const string Room = "select r.*, u.CName as MCName from MRoom r left join Users u on u.UID = r.MUID";

        /// <summary>A date the caller sends as text, kept as SQL Server's datetime would: refused when it is none.</summary>
        static string ChatDate(ProcContext c, string name)
        {
            if (!c.Has(name)) return null;
            if (!System.DateTime.TryParse(c.Str(name), System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, out var d)
                && !System.DateTime.TryParse(c.Str(name), out d)) throw c.Raise("从字符串转换日期和/或时间时，转换失败。");
            return d.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Cls_MRoomInfo by @Action: ADD (a room of @MUID, its dates now when none, as the new chat's system rooms; gives it), UPDATE (room @MID; gives it), ONLINE (its
        /// @OnlineUserCount), DEL (room @MID with its members; gives the room gone), GET: room @MID, else with @MUID the
        /// rooms @MUID made, else the rooms open (@IsEnable).
        /// </summary>
        [Proc("MRoomInfo")]
        static void MRoomInfo(ProcContext c)
        {
            c.CheckUser();
            System.Func<(string, object)[]> dates = () => new[] { ("Start", (object)ChatDate(c, "StartDate")), ("End", ChatDate(c, "EndDate")) };
            switch ((c.Str("Action") ?? "").ToUpperInvariant())
            {
                case "ADD":
                    c.Exec("insert into MRoom (CID, MName, MDesc, MNews, StartDate, EndDate, IsEnable, IsSecrets, AllowAnyone, OnlineUserCount, MUID) " +
                           "values (@CID, @MName, @Description, @MNews, ifnull(@Start, getdate()), ifnull(@End, getdate()), @IsEnable, @IsSecrets, @AllowAnyOne, 0, @MUID)", dates());
                    c.Select(Room + " where r.MID = @Id", ("Id", c.LastId()));
                    break;
                case "UPDATE":
                    c.Exec("update MRoom set CID = @CID, MName = @MName, MDesc = @Description, MNews = @MNews, StartDate = @Start, EndDate = @End, IsEnable = @IsEnable, " +
                           "IsSecrets = @IsSecrets, AllowAnyone = @AllowAnyOne, OnlineUserCount = @OnlineUserCount where MID = @MID", dates());
                    c.Select(Room + " where r.MID = @MID");
                    break;
                case "ONLINE":
                    c.Exec("update MRoom set OnlineUserCount = @OnlineUserCount where MID = @MID");
                    c.Select(Room + " where r.MID = @MID");
                    break;
                case "CLOSE":
                    c.Exec("update MRoom set IsEnable = 0 where MID = @MID");
                    c.Select(Room + " where r.MID = @MID");
                    break;
                case "DEL":
                    c.Select(Room + " where r.MID = @MID");
                    c.Exec("delete from MMembers where MID = @MID");
                    c.Exec("delete from MRoom where MID = @MID");
                    break;
                case "GET":
                    if (c.Long("MID") != 0) c.Select(Room + " where r.MID = @MID");
                    else if (c.Long("MUID") != 0) c.Select(Room + " where r.MUID = @MUID order by r.MID");
                    else c.Select(Room + " where r.IsEnable = @IsEnable order by r.MID");
                    break;
                default:
                    throw c.Raise("MRoomInfo: unknown @Action " + c.Str("Action"));
            }
        }

        /// <summary>
        /// Cls_MMembersInfo by @Action: ADD (@MUID into room @MID; gives the row), GET (row @ID, else room @MID's),
        /// DEL (row @ID, else all of room @MID). A row gives the user's name as MCName.
        /// </summary>
        [Proc("MMembersInfo")]
        static void MMembersInfo(ProcContext c)
        {
            c.CheckUser();
            const string member = "select m.*, m.Description as \"Desc\", u.CName as MCName, u.DRZW as MDRZW from MMembers m left join Users u on u.UID = m.MUID";
            switch ((c.Str("Action") ?? "").ToUpperInvariant())
            {
                case "ADD":
                    c.Exec("insert into MMembers (MID, MUID, Sequence, Description) values (@MID, @MUID, @Sequence, @Description)");
                    c.Select(member + " where m.ID = @Id", ("Id", c.LastId()));
                    break;
                case "GET":
                    c.Select(member + (c.Long("ID") != 0 ? " where m.ID = @ID" : " where m.MID = @MID" + (c.Long("MUID") != 0 ? " and m.MUID = @MUID" : "") + " order by m.ID"));
                    break;
                case "ONLINE1":
                case "ONLINE0":
                    c.Exec("update MMembers set IsOnline = @On where MID = @MID and MUID = @MUID", ("On", (object)(c.Str("Action").EndsWith("1") ? 1 : 0)));
                    c.Select(member + " where m.MID = @MID and m.MUID = @MUID");
                    break;
                case "GETONLINE":
                    c.Select(member + " where m.MID = @MID and m.IsOnline = 1 order by m.ID");
                    break;
                case "UPDATE":
                    c.Exec("update MMembers set MID = @MID, MUID = @MUID, Sequence = @Sequence, Description = @Description where ID = @ID");
                    c.Select(member + " where m.ID = @ID");
                    break;
                case "DEL":
                    c.Count(c.Exec(c.Long("ID") != 0 ? "delete from MMembers where ID = @ID" : "delete from MMembers where MID = @MID"));
                    break;
                default:
                    throw c.Raise("MMembersInfo: unknown @Action " + c.Str("Action"));
            }
        }

        /// <summary>
        /// Cls_MRecordInfo by @Action: ADD (a record of room @MID from @SenderUID to @TargetUID, 0 all; gives it, its
        /// content written after by WriteFile into MRecord), DEL (record @CRID), GET (room @MID's records, else record
        /// @CRID), GETNEW (room @MID's after @CRID), GETLAST (room @MID's last). Rows give CRID, the names and Content.
        /// </summary>
        [Proc("MRecordInfo")]
        static void MRecordInfo(ProcContext c)
        {
            c.CheckUser();
            const string record = "select r.ID as CRID, r.MID, r.MName, r.SenderUID, r.TargetUID, s.CName as SenderCName, t.CName as TargetCName, " +
                                  "r.Suffix, r.CreateDate, r.Description, r.ConTent as Content from MRecord r left join Users s on s.UID = r.SenderUID left join Users t on t.UID = r.TargetUID";
            switch ((c.Str("Action") ?? "").ToUpperInvariant())
            {
                case "ADD":
                    c.Exec("insert into MRecord (MID, MName, SenderUID, TargetUID, Suffix, CreateDate, Description) values (@MID, @MName, @SenderUID, @TargetUID, @Suffix, getdate(), @Description)");
                    c.Select(record + " where r.ID = @Id", ("Id", c.LastId()));
                    break;
                case "DEL":
                    c.Count(c.Exec("delete from MRecord where ID = @CRID"));
                    break;
                case "GET":
                    c.Select(record + (c.Long("MID") != 0 ? " where r.MID = @MID order by r.ID" : " where r.ID = @CRID"));
                    break;
                case "GETNEW":
                    c.Select(record + " where r.MID = @MID and r.ID > @CRID order by r.ID");
                    break;
                case "GETLAST":
                    c.Select(record + " where r.MID = @MID order by r.ID desc limit 1");
                    break;
                case "GETTJ":
                    // the new chat's records: @Description is the condition and order the caller builds from numbers
                    c.Select("select * from (" + record + ") where " + c.Str("Description"));
                    break;
                default:
                    throw c.Raise("MRecordInfo: unknown @Action " + c.Str("Action"));
            }
        }

        /// <summary>
        /// Cls_MRoomStyleInfo by @Action: ADD (a style of room @MID; gives it with its UIStyleID), GET (style
        /// @UIStyleID, else room @MID's, the last saved first: the one the room wears, 062's 修改 saving by ADD), DEL (style @UIStyleID, else room @MID's).
        /// </summary>
        [Proc("MRoomStyleInfo")]
        static void MRoomStyleInfo(ProcContext c)
        {
            c.CheckUser();
            switch ((c.Str("Action") ?? "").ToUpperInvariant())
            {
                case "ADD":
                    c.Exec("insert into MRoomStyle (UIStyleName, MID, FontName, FontSize, Italic, UderLine, FontColor, Suffix, BackGroundColor) " +
                           "values (@UIStyleName, @MID, @FontName, @FontSize, @Italic, @UderLine, @FontColor, @Suffix, @BackGroundColor)");
                    c.Select("select * from MRoomStyle where UIStyleID = @Id", ("Id", c.LastId()));
                    break;
                case "UPDATE":
                    c.Exec("update MRoomStyle set UIStyleName = @UIStyleName, MID = @MID, FontName = @FontName, FontSize = @FontSize, Italic = @Italic, " +
                           "UderLine = @UderLine, FontColor = @FontColor, BackGroundColor = @BackGroundColor where UIStyleID = @UIStyleID");
                    c.Select("select * from MRoomStyle where UIStyleID = @UIStyleID");
                    break;
                case "GET":
                    c.Select(c.Long("UIStyleID") != 0 ? "select * from MRoomStyle where UIStyleID = @UIStyleID" : "select * from MRoomStyle where MID = @MID order by UIStyleID desc");
                    break;
                case "DEL":
                    c.Count(c.Exec(c.Long("UIStyleID") != 0 ? "delete from MRoomStyle where UIStyleID = @UIStyleID" : "delete from MRoomStyle where MID = @MID"));
                    break;
                default:
                    throw c.Raise("MRoomStyleInfo: unknown @Action " + c.Str("Action"));
            }
        }
    }
}
