// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_S calls for the SMS
// table (the SMS module of 002 and the site's SMS page, 255).
namespace SqlServerStandIn
{
    static class ClTo_S
    {
        /// <summary>
        /// Cls_SMSreceive (@ID, @Mphone, @Subject, @ToName): @ID -9999 files a message to send, which
        /// waits with Status 0; any other @ID files a received message (Status 2) answering message
        /// @ID (0: none) for @ToName. The filer is @OperationUid. Gives the new row.
        /// </summary>
        [Proc("SMSreceive")]
        static void SMSreceive(ProcContext c)
        {
            bool toSend = c.Long("ID") == -9999;
            c.Exec("insert into SMS (Mphone, Subject, ToName, Status, ReplyTo, oUid) values (@Mphone, @Subject, @ToName, @Status, @ReplyTo, @OperationUid)",
                   ("Status", toSend ? 0 : 2), ("ReplyTo", toSend ? 0 : c.Long("ID")));
            c.Select("select * from SMS where ID = @New", ("New", c.LastId()));
        }

        /// <summary>Cls_SMSsendGet (@Status): the messages of that status, oldest first.</summary>
        [Proc("SMSsendGet")]
        static void SMSsendGet(ProcContext c) => c.Select("select * from SMS where Status = @Status order by ID");

        /// <summary>Cls_SMSsendOK (@ID, @Status): sets the status of message @ID (9 sent, 7 failed); gives the row.</summary>
        [Proc("SMSsendOK")]
        static void SMSsendOK(ProcContext c)
        {
            c.Exec("update SMS set Status = @Status, SendTime = getdate() where ID = @ID");
            c.Select("select * from SMS where ID = @ID");
        }

        /// <summary>
        /// Cls_QuatatixFWbh (@UserName, @Pslwd the login and its password hash; @YearNo, @Wjz, @Bh): the document
        /// numbers of a year. @Bz U: number @Bh of prefix @Wjz is taken (the next is @Bh + 1); D: prefix @Wjz is dropped;
        /// G (and after U, D): the year's prefixes (Wjz) with their next number (Bh).
        /// </summary>
        [Proc("QuatatixFWbh")]
        static void QuatatixFWbh(ProcContext c)
        {
            if (c.Scalar("select UID from Users where Name = @UserName and lower(Pslwd) = lower(@Pass)", ("Pass", ProcContext.PasswordPart(c.Str("Pslwd")))) == null)
                throw c.Raise("操作员口令错误");
            if (c.Str("Bz") == "U")
                c.Exec("insert into FWbh (YearNo, Wjz, Bh) values (@YearNo, @Wjz, @Bh + 1) on conflict (YearNo, Wjz) do update set Bh = excluded.Bh");
            else if (c.Str("Bz") == "D")
                c.Exec("delete from FWbh where YearNo = @YearNo and Wjz = @Wjz");
            c.Select("select Wjz, Bh from FWbh where YearNo = @YearNo order by Wjz");
        }

        /// <summary>
        /// Cls_SaveToProcessModel (155 save.aspx?type=save): a new process model (@Subject, @Tag, @UID, @PMUID, @Desc)
        /// with the steps of the batch of mail step @MailID. Gives its row.
        /// </summary>
        [Proc("SaveToProcessModel")]
        static void SaveToProcessModel(ProcContext c)
        {
            c.CheckUser();
            c.Exec("insert into ProcessModel (Subject, Tag, UID, Sequence, PMUID, \"Desc\", Prop) values (@Subject, @Tag, @UID, ifnull(@Sequence, 0), @PMUID, @Desc, " + ClTo_U.ModelProp + ")");
            long id = c.LastId();
            c.Exec("insert into ProcessMMailto (PMID, Sequence, Mode, MailType, Process, ProcessDesc, Receiver, UID, IsAnswer, Days, SMS, Mphone, Tel) " +
                   "select @Id, m.Sequence, m.Mode, m.MailType, m.Process, m.ProcessDesc, m.Receiver, m.UID, m.IsAnswer, m.Days, m.SMS, m.Mphone, m.Tel " +
                   "from MailTo m join MailTo s on s.CID = m.CID and s.Batch = m.Batch where s.MailID = @MailID order by m.Sequence", ("Id", id));
            c.Select("select * from ProcessModel where PMID = @Id", ("Id", id));
        }
            // ---- attendance (003 GARRAVEX.KQSystem): a user's settings (KQUserInfo), his day plans (KQWorkTimeInfo, each
        // day's periods), his punches (KQDataInfo) and the administrators' entries (KQUpdateInfo) ----

        /// <summary>
        /// Cls_SL_KQUserInfo (003 KQSystem.UserInfo): GetUID user @UID with his details (CName, SZBM, DRZW) and his
        /// attendance settings (GName the name of group GP); AddUpdate stores @WorkerID, @CkAdmin (NULL: 0), @GP, @Mac,
        /// @WorkType, @RuZhiShiJian (a date's text), @NianJia as his settings.
        /// </summary>
        [Proc("SL_KQUserInfo")]
        static void SL_KQUserInfo(ProcContext c)
        {
            c.CheckUser();
            if (c.Str("Operation") == "AddUpdate")
                c.Exec("insert or replace into KQUserInfo (UID, WorkerID, CkAdmin, GP, Mac, WorkType, RuZhiShiJian, NianJia) " +
                       "values (@UID, @WorkerID, ifnull(@CkAdmin, 0), @GP, @Mac, @WorkType, @Day, @NianJia)", ("Day", TypeInfo.ToDateTime(c["RuZhiShiJian"])));
            c.Select("select u.UID, u.Name, u.CName, u.SZBM, u.DRZW, k.WorkerID, k.CkAdmin, k.GP, g.CName as GName, k.Mac, k.WorkType, " +
                     "k.RuZhiShiJian, k.NianJia from Users u left join KQUserInfo k on k.UID = u.UID left join Users g on g.UID = k.GP where u.UID = @UID");
        }

        /// <summary>
        /// Cls_SL_KQDataInfo (003 KQSystem.DataInfo), by @Operation. A day row is a user's plan of a day (KQWorkTimeInfo:
        /// Part periods StartTimeN-EndTimeN, WHour) with his CName, SZBM, WorkerID (271) and CheckInTimeN/CheckOutTimeN: of his punches of that
        /// day, the first in (@InorOut 1) nearest each period's start and the last out (2) nearest its end, unless an
        /// administrator set that time (KQUpdateInfo InorOut N1/N2). Add: a punch of @UID at @CheckTime (@Mac,
        /// @Description), on a day that has a plan (else nothing is kept), then that day's row; no row and no punch when @Mac is not
        /// the machine registered for @UID (KQUserInfo's Mac, "-" or ":" between its bytes; none registered: any); GetUID, GetGUID (the
        /// members of group @UID), GetAll: the day rows from @WorkDate1 to @WorkDate2; GetID: day row @ID; GetType: the
        /// day row of @UID on @CheckTime's day, an empty plan (Part 0, 正常, 0 hours) made when the day has none.
        /// </summary>
        [Proc("SL_KQDataInfo")]
        static void SL_KQDataInfo(ProcContext c)
        {
            c.CheckUser();
            const string rows = "select w.*, u.CName, u.SZBM, k.WorkerID from KQWorkTimeInfo w join Users u on u.UID = w.UID left join KQUserInfo k on k.UID = w.UID ";
            const string days = "date(w.WorkDate) between date(@WorkDate1) and date(@WorkDate2) order by w.WorkDate, u.CName";
            switch (c.Str("Operation"))
            {
                case "Add":
                    string registered = Mac(c.Scalar("select Mac from KQUserInfo where UID = @UID"));
                    if (registered != "" && registered != Mac(c["Mac"])) { DayRows(c, rows + "where 0"); break; } // not the user's machine: refused
                    if (c.Scalar("select ID from KQWorkTimeInfo where UID = @UID and date(WorkDate) = date(@CheckTime)") != null)
                        c.Exec("insert into KQDataInfo (UID, WorkDate, CheckTime, InorOut, Mac, Description) values (@UID, date(@CheckTime), @CheckTime, @InorOut, @Mac, @Description)");
                    DayRows(c, rows + "where w.UID = @UID and date(w.WorkDate) = date(@CheckTime)"); break;
                case "GetUID": DayRows(c, rows + "where w.UID = @UID and " + days); break;
                case "GetGUID": DayRows(c, rows + "where w.UID in (select MemberUID from GroupMembers where GroupUID = @UID) and " + days); break;
                case "GetAll": DayRows(c, rows + "where " + days); break;
                case "GetID": DayRows(c, rows + "where w.ID = @ID"); break;
                case "GetType":
                    if (c.Scalar("select ID from KQWorkTimeInfo where UID = @UID and date(WorkDate) = date(@CheckTime)") == null)
                        c.Exec("insert into KQWorkTimeInfo (UID, WorkDate, WName, Part, KQType, Whour, PlanHour, OHour, VHour) values (@UID, date(@CheckTime), '', 0, 50, 0, 0, 0, 0)");
                    DayRows(c, rows + "where w.UID = @UID and date(w.WorkDate) = date(@CheckTime)"); break;
                case "GetType7": // 129: the day rows of @UID in @WorkDate1's week (Sunday to Saturday), WWeek the weekday (0 Sunday)
                    DayRows(c, "select w.*, u.CName, cast(strftime('%w', w.WorkDate) as int) as WWeek from KQWorkTimeInfo w join Users u on u.UID = w.UID where w.UID = @UID and " +
                               "date(w.WorkDate) between date(@WorkDate1, '-' || strftime('%w', @WorkDate1) || ' days') and date(@WorkDate1, '+' || (6 - strftime('%w', @WorkDate1)) || ' days') order by w.WorkDate"); break;
                default: throw c.Raise("SL_KQDataInfo: @Operation " + c.Str("Operation"));
            }
        }

        static string Mac(object mac) => (System.Convert.ToString(mac) ?? "").Trim().Replace(':', '-').ToUpperInvariant();

        static void DayRows(ProcContext c, string sql)
        {
            var rs = c.Query(sql);
            int col(string name) => rs.Columns.FindIndex(x => string.Equals(x.Name, name, System.StringComparison.OrdinalIgnoreCase));
            int first = rs.Columns.Count;
            for (int i = 1; i <= 4; i++)
                foreach (var name in new[] { "CheckInTime", "CheckOutTime" })
                    rs.Columns.Add(new Column { Name = name + i, Type = TypeInfo.Of(Tds.DateTimeN, 8) });
            for (int r = 0; r < rs.Rows.Count; r++)
            {
                var day = rs.Rows[r];
                var slots = new object[8];
                var args = new (string, object)[] { ("U", day[col("UID")]), ("D", day[col("WorkDate")]) };
                int part = System.Convert.ToInt32(day[col("Part")] ?? 0L);
                foreach (var p in c.Query("select InorOut, CheckTime from KQDataInfo where UID = @U and date(WorkDate) = date(@D) order by CheckTime", args).Rows)
                {
                    var t = TypeInfo.ToDateTime(p[1]).Value;
                    bool inPunch = System.Convert.ToInt32(p[0]) == 1;
                    int best = -1;
                    for (int i = 0; i < part; i++)
                    {
                        var edge = TypeInfo.ToDateTime(day[col((inPunch ? "StartTime" : "EndTime") + (i + 1))]);
                        var bestEdge = best < 0 ? null : TypeInfo.ToDateTime(day[col((inPunch ? "StartTime" : "EndTime") + (best + 1))]);
                        if (edge != null && (bestEdge == null || System.Math.Abs((t - edge.Value).Ticks) < System.Math.Abs((t - bestEdge.Value).Ticks))) best = i;
                    }
                    if (best < 0) continue;
                    int slot = best * 2 + (inPunch ? 0 : 1);
                    if (!inPunch || slots[slot] == null) slots[slot] = t;
                }
                foreach (var u in c.Query("select InorOut, CheckTime from KQUpdateInfo where UID = @U and date(WorkDate) = date(@D) and InorOut between 11 and 42 and InorOut % 10 in (1, 2) order by ID", args).Rows)
                {
                    int code = System.Convert.ToInt32(u[0]);
                    slots[(code / 10 - 1) * 2 + code % 10 - 1] = TypeInfo.ToDateTime(u[1]);
                }
                var row = new object[rs.Columns.Count];
                System.Array.Copy(day, row, first);
                System.Array.Copy(slots, 0, row, first, 8);
                rs.Rows[r] = row;
            }
            c.Emit(rs);
        }

        /// <summary>
        /// Cls_SL_KQUpdateInfo (003 KQSystem.UpdateInfo; 316 OutInfo.aspx): Add an administrator's entry for @UID on
        /// @WorkDate's day (@ID a day row: its user and day): @InorOut N1/N2 sets period N's check-in/out time to
        /// @CheckTime, 3 the day's hours (@Whour; 022: @PlanHour, @OHour, @Vhour), 70 a going out, with @Description; GetUID: the entries of @UID on
        /// @WorkDate's day, HHMM the time, JiaName what it is.
        /// </summary>
        [Proc("SL_KQUpdateInfo")]
        static void SL_KQUpdateInfo(ProcContext c)
        {
            c.CheckUser();
            if (c.Str("Operation") == "Add")
            {
                c.Exec("insert into KQUpdateInfo (UID, WorkDate, InorOut, CheckTime, Whour, PlanHour, OHour, VHour, Description, Createtime, OperationUid) " +
                       "select ifnull(w.UID, @UID), date(ifnull(w.WorkDate, @WorkDate)), @InorOut, @CheckTime, @Whour, @PlanHour, @OHour, @Vhour, @Description, @Createtime, @OperationUid " +
                       "from (select 1) left join KQWorkTimeInfo w on w.ID = @ID");
                if (c.Long("InorOut") == 3) c.Exec("update KQWorkTimeInfo set Whour = @Whour, PlanHour = @PlanHour, OHour = @OHour, VHour = @Vhour where ID = @ID");
                return;
            }
            c.Select("select ID, UID, WorkDate, InorOut, CheckTime, strftime('%H:%M', CheckTime) as HHMM, case InorOut " + JiaNames + " end as JiaName, " +
                     "Whour, Description from KQUpdateInfo where UID = @UID and date(WorkDate) = date(@WorkDate) order by CheckTime");
        }

        /// <summary>The names of KQUpdateInfo's InorOut values, as the attendance pages (048, 104) list them.</summary>
        const string JiaNames = "when 11 then '第一时段上班' when 12 then '第一时段下班' when 21 then '第二时段上班' when 22 then '第二时段下班' " +
            "when 31 then '第三时段上班' when 32 then '第三时段下班' when 41 then '第四时段上班' when 42 then '第四时段下班' when 3 then '修正当天工作小时' " +
            "when 4 then '加班' when 51 then '调班加班' when 52 then '调班补休' when 70 then '外出' when 200 then '休假（补休）' when 201 then '公假' " +
            "when 202 then '工伤假' when 203 then '事假' when 204 then '有薪病假' when 205 then '长病假' when 220 then '婚嫁' when 221 then '探亲假' " +
            "when 222 then '丧假' when 223 then '产假' when 224 then '计划生育假' when 225 then '佳节假'";

        // ---- Attendance (003's GARRAVEX.KQSystem): leave, business trips, the kinds of leave and work time ----
        const string Overlap = "StartTime <= @EndTime and EndTime >= @StartTime";

        /// <summary>
        /// Cls_SL_KQGetJia (@Category): the kinds (Jia, JiaName) of that category, 200 the kinds of leave (109, 194),
        /// 50 those of a work-time plan (190, 271). Table KQJia, seeded.
        /// </summary>
        [Proc("SL_KQGetJia")]
        static void SL_KQGetJia(ProcContext c) => c.Select("select Jia, JiaName from KQJia where Category = @Category order by Jia");

        /// <summary>
        /// Cls_SL_KQLeaveInfo (003 LeaveInfo; pages 109, 194, 334), @Operation Get: the row @ID, else @UID's rows that
        /// overlap @StartTime..@EndTime; GetPlanNo: the days of leave @PlanNo; GetPlanNoList: @UID's leaves (one row a
        /// PlanNo: Id the PlanNo, the first start, the last end, the hours) that overlap the window; Add: a day (@PlanNo 0
        /// takes the new row's ID as its PlanNo), gives the row; Update: the row @ID; Delete: the row @ID, else plan @PlanNo.
        /// </summary>
        [Proc("SL_KQLeaveInfo")]
        static void SL_KQLeaveInfo(ProcContext c)
        {
            c.CheckUser();
            switch (c.Str("Operation"))
            {
                case "Get":
                    c.Select(c.Long("ID") != 0 ? "select * from KQLeaveInfo where ID = @ID" : "select * from KQLeaveInfo where UID = @UID and " + Overlap + " order by StartTime");
                    break;
                case "GetPlanNo":
                    c.Select("select * from KQLeaveInfo where PlanNo = @PlanNo order by StartTime");
                    break;
                case "GetPlanNoList":
                    c.Select("select PlanNo as Id, PlanNo, max(WName) as WName, max(l.Category) as Category, max(j.JiaName) as JiaName, min(StartTime) as StartTime, " +
                             "max(EndTime) as EndTime, sum(WHour) as WHour from KQLeaveInfo l left join KQJia j on j.Jia = l.Category where l.UID = @UID and " + Overlap + " group by PlanNo order by min(StartTime)");
                    break;
                case "Add":
                    c.Exec("insert into KQLeaveInfo (UID, WName, StartTime, EndTime, WHour, Category, Description, PlanNo) values (@UID, @WName, @StartTime, @EndTime, @WHour, @Category, @Description, @PlanNo)");
                    long id = c.LastId();
                    c.Exec("update KQLeaveInfo set PlanNo = ID where ID = @New and PlanNo = 0", ("New", id));
                    c.Select("select * from KQLeaveInfo where ID = @New", ("New", id));
                    break;
                case "Update":
                    c.Exec("update KQLeaveInfo set UID = @UID, WName = @WName, StartTime = @StartTime, EndTime = @EndTime, WHour = @WHour, Category = @Category, Description = @Description where ID = @ID");
                    c.Select("select * from KQLeaveInfo where ID = @ID");
                    break;
                case "Delete":
                    c.Exec(c.Long("ID") != 0 ? "delete from KQLeaveInfo where ID = @ID" : "delete from KQLeaveInfo where PlanNo = @PlanNo");
                    c.Select("select * from KQLeaveInfo where 0 = 1");
                    break;
                default: throw c.Raise("SL_KQLeaveInfo: unknown @Operation " + c.Str("Operation"));
            }
        }

        /// <summary>
        /// Cls_SL_KQTravelInfo (003 TravelInfo; pages 073, 334), as SL_KQLeaveInfo for table KQTravelInfo (Subject,
        /// RestDays, IsCheck): @Operation Get gives the row @ID, else with @UID 0 and a @PlanNo that trip's days, else @UID's
        /// rows in the window; GetPlanNoList, Add, Update, Delete.
        /// </summary>
        [Proc("SL_KQTravelInfo")]
        static void SL_KQTravelInfo(ProcContext c)
        {
            c.CheckUser();
            switch (c.Str("Operation"))
            {
                case "Get":
                    c.Select(c.Long("ID") != 0 ? "select * from KQTravelInfo where ID = @ID"
                           : c.Long("UID") == 0 && c.Long("PlanNo") != 0 ? "select * from KQTravelInfo where PlanNo = @PlanNo order by StartTime"
                           : "select * from KQTravelInfo where UID = @UID and " + Overlap + " order by StartTime");
                    break;
                case "GetPlanNoList":
                    c.Select("select PlanNo as Id, PlanNo, max(Subject) as Subject, min(StartTime) as StartTime, max(EndTime) as EndTime, sum(Whour) as Whour " +
                             "from KQTravelInfo where UID = @UID and " + Overlap + " group by PlanNo order by min(StartTime)");
                    break;
                case "Add":
                    c.Exec("insert into KQTravelInfo (UID, Subject, PlanNo, StartTime, EndTime, Whour, RestDays, IsCheck) values (@UID, @Subject, @PlanNo, @StartTime, @EndTime, @Whour, @RestDays, @IsCheck)");
                    long id = c.LastId();
                    c.Exec("update KQTravelInfo set PlanNo = ID where ID = @New and PlanNo = 0", ("New", id));
                    c.Select("select * from KQTravelInfo where ID = @New", ("New", id));
                    break;
                case "Update":
                    c.Exec("update KQTravelInfo set UID = @UID, Subject = @Subject, StartTime = @StartTime, EndTime = @EndTime, Whour = @Whour, RestDays = @RestDays, IsCheck = @IsCheck where ID = @ID");
                    c.Select("select * from KQTravelInfo where ID = @ID");
                    break;
                case "Delete":
                    c.Exec(c.Long("ID") != 0 ? "delete from KQTravelInfo where ID = @ID" : "delete from KQTravelInfo where PlanNo = @PlanNo");
                    c.Select("select * from KQTravelInfo where 0 = 1");
                    break;
                default: throw c.Raise("SL_KQTravelInfo: unknown @Operation " + c.Str("Operation"));
            }
        }
    

        /// <summary>
        /// Cls_SL_KQWorkTimeInfo (003 WorkTimeInfo; pages 121, 190, 239, 271, 334): a user's plan of a day (KQWorkTimeInfo,
        /// one row a user and day), by @Operation: Get the row @ID, else @UID's of @WorkDate's day; GetFromTo @UID's days
        /// from @StartTime1 to @EndTime1 (of kind @KQType, 0 any); GetPlanNo the days of plan @PlanNo; GetPlanNoList @UID's
        /// plans with a day in @WorkDate's month (Id the PlanNo, the first and last day); Add the day (replacing that day's
        /// row; @PlanNo 0 takes the new row's ID), gives the row; UpDate the row @ID; Delete the row @ID, else plan @PlanNo.
        /// JiaName names KQType.
        /// </summary>
        [Proc("SL_KQWorkTimeInfo")]
        static void SL_KQWorkTimeInfo(ProcContext c)
        {
            c.CheckUser();
            const string rows = "select w.*, j.JiaName from KQWorkTimeInfo w left join KQJia j on j.Jia = w.KQType ";
            const string fields = "WName = @WName, StartY = @StartY, EndY = @EndY, Part = @Part, StartTime1 = @StartTime1, EndTime1 = @EndTime1, " +
                "StartTime2 = @StartTime2, EndTime2 = @EndTime2, StartTime3 = @StartTime3, EndTime3 = @EndTime3, StartTime4 = @StartTime4, EndTime4 = @EndTime4, " +
                "Whour = @Whour, Description = @Description, KQType = @KQType, WorkDate = date(@WorkDate), PlanHour = @PlanHour, OHour = @OHour, VHour = @VHour, IsCheck = @IsCheck";
            switch (c.Str("Operation"))
            {
                case "Get":
                    c.Select(rows + (c.Long("ID") != 0 ? "where w.ID = @ID" : "where w.UID = @UID and date(w.WorkDate) = date(@WorkDate)"));
                    break;
                case "GetFromTo":
                    c.Select(rows + "where w.UID = @UID and date(w.WorkDate) between date(@StartTime1) and date(@EndTime1) and (@KQType = 0 or w.KQType = @KQType) order by w.WorkDate");
                    break;
                case "GetPlanNo":
                    c.Select(rows + "where w.PlanNo = @PlanNo order by w.WorkDate");
                    break;
                case "GetPlanNoList":
                    c.Select("select w.PlanNo as Id, w.PlanNo, max(w.WName) as WName, max(j.JiaName) as JiaName, min(w.WorkDate) as StartDate, max(w.WorkDate) as EndDate, " +
                             "sum(w.Whour) as Whour from KQWorkTimeInfo w left join KQJia j on j.Jia = w.KQType where w.UID = @UID and " +
                             "strftime('%Y-%m', w.WorkDate) = strftime('%Y-%m', @WorkDate) group by w.PlanNo order by min(w.WorkDate)");
                    break;
                case "Add":
                    c.Exec("delete from KQWorkTimeInfo where UID = @UID and date(WorkDate) = date(@WorkDate)");
                    c.Exec("insert into KQWorkTimeInfo (UID, PlanNo) values (@UID, @PlanNo)");
                    long id = c.LastId();
                    c.Exec("update KQWorkTimeInfo set " + fields + ", PlanNo = case PlanNo when 0 then ID else PlanNo end where ID = @New", ("New", id));
                    c.Select(rows + "where w.ID = @New", ("New", id));
                    break;
                case "UpDate":
                    c.Exec("update KQWorkTimeInfo set " + fields + " where ID = @ID");
                    c.Select(rows + "where w.ID = @ID");
                    break;
                case "Delete":
                    c.Exec(c.Long("ID") != 0 ? "delete from KQWorkTimeInfo where ID = @ID" : "delete from KQWorkTimeInfo where PlanNo = @PlanNo");
                    c.Select(rows + "where 0 = 1");
                    break;
                default: throw c.Raise("SL_KQWorkTimeInfo: unknown @Operation " + c.Str("Operation"));
            }
        }

        /// <summary>
        /// Cls_SL_KQRank (129 WorkTimeInfoImg.aspx): the first row's CName the list's title, then today's earliest
        /// check-ins (KQDataInfo, InorOut 1), one a user: No the place, CName, Tm the time.
        /// </summary>
        [Proc("SL_KQRank")]
        static void SL_KQRank(ProcContext c)
        {
            c.CheckUser();
            c.Select("select 0 as No, '今日签到排行' as CName, '' as Tm union all select * from (select row_number() over (order by min(d.CheckTime)), u.CName, strftime('%H:%M', min(d.CheckTime)) " +
                     "from KQDataInfo d join Users u on u.UID = d.UID where d.InorOut = 1 and date(d.WorkDate) = date('now', 'localtime') group by d.UID order by min(d.CheckTime) limit 10)");
        }

        /// <summary>
        /// Cls_SL_KQWorkTypeInfo (003 WorkTypeInfo; SetWorkTimeInfo.aspx): a user's working hours of a weekday (KQWorkTypeInfo,
        /// one row a user and @WWeek, 0 Sunday), by @Operation: Get the row @ID, else @UID's rows; Add, Update that row.
        /// </summary>
        [Proc("SL_KQWorkTypeInfo")]
        static void SL_KQWorkTypeInfo(ProcContext c)
        {
            c.CheckUser();
            const string fields = "WName = @WName, StartY = @StartY, EndY = @EndY, Part = @Part, StartTime1 = @StartTime1, EndTime1 = @EndTime1, " +
                "StartTime2 = @StartTime2, EndTime2 = @EndTime2, StartTime3 = @StartTime3, EndTime3 = @EndTime3, StartTime4 = @StartTime4, EndTime4 = @EndTime4, " +
                "Whour = @Whour, Description = @Description";
            switch (c.Str("Operation"))
            {
                case "Get": break;
                case "Add":
                    c.Exec("insert into KQWorkTypeInfo (UID, WWeek) values (@UID, @WWeek)");
                    c.Exec("update KQWorkTypeInfo set " + fields + " where ID = @New", ("New", c.LastId()));
                    break;
                case "Update": c.Exec("update KQWorkTypeInfo set " + fields + " where ID = @ID"); break;
                default: throw c.Raise("SL_KQWorkTypeInfo: unknown @Operation " + c.Str("Operation"));
            }
            c.Select("select * from KQWorkTypeInfo where " + (c.Str("Operation") == "Get" && c.Long("ID") != 0 ? "ID = @ID" : "UID = @UID") + " order by WWeek");
        }
    }
}
