using System;
using System.Collections;
using System.Configuration.Install;
using Mivibex.License;
using Xunit;

namespace CSharp.Tests
{
    public class MivibexLicenseTests
    {
        /// <summary>Mono's System.Management has no WMI: the first two queries fall back to "None", the
        /// disk-serial query (CustomInstaller.cs:79) catches only ManagementException and stops Install.</summary>
        [Fact]
        public void InstallStopsAtTheDiskSerialQuery()
        {
            var inst = new CustomInstaller { Context = new InstallContext(null, new string[0]) };
            Assert.Throws<NotImplementedException>(() => inst.Install(new Hashtable()));
        }
    }
}
