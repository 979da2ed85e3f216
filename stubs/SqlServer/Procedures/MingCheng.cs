// Stands in for SQL Server: the procedure of the public site's name registrations (database MingCheng), which
// 093's CheckName.aspx and 096's ActionPage.aspx (ZMhuodong, the event signup) call directly.
namespace SqlServerStandIn
{
    static class MingCheng
    {
        /// <summary>
        /// MingChengInfo: @Action GET the registration of name @MingCheng (none: the name is free), ADD a registration
        /// (name, person, description, age, sex, job, education, province, address, post code, phone, mail, the sender's IP).
        /// </summary>
        [Proc("MingChengInfo")]
        static void MingChengInfo(ProcContext c)
        {
            if (c.Str("Action") == "ADD")
                c.Count(c.Exec("insert into MingChengInfo (MingCheng, XingMing, ShuoMing, NianLing, XingBie, ZhiYe, WenHuaChengDu, SuoZaiShengFen, LianXiDiZhi, YouZhengBianMa, LianXiDianHua, DianZiYouXiang, TiJiaoIP) " +
                               "values (@MingCheng, @XingMing, @ShuoMing, @NianLing, @XingBie, @ZhiYe, @WenHuaChengDu, @SuoZaiShengFen, @LianXiDiZhi, @YouZhengBianMa, @LianXiDianHua, @DianZiYouXiang, @TiJiaoIP)"));
            else
                c.Select("select * from MingChengInfo where MingCheng = @MingCheng");
        }
    }
}
