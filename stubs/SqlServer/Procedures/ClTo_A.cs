// Stands in for SQL Server: the stored procedures that ZaltaTro's module ClTo_A calls (adding users).
namespace SqlServerStandIn
{
    static class ClTo_A
    {
        /// <summary>
        /// Cls_AddUser: adds a user, or a group when @UidMode is an organisation or group (not 0, the
        /// plain user, nor -2, the temporary user); gives the new row (Uid, CName ...). A login name
        /// that is taken is an error.
        /// </summary>
        [Proc("AddUser")]
        static void AddUser(ProcContext c)
        {
            c.CheckUser();
            if (c.Scalar("select count(*) from Users where Name = @Name") is long n && n > 0) throw c.Raise("用户名已存在: " + c.Str("Name"));
            long mode = c.Long("UidMode");
            c.Exec("insert into Users (Name, CName, Pslwd, UidMode, IsMember, Address, Zip, Tel, MailBox, Email, Description, Pw) " +
                   "values (@Name, @CName, ifnull(@UserPslwd, ''), @Mode, @IsMember, @Address, @Zip, @Tel, @MailBox, @Email, @Description, @Pw)",
                   ("Mode", mode), ("IsMember", mode == 0 || mode == -2 ? 0 : 1), ("Pw", c.Long("Pw")));
            c.Select("select " + ClTo_G.UserColumns + " from Users where UID = @New", ("New", c.LastId()));
        }
    }
}
