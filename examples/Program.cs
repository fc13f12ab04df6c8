using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

namespace Examples
{
    /// <summary>Runs one part's example: Examples.exe &lt;Part&gt; [args]. Each part's example is a class
    /// of this namespace named after the part, with a static Run(string[] args).</summary>
    internal static class Program
    {
        [STAThread]
        private static int Main(string[] args)
        {
            var parts = typeof(Program).Assembly.GetTypes()
                .Where(t => t.Namespace == "Examples" && t.GetMethod("Run", BindingFlags.Public | BindingFlags.Static) != null)
                .ToDictionary(t => t.Name, StringComparer.OrdinalIgnoreCase);
            if (args.Length == 0 || !parts.ContainsKey(args[0]))
            {
                Console.WriteLine("usage: Examples.exe <Part> [args]; parts: " + string.Join(", ", parts.Keys.OrderBy(k => k)));
                return 1;
            }
            Application.EnableVisualStyles();
            parts[args[0]].GetMethod("Run").Invoke(null, new object[] { args.Skip(1).ToArray() });
            return 0;
        }
    }
}
