using System;
using System.Data;
using System.Linq;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;
using NUnit.Framework;

namespace Web.Tests
{
    /// <summary>
    /// 162 SerPm.asmx, the web service's other copy: upDataFile in chunks, called as a SOAP client (a web reference's
    /// proxy) calls it; read back through 302's getfilecontent.
    /// </summary>
    [TestFixture]
    public class SerPmTests
    {
        const string Ns = "http://www.webservice-host.example/", Sv = "127.0.0.1,1433", Db = "quatatix";

        [WebServiceBinding(Name = "SerPmSoap", Namespace = Ns)]
        public class SerPm : SoapHttpClientProtocol
        {
            public SerPm() { Url = Web.Tests.Site.Root + "/SerPm.asmx"; }

            [SoapDocumentMethod(Ns + "upDataFile", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
            public short upDataFile(string SV, string DB, int Uid, string Psw, int ID, short Sequence, string TableName, short Batch, string Temp, string Suffix, [XmlElement(DataType = "base64Binary")] byte[] buf)
            {
                return (short)Invoke("upDataFile", new object[] { SV, DB, Uid, Psw, ID, Sequence, TableName, Batch, Temp, Suffix, buf })[0];
            }

            [SoapDocumentMethod(Ns + "RequestCls", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
            public DataSet RequestCls(string SV, string DB, string SPName, string[] sValue, short sta) { return (DataSet)Invoke("RequestCls", new object[] { SV, DB, SPName, sValue, sta })[0]; }

            [SoapDocumentMethod(Ns + "CurNetStr", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
            public string CurNetStr() { return (string)Invoke("CurNetStr", new object[0])[0]; }

            [SoapDocumentMethod(Ns + "GetSysIni", RequestNamespace = Ns, ResponseNamespace = Ns, Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
            public string GetSysIni(string lpName, string keyName) { return (string)Invoke("GetSysIni", new object[] { lpName, keyName })[0]; }
        }

        [Test]
        public void AFileWithoutAnExtensionSentInChunksIsKeptWhole()
        {
            long folder = Convert.ToInt64(Data.AddCategory(0, "远程" + Guid.NewGuid().ToString("N"), "").Rows[0]["ID"]);
            long entry = Data.AddFile(folder, "无扩展名");
            byte[] file = Enumerable.Range(0, 20000).Select(i => (byte)(i * 5)).ToArray();
            short isb = 0;
            for (int at = 0; ; )
            {
                int size = Math.Min(8192, file.Length - at);
                isb = size == file.Length - at ? (short)32766 : (short)(isb + 1);
                byte[] buf = file.Skip(at).Take(size).ToArray();
                at += size;
                isb = new SerPm().upDataFile(Sv, Db, Data.Admin, Data.Hash("admin"), (int)entry, 0, "Files", 78, "", "|" + isb + "|" + file.Length, buf);
                if (isb == 0 || isb == 32767) break;
            }
            Assert.AreEqual(32767, isb);
            DataSet back = new BraneRa.SerZaltatro.SerZaltatro { Url = Site.Root + "/SerZaltatro.asmx" }.RequestCls(Sv, Db, "getfilecontent", new[] { Data.Admin.ToString(), Data.Hash("admin"), entry.ToString(), "Files", "0" }, 0);
            CollectionAssert.AreEqual(file, (byte[])back.Tables[0].Rows[0]["ConTent"]);
        }

        [Test]
        public void AProcedureOutsideTheMapCalledWithoutTheUsersLoginIsRefused()
        {
            Assert.IsNull(new SerPm().RequestCls(Sv, Db, "GetQuatatix_Sys", null, 0));
        }

        [Test]
        public void TheServiceNamesTheServerAndDatabaseButNoRoleLogin()
        {
            Assert.AreEqual(Sv + "|" + Db + "|||", new SerPm().CurNetStr());
            Assert.AreEqual("", new SerPm().GetSysIni("login", "RolePassword"));
        }
    }
}
