/*
 * Draws text in one font family, picked at random from a list tied to the text style, at the
 * largest size that fits the bitmap. The family is fixed for each instance. Each DrawText call
 * shrinks the font one pixel at a time until the measured string fits the width, then draws it
 * centred.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
namespace Talmerel.BotDetect
{
	/// <summary>
	/// Draws the text in a font of the kind the style names
	/// </summary>
	internal class FontTextGenerator:ITextGenerator
	{
		#region Constructors
		/// <summary>
		/// Shared by all instances and locked because Random is not thread-safe.
		/// </summary>
		private static readonly Random _random = new Random();
		private string _fontFamily;

		public FontTextGenerator(TextStyleEnum style)
		{
			string[] families = GetFamilies(style);
			lock(_random)
			{
				_fontFamily = families[_random.Next(families.Length)];
			}
		}
		#endregion

		#region ITextGenerator Members
		public void DrawText(string text , Bitmap textDestination)
		{
			Graphics TxtGraphics = Graphics.FromImage(textDestination);
			TxtGraphics.SmoothingMode = SmoothingMode.AntiAlias;
			RectangleF destRect = new RectangleF(0 , 0 , textDestination.Width , textDestination.Height);

			// Starts at 70% of the height, and the first decrement removes the +1. A 40 px bitmap
			// therefore tries 28 px first, and the loop stops once the text fits or the size
			// reaches 2.
			float fontSize = destRect.Height * 0.7f + 1;
			Font textFont = null;
			do
			{
				fontSize--;
				// Each rejected font is disposed before the next, smaller one is made.
				if(textFont != null) textFont.Dispose();
				textFont = new Font(_fontFamily , fontSize , FontStyle.Bold , GraphicsUnit.Pixel);
			}while(fontSize > 2 && TxtGraphics.MeasureString(text , textFont).Width > destRect.Width);

			StringFormat strFormat = new StringFormat();
			strFormat.Alignment = StringAlignment.Center;
			strFormat.LineAlignment = StringAlignment.Center;
			TxtGraphics.DrawString(text , textFont , Brushes.Black , destRect , strFormat);

			textFont.Dispose();
			strFormat.Dispose();
			TxtGraphics.Dispose();
		}
		#endregion

		#region Private Methods
		private static string[] GetFamilies(TextStyleEnum style)
		{
			switch(style)
			{
				case TextStyleEnum.RandomSerif              : return new string[]{"Times New Roman" , "Georgia" , "DejaVu Serif"};
				case TextStyleEnum.RandomSansSerif          : return new string[]{"Arial" , "Verdana" , "DejaVu Sans"};
				case TextStyleEnum.RandomMonospace          : return new string[]{"Courier New" , "Lucida Console" , "DejaVu Sans Mono"};
				case TextStyleEnum.RandomDomesticTypography : return new string[]{"Tahoma" , "Trebuchet MS" , "Century Gothic"};
				case TextStyleEnum.RandomHandwriting        : return new string[]{"Comic Sans MS" , "Segoe Script" , "URW Chancery L"};
				case TextStyleEnum.LucidaScript             : return new string[]{"Lucida Handwriting"};
				// Styles not listed here, such as ProfessorXing, IgnVar and Bronx, fall back to
				// Arial.
				default                                     : return new string[]{"Arial"};
			}
		}
		#endregion
	}
}
