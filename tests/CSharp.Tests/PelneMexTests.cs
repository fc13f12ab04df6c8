using PelneMex;
using Xunit;

namespace CSharp.Tests
{
    public class PelneMexTests
    {
        [Fact]
        public void ProtocolPrefixFollowsEncrypted()
        {
            CommonLib.Encrypted(true);
            Assert.Equal("https://", CommonLib.ProtocolPrefix);
            CommonLib.Encrypted(false);
            Assert.Equal("http://", CommonLib.ProtocolPrefix);
        }
    }
}
