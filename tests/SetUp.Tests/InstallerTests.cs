using System;
using System.Diagnostics;
using System.IO;
using System.Text;
using NUnit.Framework;
using ZaltaTro;

namespace SetUp.Tests
{
    /// <summary>
    /// The setup's installer run by its host (stubs/InstallUtil, as installutil with the setup
    /// package's parameters) against a site folder and a home made for the run; the INI it writes is
    /// read as the site reads its SysInitVal.ini (ZaltaTro's ClToMod.sGetINI).
    /// </summary>
    [TestFixture]
    public class InstallerTests
    {
        string root, site;

        [OneTimeSetUp]
        public void Install()
        {
            root = Path.Combine(Path.GetTempPath(), "setup" + DateTime.Now.ToString("HHmmssfff"));
            site = Path.Combine(root, "site") + "/";
            Directory.CreateDirectory(site);
            Directory.CreateDirectory(Path.Combine(root, "Desktop"));
            var dir = TestContext.CurrentContext.TestDirectory;
            var run = new ProcessStartInfo("mono", "InstallUtil.exe \"/LogicDir=" + site + "\" /VitualDir=3Hmisweb " +
                "/SV_NAME=127.0.0.1,1433 /DB_NAME=quatatix /ROLE_NAME=sa /ROLE_PSW=secret /SYSNAME=办公自动化系统 /ver=NETWEB SetUp.dll")
            { WorkingDirectory = dir, UseShellExecute = false, RedirectStandardError = true };
            run.EnvironmentVariables["HOME"] = root;
            using (var p = Process.Start(run))
            {
                TestContext.Progress.WriteLine(p.StandardError.ReadToEnd());
                p.WaitForExit();
            }
        }

        [OneTimeTearDown]
        public void Drop() => Directory.Delete(root, true);

        [Test]
        public void WritesTheIniTheSiteReads()
        {
            var ini = site + "SysInitVal.ini";
            foreach (var section in new[] { "login", "login_AnyOne", "SMS" })
            {
                Assert.AreEqual("127.0.0.1,1433", ClToMod.sGetINI(ini, section, "ServerName", ""));
                Assert.AreEqual("quatatix", ClToMod.sGetINI(ini, section, "DataBaseName", ""));
                Assert.AreEqual("sa", ClToMod.sGetINI(ini, section, "RoleName", ""));
                Assert.AreEqual("secret", ClToMod.sGetINI(ini, section, "RolePassword", ""));
            }
            Assert.AreEqual("办公自动化系统", ClToMod.sGetINI(ini, "login", "SysTitle", ""));
            Assert.AreEqual("NETWEB", ClToMod.sGetINI(ini, "ver", "ProjectsName", ""));
        }

        [Test]
        public void WritesThePermissionBatchForTheSiteFolders()
        {
            var lines = File.ReadAllLines(site + "MisRight.bat", Encoding.GetEncoding("GB2312"));
            Assert.AreEqual("cscript.exe XCACLS.vbs \"" + site + "FileTemp\" /E /g Everyone:M /F /S /T", lines[0]);
            StringAssert.Contains("Default Web Site/3Hmisweb", lines[lines.Length - 1]);
        }
    }
}
