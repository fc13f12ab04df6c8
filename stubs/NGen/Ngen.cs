// NGen: a plain stand-in for ngen.exe, the .NET Framework's native image generator, which 027 NGenCustInstaller
// runs from the runtime's folder (GetCORSystemDirectory, stubs/NativeDlls/mscoree.c, the folder this file is
// built into beside libmscoree.so). It takes the assemblies named on its command line and precompiles each with
// Mono's ahead-of-time compiler (`mono --aot`, which writes <assembly>.so beside it), printing what it did.
using System;
using System.Diagnostics;

namespace NGen
{
    public static class Ngen
    {
        public static int Main(string[] args)
        {
            if (args.Length == 0)
            {
                Console.WriteLine("ngen: no assembly specified");
                return 1;
            }
            int status = 0;
            foreach (string assembly in args)
            {
                Console.WriteLine("ngen: compiling " + assembly);
                var info = new ProcessStartInfo("mono", "--aot \"" + assembly + "\"") { UseShellExecute = false };
                using (Process p = Process.Start(info))
                {
                    p.WaitForExit();
                    Console.WriteLine(p.ExitCode == 0 ? "ngen: installed " + assembly + ".so" : "ngen: failed to compile " + assembly);
                    if (p.ExitCode != 0) status = p.ExitCode;
                }
            }
            return status;
        }
    }
}
