using System;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 302 UpLoadFile.asmx: AddFile makes an entry in a folder, which the archive browser (131) then lists. Called as a
    /// SOAP client (a web reference's proxy) calls it.
    /// </summary>
    [TestFixture]
    public class UpLoadFileTests
    {
        [XmlType(Namespace = "UpLoadClass")]
        public class TempCat { public long Id; public short Batch; public string Suffix; public string Temp; }

        [WebServiceBinding(Name = "UpLoadFileSoap", Namespace = "UpLoadClass")]
        public class UpLoadFile : SoapHttpClientProtocol
        {
            public UpLoadFile() { Url = Web.Tests.Site.Root + "/UpLoadFile.asmx"; }

            [SoapDocumentMethod("UpLoadClass/AddFile", RequestNamespace = "UpLoadClass", ResponseNamespace = "UpLoadClass", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
            public TempCat AddFile(long toFolderId, string Path, int UserId, string UserPsw)
            {
                return (TempCat)Invoke("AddFile", new object[] { toFolderId, Path, UserId, UserPsw })[0];
            }
        }

        [Test]
        public void AddFileMakesAnEntryThatTheFolderListShows()
        {
            long folder = Convert.ToInt64(Data.AddCategory(0, "上传" + Guid.NewGuid().ToString("N"), "").Rows[0]["ID"]);
            TempCat made = new UpLoadFile().AddFile(folder, "会议纪要.txt", Data.Admin, Data.Hash("admin"));
            Assert.AreEqual(".txt", made.Suffix);
            var site = new Site();
            site.LoginAsAdmin();
            StringAssert.Contains("{\"ID\":" + made.Id, site.Ajax("File_FileList_FileList,Web", "openCatlog", "[" + folder + ",\"Subject desc\"]"));
            StringAssert.Contains("\"Subject\":\"会议纪要\"", site.Ajax("File_FileList_FileList,Web", "GetCatlog", "[\"" + made.Id + "\",[\"Subject\"]]"));
        }
    }
}
