/*
 * Runs as a custom setup action for a web application. After installation it sets the ASP.NET
 * state service to start automatically and copies setup parameters from Context.Parameters into
 * the sections of SysInitVal.ini in the install folder. It then writes MisRight.bat there and
 * launches it: the batch grants folder permissions, configures and starts the state service, and
 * on newer Windows migrates the IIS configuration. Last, it places a desktop .url shortcut to the
 * local site. The other install, uninstall and rollback overrides only call the base class.
 */
using System;
using System.IO;
using System.Configuration.Install;
using System.Diagnostics;
using System.Text;
using System.Runtime.InteropServices;
using System.ComponentModel;

namespace SetUp
{
    /// <summary>
    /// RunInstaller(true) lets installer tools such as InstallUtil or setup custom actions find and
    /// run this class.
    /// </summary>
    [RunInstaller(true)]
    public class Installer : System.Configuration.Install.Installer
    {
        [DllImport("kernel32", EntryPoint = "GetPrivateProfileStringA")]
        //该API函数将返回指定application section 的key值的数据系统根据安装目录读取初始化配置文件SysInitVal.ini  
        private static extern int GetPrivateProfileString(string lpApplicationName, string lpKeyName, string lpDefault, string lpReturnedString, int nSize, string lpFileName);

        /// <summary>
        /// The ANSI entry point writes key=value under [section] in the ini file and creates the
        /// file or section if it is missing.
        /// </summary>
        [DllImport("kernel32", EntryPoint = "WritePrivateProfileStringA")]
        //The WritePrivateProfileString function  
        private static extern int WritePrivateProfileStringw(string lpApplicationName, string lpKeyName, string lpString, string lpFileName);

        //The Container class encapsulates zero or more component objects.  
        private System.ComponentModel.Container components = null;

        //构造函数，在构造函数里调用InitializeComponent函数，对组件进行初始化  
        public Installer()
        {
            InitializeComponent();
        }

        protected override void OnAfterInstall(System.Collections.IDictionary savedState)
        {
            //设置ASP.NET状态服务(aspnet_state)为自动启动  
            SetWindowsServiceStartType("aspnet_state", 2);

            //读取安装参数  
            string LogicDir = Context.Parameters["LogicDir"];
            // VitualDir is the virtual directory name, used later in the APPCMD path and the
            // shortcut URL.
            string VitualDir = Context.Parameters["VitualDir"];
            // The name is joined by plain concatenation, so LogicDir must end with a path
            // separator or the ini lands beside the folder rather than inside it.
            string Initpath = LogicDir + "SysInitVal.ini";

            //写入连接到的服务器名称  
            string ServerName = Context.Parameters["SV_NAME"];
            // Connection values are written the same way to all three sections: login,
            // login_AnyOne and SMS.
            WritePrivateProfileStringw("login", "ServerName", ServerName, Initpath);
            WritePrivateProfileStringw("login_AnyOne", "ServerName", ServerName, Initpath);
            WritePrivateProfileStringw("SMS", "ServerName", ServerName, Initpath);

            //写入要连接的数据库名称  
            string DataBaseName = Context.Parameters["DB_NAME"];
            WritePrivateProfileStringw("login", "DataBaseName", DataBaseName, Initpath);
            WritePrivateProfileStringw("login_AnyOne", "DataBaseName", DataBaseName, Initpath);
            WritePrivateProfileStringw("SMS", "DataBaseName", DataBaseName, Initpath);

            //数据库登录帐号  
            string RoleName = Context.Parameters["ROLE_NAME"];
            WritePrivateProfileStringw("login", "RoleName", RoleName, Initpath);
            WritePrivateProfileStringw("login_AnyOne", "RoleName", RoleName, Initpath);
            WritePrivateProfileStringw("SMS", "RoleName", RoleName, Initpath);

            //数据库登录帐号口令  
            string RolePassword = Context.Parameters["ROLE_PSW"];
            WritePrivateProfileStringw("login", "RolePassword", RolePassword, Initpath);
            WritePrivateProfileStringw("login_AnyOne", "RolePassword", RolePassword, Initpath);
            WritePrivateProfileStringw("SMS", "RolePassword", RolePassword, Initpath);

            //医院名称  
            string SysTitle = Context.Parameters["SYSNAME"];
            WritePrivateProfileStringw("login", "SysTitle", SysTitle, Initpath);

            //项目名称  
            string tempProjectsName = Context.Parameters["ver"];
            WritePrivateProfileStringw("ver", "ProjectsName", tempProjectsName, Initpath);


            // Passing false overwrites any earlier MisRight.bat. GB2312 writes non-ASCII
            // characters in LogicDir in that code page for cmd to read.
            StreamWriter streamWriter = new StreamWriter(Path.Combine(LogicDir, "MisRight.bat"), false, System.Text.Encoding.GetEncoding("GB2312"));
            // Each of these lines gives Everyone modify rights on an application folder, recursing
            // through subfolders and files.
            streamWriter.WriteLine("cscript.exe XCACLS.vbs \"" + LogicDir + "FileTemp\" /E /g Everyone:M /F /S /T");
            streamWriter.WriteLine("cscript.exe XCACLS.vbs \"" + LogicDir + "ErrLog\" /E /g Everyone:M /F /S /T");
            streamWriter.WriteLine("cscript.exe XCACLS.vbs \"" + LogicDir + "MailXML\" /E /g Everyone:M /F /S /T");
            streamWriter.WriteLine("cscript.exe XCACLS.vbs \"" + LogicDir + "Resources/Images\\Suffix\" /E /g Everyone:M /F /S /T");
            // Everyone gets read-only rights on the IIS system folder.
            streamWriter.WriteLine("cscript.exe XCACLS.vbs %systemroot%\\system32\\inetsrv /E /g Everyone:R /F /S /T");

            // The batch repeats the auto-start setting and then starts the service, which
            // SetWindowsServiceStartType does not do.
            streamWriter.WriteLine("sc config aspnet_state start= auto");
            streamWriter.WriteLine("net start aspnet_state");

        // Major version 6 or later means Vista or Server 2008 and newer, where APPCMD is
        // available.
        if (System.Environment.OSVersion.Version.Major >= 6)//判断操作系统版本(Vista)  
            {

                // The command migrates the application's settings under "Default Web
                // Site/VitualDir".
                streamWriter.WriteLine("%systemroot%\\system32\\inetsrv\\APPCMD.EXE migrate config \"Default Web Site/" + VitualDir + "\"");
            }
            // Flush and close before launching, so the batch is complete on disk when cmd reads
            // it.
            streamWriter.Flush();
            streamWriter.Close();
            //自动运行修改权限及iis所需文件,从安装目录中得到。bat  
            Process p = new Process();//声明进程实例  
            // Process.Start returns without waiting, so installation continues while the batch
            // runs.
            p = Process.Start(Path.Combine(LogicDir, "MisRight.bat"));

            //创建桌面快捷方式-默认网络版  
            StreamWriter shortcut = new FileInfo(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "3Hmisweb.url")).CreateText();
            shortcut.WriteLine("[InternetShortcut]");
            shortcut.WriteLine("URL=http://localhost/" + VitualDir);
            shortcut.Flush();
            shortcut.Close();

            // The base call raises the AfterInstall event for any subscribers.
            base.OnAfterInstall(savedState);
        }

        //设置首次安装服务的启动类型  
        public bool SetWindowsServiceStartType(string sServiceName, int iStartType)
        {
            // Any exception while starting cmd makes the method return false.
            try
            {
                ProcessStartInfo proStartInfo = new ProcessStartInfo();
                proStartInfo.FileName = "cmd.exe";
                proStartInfo.CreateNoWindow = false;
                proStartInfo.WindowStyle = ProcessWindowStyle.Hidden;
                //参数： 0 -> Boot   1 -> System   2 -> Auto   3 -> Demand   4 -> Disabled  
                string sStartType = "boot";//默认启动类型  
                // For example, 2 becomes "auto". 0 and any value outside 1 to 4 keep the default
                // "boot".
                switch (iStartType)
                {
                    case 1:
                        sStartType = "system";
                        break;
                    case 2:
                        sStartType = "auto";
                        break;
                    case 3:
                        sStartType = "demand";
                        break;
                    case 4:
                        sStartType = "disabled";
                        break;
                }
                // sc requires the space after "start=". This builds "/c sc config aspnet_state
                // start= auto".
                proStartInfo.Arguments = "/c sc config " + sServiceName + " start= " + sStartType;
                // true means only that cmd was started; the process is not awaited and sc's result
                // is not checked.
                System.Diagnostics.Process.Start(proStartInfo);
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// The base class runs any nested installers and records state in stateSaver.
        /// </summary>
        public override void Install(System.Collections.IDictionary stateSaver)
        {
            base.Install(stateSaver);
        }

        protected override void OnBeforeInstall(System.Collections.IDictionary savedState)
        {
            base.OnBeforeInstall(savedState);
        }
        public override void Uninstall(System.Collections.IDictionary savedState)
        {
            base.Uninstall(savedState);
        }
        public override void Rollback(System.Collections.IDictionary savedState)
        {
            base.Rollback(savedState);
        }
        protected override void Dispose(bool disposing)
        {
            //不用修改这个函数，用它来释放你所定义的资源  
            if (disposing)
            {
                // components is created in InitializeComponent, and the check covers a Dispose
                // call made before that runs.
                if (components != null)
                {
                    components.Dispose();
                }
            }
            //进行最后的清理工作  
            base.Dispose(disposing);
        }

        //初始化组件  
        private void InitializeComponent()
        {
            //  
            // Installer  
            //  
            this.components = new System.ComponentModel.Container();
        }
    }
}
