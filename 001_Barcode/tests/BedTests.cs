/*
 * Checks the bed program end to end by calling its entry point with command-line arrays and
 * matching the console text it prints. The Bed helper captures each call's output on its own. The
 * tests cover an encode-decode round trip, the syntax message for bad argument lists, and error
 * lines for failing input.
 */
using System;
using System.Drawing;
using System.IO;
using System.Reflection;
using Xunit;

namespace Barcode.Tests
{
    public class BedTests
    {
        // Runs bed's Main as its command line does and returns what it prints.
        static string Bed(params string[] args)
        {
            StringWriter output = new StringWriter();
            TextWriter console = Console.Out;
            Console.SetOut(output);
            try
            {
                // The target is null because the entry point is static, and wrapping args in an
                // object array passes the whole string array as Main's one parameter.
                Assembly.Load("bed").EntryPoint.Invoke(null, new object[] { args });
            }
            finally
            {
                // Restored in finally so a Main that throws still leaves the console as it was for
                // later calls.
                Console.SetOut(console);
            }
            return output.ToString();
        }

        [Fact]
        public void EncodeThenDecodeGivesTheDataBackAtTheAskedSize()
        {
            string file = Path.GetTempFileName();
            Assert.EndsWith("...OK\n", Bed("/e", "ABCD690305106107", file, "128", "128"));
            // Disposing the image frees the file before bed opens it again to decode.
            using (Image image = Image.FromFile(file))
                Assert.Equal(new Size(128, 128), image.Size);
            Assert.Contains("decode=[ABCD690305106107]", Bed("/d", file));
        }

        [Fact]
        public void WrongArgumentCountsAndUnknownFunctionPrintTheSyntax()
        {
            Assert.Contains("SYNTAX:", Bed());
            Assert.Contains("SYNTAX:", Bed("/e", "ABC", "x.bmp", "128"));
            Assert.Contains("SYNTAX:", Bed("/d", "x.bmp", "extra"));
            Assert.Contains("SYNTAX:", Bed("/x", "x.bmp"));
        }

        [Fact]
        public void FailuresPrintAnErrorLine()
        {
            Assert.Contains("ERROR:", Bed("/d", "missing.bmp"));
            Assert.Contains("ERROR:", Bed("/e", new string('A', 35), Path.GetTempFileName(), "128", "128"));
            Assert.Contains("ERROR:", Bed("/e", "HELLO", Path.GetTempFileName(), "abc", "128"));
        }
    }
}
