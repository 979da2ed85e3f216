using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>138 QKSystem/ViewGroup.aspx?XUID= (017's 考勤信息 of a group, the 返回 of 334 and 121): a group's members, each leading to 218's ViewPerson.</summary>
    [TestFixture]
    public class ViewGroupTests
    {
        [Test]
        public void AGroupsMembersAreListed()
        {
            int a = Data.Register("pw", out string nameA), b = Data.Register("pw", out string nameB);
            string groupName = "组" + nameA;
            int group = Data.AddGroup(groupName, a, b);
            var site = new Site();
            site.LoginAsAdmin();
            string page = Site.Text(site.Get("/QKSystem/ViewGroup.aspx?XUID=" + group));
            StringAssert.Contains("<span id=\"UserCName\">" + groupName + "</span>", page);
            StringAssert.Contains("<a href=\"ViewPerson.aspx?XUID=" + a + "\">用户" + nameA + "</a>", page);
            StringAssert.Contains("<a href=\"ViewPerson.aspx?XUID=" + b + "\">用户" + nameB + "</a>", page);
        }
    }
}
