using System.Collections.Generic;
using System.Resources;
using System.Windows.Forms;

internal class IntLookup
{
    internal static Dictionary<string, int> Entries;
}
