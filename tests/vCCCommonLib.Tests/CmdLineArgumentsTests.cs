/*
 * Parses one command line with CmdLineArguments.ReadArguments. /name:value switches set the
 * matching properties, bare switches set flags, and a switch that is absent, such as the
 * environment switch, leaves its flag false.
 */
using prileno.vCCCommonLib.Factory;
using Xunit;

namespace prileno.vCCCommonLib.Tests
{
    public class CmdLineArgumentsTests
    {
        [Fact]
        public void ReadArguments_TakesValuesAndFlags()
        {
            CmdLineArguments arguments = new CmdLineArguments();
            // Only the first colon separates name from value, so the drive colon of the path and
            // the = and ; of the connection string survive. The second /sqlcmdtimeout carries a
            // non-number and is expected to leave 90 in place.
            Assert.True(arguments.ReadArguments(new[] { "/settingsfile:C:\\Data\\My.xml", "/LoginUserName:Admin", "/dcs:Server=db;Database=vcc", "/loginsubmit", "/novideo", "/sqlcmdtimeout:90", "/sqlcmdtimeout:x" }));
            Assert.Equal("C:\\Data\\My.xml", arguments.SettingsFile);
            Assert.Equal("Admin", arguments.LoginUsername);
            Assert.Equal("Server=db;Database=vcc", arguments.DCS);
            Assert.True(arguments.LoginSubmit);
            Assert.True(arguments.NoVideoRecording);
            Assert.False(arguments.NoEnvironmentSwitch);
            Assert.Equal(90, arguments.SqlCmdTimeOut);
        }
    }
}
