/*
 * Command-line tool that either writes a QR code for a data string into a BMP file or reads a QR
 * code back from an image file and prints its text. Main checks the argument count, picks a mode
 * from the first argument and collects that mode's arguments. It then runs the matching branch
 * inside one try block that prints any exception.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using MessagingToolkit.QRCode.Codec;
using MessagingToolkit.QRCode.Codec.Data;

namespace Barcode
{
	class Program
	{
		public enum BED_MODE
		{
			Encoding,
			Decoding,
			UNKNOWN
		};

		private static void __syntax()
		{
			Console.Write("\nBED/BARCODE ENCODER+DECODER 1.0\n\nSYNTAX: bed.exe [Function] [Data] [FileOutput] [ImageWidth] [ImageHeight]\n\n    eg: bed.exe /e \"ABCD690305106107\" F:\\TEST.BMP 128 128\n\n        bed.exe /d F:\\TEST.BMP\n\nWHERE:\n\n    Function......./e=ENCODE, /d=DECODE.\n    Data...........data string 1-16 alphanumeric characters.\n    FileOutput.....bitmap output filename.\n    ImageWidth.....bitmap output width.\n    ImageHeight....bitmap output height.\n");
		}

		static void Main(String[] args)
		{
			if ((args.Length < 1) || (args.Length > 5))
			{
				__syntax();
			}
			else
			{
				string _funcname = args[0];
				string _filename = null;
				string _data = null;
				string _width = null;
				string _height = null;

                // determine mode:
				BED_MODE _mode = BED_MODE.UNKNOWN;

				// Uses Contains rather than equality, so any first argument holding "/e" or "/E"
				// selects encoding. Encoding is tested first, so an argument containing both
				// switches encodes.
				if ((_funcname.Contains("/e")) || (_funcname.Contains("/E")))
				{
					// Encoding needs exactly five arguments: switch, data, file, width and height.
					if ((args.Length < 5) || (args.Length > 5))
					{
						__syntax();
						return;
					}

					_mode = BED_MODE.Encoding;
					_data = args[1];
					_filename = args[2];
					_width = args[3];
					_height = args[4];

					Console.Write("\nEncoding [" + _data + "] [" + _filename + "] [" + _width + "] [" + _height + "]...");
				}
				else if ((_funcname.Contains("/d")) || (_funcname.Contains("/D")))
				{
					// Decoding needs exactly two arguments: switch and file.
					if ((args.Length < 2) || (args.Length > 2))
					{
						__syntax();
						return;
					}

					_mode = BED_MODE.Decoding;
					_filename = args[1];

					Console.Write("\nDecoding [" + _filename + "]...");
				}
				else
				{
					__syntax();
					return;
				}

				try
				{
                    Image _img = null;
                    Bitmap _bitmap = null;
					// These defaults of 128 are overwritten in both branches.
					int _w = 128;
					int _h = 128;

					if (_mode == BED_MODE.Encoding)
					{
						// encoding:

						// setup encoder:
						QRCodeEncoder _encoder = new QRCodeEncoder();
						_encoder.QRCodeEncodeMode = QRCodeEncoder.ENCODE_MODE.BYTE;
						_encoder.QRCodeScale = 3;
						_encoder.QRCodeVersion = 4;
						// The encoder runs with fixed version, scale and error-correction level,
						// and its output is resized to the requested size afterwards.
						_encoder.QRCodeErrorCorrect = QRCodeEncoder.ERROR_CORRECTION.H;
						
						// generate encoded qrcode:
						_img = _encoder.Encode(_data);

						// get bitmap size:
						_w = Convert.ToInt32(_width);
						// A non-numeric width or height throws a FormatException here, which the
						// catch below prints.
						_h = Convert.ToInt32(_height);

						// save encoded image to file:
						_bitmap = new Bitmap(_img, new Size(_w, _h));
						// The Bitmap constructor stretches the image to width by height, so
						// unequal values distort the square code.
						_bitmap.Save(_filename, ImageFormat.Bmp);

						Console.Write("OK\n");
					}
					else if (_mode == BED_MODE.Decoding)
					{
                        // decoding:

                        // setup decoder:
						QRCodeDecoder _decoder = new QRCodeDecoder();
						
						// load image from file:
						_img = Image.FromFile(_filename);

						// Copying at the image's own size turns whatever format was loaded into a
						// Bitmap for QRCodeBitmapImage without rescaling it.
						_w = _img.Width;
						_h = _img.Height;

                        // decode string data from included QRC barcode:
                        String _result = _decoder.decode(new QRCodeBitmapImage(new Bitmap(_img, new Size(_w, _h))));

						Console.Write("OK\n");
						Console.Write("decode=[" + _result + "]\n");
					}
				}
				catch (Exception _e)
				{
					// Prints the exception's full text, stack trace included.
					Console.Write("\nERROR: {0}\n", _e);
				}
			}
		}
    }
}
