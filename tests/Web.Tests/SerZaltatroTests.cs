using System;
using System.Data;
using System.Linq;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 302 SerZaltatro.asmx, the desktop tools' web service, called through BraneRa's client proxy as they call it
    /// (BraneRa's data classes: RequestCls; 372's upload: upDataFile in chunks).
    /// </summary>
    [TestFixture]
    public class SerZaltatroTests
    {
        const string Sv = "127.0.0.1,1433", Db = "quatatix";

        static BraneRa.SerZaltatro.SerZaltatro Proxy() { return new BraneRa.SerZaltatro.SerZaltatro { Url = Site.Root + "/SerZaltatro.asmx" }; }

        static long Entry(string subject)
        {
            long folder = Convert.ToInt64(Data.AddCategory(0, "远程" + Guid.NewGuid().ToString("N"), "").Rows[0]["ID"]);
            return Data.AddFile(folder, subject);
        }

        /// <summary>Sends the file as 372's rsToBin does: chunks numbered on from the service's answer, the last 32766.</summary>
        static short Send(long entry, byte[] file, string password)
        {
            var proxy = Proxy();
            short isb = 0;
            for (int at = 0; ; )
            {
                int size = file.Length - at <= 8192 ? file.Length - at : 8192;
                isb = size == file.Length - at ? (short)32766 : (short)(isb + 1);
                byte[] buf = file.Skip(at).Take(size).ToArray();
                at += size;
                isb = proxy.upDataFile(Sv, Db, Data.Admin, password, (int)entry, 0, "Files", 77, "", ".bin|" + isb + "|" + file.Length, buf);
                if (isb == 0 || isb == 32767) return isb;
            }
        }

        [Test]
        public void AProcedureCalledThroughRequestClsGivesItsRows()
        {
            long entry = Entry("远程文件");
            DataSet rows = Proxy().RequestCls(Sv, Db, "getcatalog", new[] { Data.Admin.ToString(), Data.Hash("admin"), entry.ToString() }, 0);
            Assert.AreEqual("远程文件", rows.Tables[0].Rows[0]["Subject"]);
        }

        [Test]
        public void AProcedureOutsideTheMapCalledWithoutTheUsersLoginIsRefused()
        {
            Assert.IsNull(Proxy().RequestCls(Sv, Db, "GetQuatatix_Sys", null, 0));
        }

        [Test]
        public void AFileSentInChunksThroughUpDataFileIsReadBack()
        {
            long entry = Entry("上传");
            byte[] file = Enumerable.Range(0, 20000).Select(i => (byte)(i * 7)).ToArray();
            Assert.AreEqual(32767, Send(entry, file, Data.Hash("admin")));
            DataSet back = Proxy().RequestCls(Sv, Db, "getfilecontent", new[] { Data.Admin.ToString(), Data.Hash("admin"), entry.ToString(), "Files", "0" }, 0);
            CollectionAssert.AreEqual(file, (byte[])back.Tables[0].Rows[0]["ConTent"]);
        }

        [Test]
        public void AWrongPasswordStopsTheUploadAtItsFirstChunk()
        {
            Assert.AreEqual(0, Send(Entry("上传"), new byte[20000], Data.Hash("wrong")));
        }
    }
}
