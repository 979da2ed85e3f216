using System.Text.RegularExpressions;
using System.Web;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>110 Control/HtmlEditor/MediaEditor.aspx?CID=&amp;TAB=, the older HTML editor: its body frame (114) and the signature upload (216).</summary>
    [TestFixture]
    public class MediaEditorTests
    {
        [Test]
        public void ItsBodyFrameShowsTheEntryOnTheServerAndDatabaseGiven()
        {
            var site = new Site();
            site.LoginAsAdmin();
            long cid = Data.AddFile(0, "网页");
            HtmlFileTests.Save(site, cid, "<p>媒体</p>");
            string page = Site.Text(site.Get("/Control/HtmlEditor/MediaEditor.aspx?CID=" + cid + "&TAB=&DB=quatatix"));
            StringAssert.Contains("<a href=\"UploadImg.aspx\" target=\"UploadFrame\"", page);
            string src = HttpUtility.HtmlDecode(Regex.Match(page, "name=\"EditFrame\"[^>]*src=\"([^\"]+)\"", RegexOptions.Singleline).Groups[1].Value);
            StringAssert.StartsWith("MediaEditor/blankpage.aspx?CID=" + cid + "&TAB=&SV=127.0.0.1%2c1433&DB=quatatix&", src);
            StringAssert.Contains("><p>媒体</p></body>", Site.Text(site.Get("/Control/HtmlEditor/" + src)));
        }
    }
}
