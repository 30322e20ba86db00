using System.Drawing;
using System.Drawing.Drawing2D;
namespace Talmerel.BotDetect
{
	/// <summary>
	/// GridTextGenerator Class
	/// </summary>
	internal class GridTextGenerator:ITextGenerator
	{
		#region ITextGenerator Members
		/// <summary>
		/// Draws the text in black confetti over a white confetti fill, in a font shrunk until it
		/// fits the width, then overlays a grid of 1-px lines with the same brush.
		/// </summary>
		public void DrawText(string text , Bitmap textDestination)
		{
			Graphics TxtGraphics = Graphics.FromImage(textDestination);
			TxtGraphics.SmoothingMode = SmoothingMode.AntiAlias;

			Rectangle destRect            = new Rectangle(0, 0, textDestination.Width, textDestination.Height);
			// Skips the top 15% of the height; for height 50 that gives y = 7 and height 43.
			Rectangle drawingRect = new Rectangle(0 , textDestination.Height * 15 / 100, textDestination.Width ,textDestination.Height - (textDestination.Height * 15 / 100));
			
			HatchBrush hb = new HatchBrush(HatchStyle.SmallConfetti, Color.White , Color.White);
			TxtGraphics.FillRectangle (hb , destRect);

			SizeF TxtSize;
			// The start is about 1/1.2 of the height; for height 50 the first size tried is 51 /
			// 1.2 - 1 = 41.5.
			float TextFontPixSize = destRect.Height + 1;
			TextFontPixSize = (TextFontPixSize / 1.2f);
			Font textFont = null;
			do
			{
				TextFontPixSize--;
				if(textFont != null) textFont.Dispose();
				textFont = new Font ("Courier New" , TextFontPixSize , FontStyle.Bold);
				TxtSize = TxtGraphics.MeasureString (text , textFont);
			}while(TxtSize.Width > destRect.Width);
				
			StringFormat strFormat = new StringFormat();
			strFormat.Alignment = StringAlignment.Center;
			strFormat.LineAlignment = StringAlignment.Center;

			hb.Dispose();
			hb = new HatchBrush(HatchStyle.SmallConfetti, Color.Black, Color.Black);
			TxtGraphics.DrawString (text ,textFont  , hb , drawingRect , strFormat);

			Pen gridPen = new Pen(hb , 1.0f);
			// These are line counts, not spacings. For 250x50 there are 35 vertical lines about 7
			// px apart and 7 horizontal lines about 7 px apart; heights below 7 give no horizontal
			// lines.
			int gridXSize = destRect.Width / 7;
			int gridYSize = destRect.Height / 7;

			int i;
			for(i=0; i < gridYSize; i++)
				TxtGraphics.DrawLine(gridPen , 0 , i*destRect.Height/gridYSize , destRect.Width , i*destRect.Height/gridYSize);
			for(i=0; i < gridXSize; i++)
				TxtGraphics.DrawLine(gridPen , i*destRect.Width/gridXSize , 0 , i*destRect.Width/gridXSize , destRect.Height);

			textFont.Dispose();
			strFormat.Dispose();
			gridPen.Dispose();
			hb.Dispose();
			TxtGraphics.Dispose();
		}
		#endregion
	}
}
