using GARRAVEX.ICO;
using NUnit.Framework;

namespace Chat.Tests
{
    /// <summary>
    /// The icon of each catalogue tree node (GetCreat.GetSufImgPath, called by the tree and list
    /// pages with the node's Suffix, Mode, Kind and GDBH).
    /// </summary>
    [TestFixture]
    public class TreeIconTests
    {
        private const string Dir = "/app/Resources/images/Suffix/";

        [SetUp]
        public void Begin()
        {
            WebRequest.Begin("tree.aspx", "");
        }

        [TearDown]
        public void End()
        {
            WebRequest.End();
        }

        [Test]
        public void GetSufImgPath_ArchiveModesPickArchiveIcons_KindAndLibraryOverride()
        {
            GetCreat icons = new GetCreat();
            Assert.AreEqual(Dir + "Archiveopen16.Gif", icons.GetSufImgPath("#OrgCategory", 50, 0, 0, "", "16", true));
            Assert.AreEqual(Dir + "Archiveclose32.Gif", icons.GetSufImgPath("#OrgCategory", 51, 0, 0, "", "32", false));
            Assert.AreEqual(Dir + "BigCatalogclose16.Gif", icons.GetSufImgPath("#OrgCategory", 60, 0, 0, "", "16", false));
            Assert.AreEqual(Dir + "subArchive16.Gif", icons.GetSufImgPath("#Archive", 51, 0, 0, "", "16", true));
            Assert.AreEqual(Dir + "subArchiveopen16.Gif", icons.GetSufImgPath("#Archive", 50, 0, 0, "", "16", true));

            Assert.AreEqual(Dir + "danwei16.Gif", icons.GetSufImgPath("#OrgCategory", 50, 0, 2, "", "16", true));
            Assert.AreEqual(Dir + "folderclose16.Gif", icons.GetSufImgPath("#Folder", 0, 0, 2, "", "16", false));
            Assert.AreEqual(Dir + "organization16.Gif", icons.GetSufImgPath("#OrgCategory", 50, 0, 2, "mireMexOrg", "16", true));
            Assert.AreEqual(Dir + "Recyclebin_f16.Gif", icons.GetSufImgPath("#RecycleBin", 0, 3, 0, "", "16", false));
        }
    }
}
