/*
 * Checks the argument rules of Common and FileManager's byte comparison without starting the
 * program.
 */
using System.IO;
using Xunit;

namespace ControllerUpdate.Tests
{
    public class RuleTests
    {
        [Fact]
        public void ControllerTypeAndNoWaitComeFromTheArguments()
        {
            // CommandLine is static, so the test sets it itself. "fh2" and "/NoWait" match in any
            // case, and the unknown "FX" falls back to FZ.
            Common.CommandLine = new[] { "/NoWait", "fh2" };
            Assert.Equal(HARDTYPE.FH2, Common.GetControllerType());
            Assert.True(Common.IsNoWait(Common.CommandLine));
            Common.CommandLine = new[] { "FX" };
            Assert.Equal(HARDTYPE.FZ, Common.GetControllerType());
            Assert.False(Common.IsNoWait(Common.CommandLine));
        }

        [Fact]
        public void CompareFileWantsTwoFilesOfEqualContents()
        {
            string a = Path.GetTempFileName(), b = Path.GetTempFileName();
            File.WriteAllText(a, "same");
            File.WriteAllText(b, "same");
            Assert.True(FileManager.CompareFile(a, b, true));
            // "sama" has the same length as "same", so only the byte comparison tells the two
            // files apart.
            File.WriteAllText(b, "sama");
            Assert.False(FileManager.CompareFile(a, b, true));
            Assert.False(FileManager.CompareFile(a, b + ".none", true));
        }
    }
}
