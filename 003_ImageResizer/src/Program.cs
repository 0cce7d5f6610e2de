/*
 * Scales one image file to a given width and height from the command line and always saves the
 * result as BMP, whatever the output extension. Any load, parse or save failure is caught and
 * printed.
 */
using System;
using System.Drawing;

namespace ImageResizer
{
    class Program
    {
        static void Main(string[] args)
        {
            // Fewer than four arguments shows usage; any extra arguments are ignored.
            if (args.Length < 4) {
                Console.Write("\nIR/IMAGE RESIZER 1.0\n" + "(C) ALL RIGHTS RESERVED, RENMEZA COMPUTING.\n" + "\nSYNTAX: ir.exe <FileInput> <FileOutput> <ImageWidth> <ImageHeight>\n" + "\n    eg: ir.exe test.bmp resized.bmp 215 125\n" + "\nWHERE:\n" + "\n    FileInput......input bitmap filename.\n" + "    FileOutput.....output bitmap filename.\n" + "    ImageWidth.....image width.\n" + "    ImageHeight....image height.\n");
            } else {
                string inputFile = args[0];
                string outputFile = args[1];
                string widthText = args[2];
                string heightText = args[3];
                Console.Write("\nResizing [" + inputFile + "] to [" + outputFile + "] at [" + widthText + "x" + heightText + "]...");
                try {
                    Image img = Image.FromFile(inputFile);
                    // Non-numeric text throws FormatException here, caught below.
                    int width = Convert.ToInt32(widthText);
                    int height = Convert.ToInt32(heightText);
                    Bitmap bitmap = new Bitmap(img, new Size(width, height));
                    // Disposing the source releases Image.FromFile's lock on the input, so the
                    // output may overwrite it.
                    img.Dispose();
                    bitmap.Save(outputFile, System.Drawing.Imaging.ImageFormat.Bmp);
                    Console.Write("OK\n");
                } catch (Exception ex) {
                    // The full exception text, including the stack trace, follows the progress
                    // message on the same line.
                    Console.Write("ERROR: {0}\n", ex);
                }
            }
        }
    }
}
