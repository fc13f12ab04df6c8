using System;
using System.Collections;
using System.Configuration.Install;
using System.IO;
using System.Linq;
using System.Reflection;

namespace Examples
{
    /// <summary>Examples.exe Installers [/u] [/Args=value] &lt;assembly&gt;: InstallUtil's part for the
    /// installer assemblies (installersample, GrantPrivilegeInstall, NGenCustInstaller, MivibexLicense):
    /// creates each [RunInstaller(true)] class with an InstallContext of the /Key=value switches and calls
    /// Install, or Uninstall for /u. Mono's own installutil sets no Context and calls Install for /u.</summary>
    public static class Installers
    {
        public static void Run(string[] args)
        {
            bool uninstall = args.Any(a => a.Equals("/u", StringComparison.OrdinalIgnoreCase));
            string name = args.Last(a => !a.StartsWith("/") || File.Exists(a));
            Assembly asm = File.Exists(name) ? Assembly.LoadFrom(name) : Assembly.Load(name);
            // Windows' InstallContext drops the leading '/' or '-' of a switch; Mono's keeps it.
            string[] switches = args.Where(a => a.StartsWith("/") && a.Contains("=")).Select(a => a.Substring(1)).ToArray();
            foreach (Type type in asm.GetTypes().Where(t => typeof(Installer).IsAssignableFrom(t)
                && t.GetCustomAttributes(typeof(System.ComponentModel.RunInstallerAttribute), false).Cast<System.ComponentModel.RunInstallerAttribute>().Any(r => r.RunInstaller)))
            {
                var installer = (Installer)Activator.CreateInstance(type);
                installer.Context = new InstallContext(null, switches);
                // Mono's InstallContext lowercases the values too; Windows' keeps them (paths, here).
                foreach (string s in switches) installer.Context.Parameters[s.Remove(s.IndexOf('='))] = s.Substring(s.IndexOf('=') + 1);
                try
                {
                    if (uninstall) installer.Uninstall(null); else installer.Install(new Hashtable());
                    Console.WriteLine(type.FullName + (uninstall ? ": Uninstall" : ": Install") + " completed");
                }
                catch (Exception ex)
                {
                    Console.WriteLine(type.FullName + ": " + ex.GetType().Name + ": " + ex.Message);
                }
            }
        }
    }
}
