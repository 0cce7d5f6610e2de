/*
 * Checks the ir program by calling its entry point with console output captured, the same way as
 * the bed tests. The resize test writes a 40 by 30 BMP to a temp file and asks ir for 215 by 125.
 * It then reads the result back to check its size and BMP format. Two more tests check the syntax
 * message and the error line.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Reflection;
using Xunit;

namespace ImageResizer.Tests
{
    public class IrTests
    {
        // Runs ir's Main as its command line does and returns what it prints.
        static string Ir(params string[] args)
        {
            StringWriter output = new StringWriter();
            TextWriter console = Console.Out;
            Console.SetOut(output);
            try
            {
                Assembly.Load("ir").EntryPoint.Invoke(null, new object[] { args });
            }
            finally
            {
                // Restored in finally so a Main that throws still leaves the console as it was.
                Console.SetOut(console);
            }
            return output.ToString();
        }

        [Fact]
        public void ResizesABitmapToTheAskedSize()
        {
            string input = Path.GetTempFileName(), output = Path.GetTempFileName();
            using (Bitmap bitmap = new Bitmap(40, 30))
                bitmap.Save(input, ImageFormat.Bmp);
            Assert.EndsWith("...OK\n", Ir(input, output, "215", "125"));
            using (Image image = Image.FromFile(output))
            {
                Assert.Equal(new Size(215, 125), image.Size);
                Assert.Equal(ImageFormat.Bmp, image.RawFormat);
            }
        }

        [Fact]
        public void FewerThanFourArgumentsPrintTheSyntax()
        {
            Assert.Contains("SYNTAX:", Ir("a.bmp", "b.bmp", "215"));
        }

        [Fact]
        public void AMissingInputFilePrintsAnErrorLine()
        {
            Assert.Contains("ERROR:", Ir("missing.bmp", Path.GetTempFileName(), "215", "125"));
        }
    }
}
