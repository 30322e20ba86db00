/*
 * Renders a code as broken, tiled text. The text is drawn with a black confetti brush over a
 * gray-and-white 50% hatch on a scratch bitmap, in a font shrunk until it fits a reduced drawing
 * area. The destination is then filled white and receives square pieces copied from the scratch
 * image's top-left region. The pieces sit further apart than their own size, so white gaps cut
 * through the letters.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
namespace Talmerel.BotDetect
{
	/// <summary>
	/// BrokenTextGenerator Class
	/// </summary>
	internal class BrokenTextGenerator:ITextGenerator
	{
		#region ITextGenerator Members
		public void DrawText(string text , Bitmap textDestinationBitmap)
		{
			// Worked example for 250x50: yGridLineCount = min(10, 5) = 5 and gridRowCount = max(2,
			// 2) = 2, so the gap between tiles is 5 px and there are 3 rows of tiles.
			int yGridLineCount = Math.Min(10 , textDestinationBitmap.Height / 10);
			int gridRowCount   = Math.Max(2 , textDestinationBitmap.Height / 25);

			Graphics textDestination = Graphics.FromImage(textDestinationBitmap);
			textDestination.SmoothingMode = SmoothingMode.AntiAlias;
			Rectangle destinationRectangle = new Rectangle(0 , 0 , textDestinationBitmap.Width , textDestinationBitmap.Height);

			// Continuing 250x50: gridHeight = 50 - 10 = 40, gridSize = 55 / 3 = 18, gridCountX =
			// 255 / 18 = 14 and gridWidth = 250 - 70 = 180.
			int gridHeight = (textDestinationBitmap.Height - (gridRowCount * yGridLineCount));
			int gridSize   = (textDestinationBitmap.Height + yGridLineCount) / (gridRowCount + 1);

			int gridCountX = (textDestinationBitmap.Width + yGridLineCount) / gridSize;
			int gridWidth  = (textDestinationBitmap.Width - (gridCountX * yGridLineCount));

			// The text area skips the top 15% of gridHeight; for gridHeight 40 that gives y = 6,
			// height 34 and width gridWidth (180).
			Rectangle drawingRectangle = new Rectangle(0 , (gridHeight * 15 / 100) , gridWidth , (gridHeight - (gridHeight * 15 / 100)));

			SizeF textSize;
			// Starts one above the area height because the loop decrements before measuring, so
			// the first size tried equals the height, and each pass shrinks by one until the
			// measured width fits.
			float fontSize = (drawingRectangle.Height + 1);
			Font font = null;
			do
			{
				fontSize--;
				if(font != null) font.Dispose();
				font = new Font("Courier New" , fontSize , FontStyle.Bold);
				textSize = textDestination.MeasureString(text , font);
			}while(textSize.Width > drawingRectangle.Width);

			// This Graphics is only for measuring; a new one is created on the same bitmap before
			// the tiles are drawn.
			textDestination.Dispose();

			StringFormat format = new StringFormat();
			format.Alignment = StringAlignment.Center;
			format.LineAlignment = StringAlignment.Center;

			//draw Chess Grid in a middle Bitmap

			Bitmap middleGridImage = new Bitmap(destinationRectangle.Width , destinationRectangle.Height);
			Graphics middleGridGraphics = Graphics.FromImage(middleGridImage);
			middleGridGraphics.SmoothingMode = SmoothingMode.AntiAlias;
			HatchBrush middleGridHatchBrush = new HatchBrush(HatchStyle.Percent50 , Color.White , Color.LightGray);
			middleGridGraphics.FillRectangle(middleGridHatchBrush , destinationRectangle);

			//draw shadow text in middle Bitmap
			middleGridHatchBrush.Dispose();
			middleGridHatchBrush = new HatchBrush(HatchStyle.SmallConfetti , Color.Black , Color.Black);
			middleGridGraphics.DrawString(text , font , middleGridHatchBrush , drawingRectangle , format);

			//draw middle bitmap onto itself
			middleGridGraphics.DrawImage(middleGridImage , destinationRectangle);

			//draw Chess Grid on Text Destination Bitmap
			textDestination = Graphics.FromImage(textDestinationBitmap);
			middleGridHatchBrush.Dispose();
			middleGridHatchBrush = new HatchBrush(HatchStyle.SmallConfetti , Color.White , Color.White);
			textDestination.FillRectangle(middleGridHatchBrush , destinationRectangle);

			//draw Image parts in a from tiled middleGridImage
			int partSize = (gridHeight/(gridRowCount+1));
			for(int x = 0 ; x < (gridCountX+1) ; x++)
				for(int y = 0 ; y < (gridRowCount+1) ; y++)
				{
					Rectangle sourceRectangle = new Rectangle((x*partSize) , (y*partSize) , partSize , partSize);
					// The last column or row can start past the bitmap edge (x = 14 gives 252 on a
					// 250-px width) and is clipped.
					textDestination.DrawImage(middleGridImage , (x*gridSize) , (y*gridSize) , sourceRectangle , GraphicsUnit.Pixel);
				}
			font.Dispose();
			format.Dispose();
			middleGridHatchBrush.Dispose();
			middleGridGraphics.Dispose();
			middleGridImage.Dispose();
			textDestination.Dispose();
		}
		#endregion
	}
}
