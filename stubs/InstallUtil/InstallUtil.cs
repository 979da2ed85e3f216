// Stand-in for the installer host, Windows' installutil (or the setup package that runs a custom
// action): `InstallUtil.exe /Name=value ... Assembly.dll` installs the assembly's installers
// ([RunInstaller(true)]) with the /Name=value pairs in their Context.Parameters, as 117_SetUp's
// Installer reads them. Mono's installutil hands its installers no context (their Context stays
// null) and Mono's InstallContext reads no command line, so the pairs are put in here. As installutil
// does: OnBeforeInstall, Install, OnAfterInstall, then Commit; on an error Rollback and exit code 1.
using System;
using System.Collections;
using System.Configuration.Install;
using System.IO;
using System.Linq;
using System.Reflection;

static class InstallUtil
{
    static void Call(Installer installer, string name, IDictionary state) =>
        typeof(Installer).GetMethod(name, BindingFlags.Instance | BindingFlags.NonPublic)
            .Invoke(installer, new object[] { state });

    static int Main(string[] args)
    {
        var context = new InstallContext();
        foreach (var arg in args.Where(a => a.StartsWith("/") && a.Contains("=")))
        {
            int eq = arg.IndexOf('=');
            context.Parameters[arg.Substring(1, eq - 1)] = arg.Substring(eq + 1);
        }
        var assembly = Assembly.LoadFrom(Path.GetFullPath(args.Last()));
        foreach (var type in assembly.GetTypes().Where(t => t.IsSubclassOf(typeof(Installer)) &&
                 t.GetCustomAttributes(typeof(System.ComponentModel.RunInstallerAttribute), false)
                  .Cast<System.ComponentModel.RunInstallerAttribute>().Any(a => a.RunInstaller)))
        {
            var installer = (Installer)Activator.CreateInstance(type);
            installer.Context = context;
            var state = new Hashtable();
            try
            {
                Call(installer, "OnBeforeInstall", state);
                installer.Install(state);
                Call(installer, "OnAfterInstall", state);
                installer.Commit(state);
                Console.WriteLine("Installed: " + type.FullName);
            }
            catch (Exception e)
            {
                Console.Error.WriteLine("Install of " + type.FullName + " failed: " + (e.InnerException ?? e).Message);
                installer.Rollback(state);
                return 1;
            }
        }
        return 0;
    }
}
