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
                    c.Select("select PlanNo as Id, PlanNo, max(WName) as WName, max(Category) as Category, (select JiaName from KQJia where Jia = max(l.Category)) as JiaName, " +
                             "min(StartTime) as StartTime, max(EndTime) as EndTime, sum(WHour) as WHour from KQLeaveInfo l where UID = @UID and " + Overlap + " group by PlanNo order by min(StartTime)");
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
    }
}
