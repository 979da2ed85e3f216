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
    }
}
