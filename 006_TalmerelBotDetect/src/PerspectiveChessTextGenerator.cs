using System;
using System.Drawing;
using System.Drawing.Drawing2D;
namespace Talmerel.BotDetect
{
	/// <summary>
	/// PerspectiveChessTextGenerator Class
	/// </summary>
	internal class PerspectiveChessTextGenerator:ITextGenerator
	{
		#region ITextGenerator Members
		/// <summary>
		/// Draws a blue grid of text.Length + 1 lines each way, warped in perspective, then the
		/// text in black centered over it.
		/// </summary>
		public void DrawText(string text , Bitmap textDestination)
		{
			Graphics TxtGraphics = Graphics.FromImage(textDestination);
			TxtGraphics.SmoothingMode = SmoothingMode.AntiAlias;

			RectangleF destRect = new RectangleF(0 , 0 , textDestination.Width , textDestination.Height);

			int i;
			RandomClass myRandomizer = new RandomClass();
			RectangleF txtSpace = new RectangleF((destRect.Width * 20 / 100) , (destRect.Height * 20 / 100) , (destRect.Width * 60 / 100) , (destRect.Height * 60 / 100));
			RectangleF txtSpaceArea = myRandomizer.GetBetweenRectangle(destRect , txtSpace);

			txtSpaceArea = destRect;

			// For five characters on 250x50, columns are 50 px wide and rows 10 px high.
			float textLettersWidth = txtSpaceArea.Width / text.Length;
			float textLetterHeight = txtSpaceArea.Height / text.Length;
			GraphicsPath textGraphicsPath = new GraphicsPath();
			PointF[] destPoints = new PointF[4];
			// The warp corners are fixed pixel positions, not derived from the bitmap size, so
			// parts of the warped grid can fall outside a small bitmap and be clipped.
			destPoints[0]       = new PointF(000 , 000);
			destPoints[1]       = new PointF(220 , 000);
			destPoints[2]       = new PointF(000 , 200);
			destPoints[3]       = new PointF(200 , 200);	
			
			for(i=0; i < text.Length + 1; i++)
			{
				textGraphicsPath.StartFigure();
				textGraphicsPath.AddLine(0 , i * textLetterHeight , txtSpaceArea.Width , i * textLetterHeight);
				textGraphicsPath.StartFigure();
				textGraphicsPath.AddLine(i * textLettersWidth , 0 , i * textLettersWidth , txtSpaceArea.Bottom);
			}

			GraphicsPath warpedPath = (GraphicsPath)textGraphicsPath.Clone();
			Matrix warpMatrix = new Matrix();
			// Warp maps the grid path's bounding box onto the four destination points; the
			// unwarped path is kept only for those bounds.
			warpedPath.Warp(destPoints , textGraphicsPath.GetBounds() , warpMatrix , WarpMode.Perspective);
			Pen gridPen = new Pen(Color.Blue, 3);
			TxtGraphics.DrawPath(gridPen , warpedPath);
			gridPen.Dispose();
			warpMatrix.Dispose();
			warpedPath.Dispose();
			textGraphicsPath.Dispose();

			//draw the text over the lines
			StringFormat strFormat = new StringFormat();
			strFormat.Alignment = strFormat.LineAlignment = StringAlignment.Center;
			// The pixel size is the smaller of half the height and one column width; for 250x50
			// with five characters that is min(25, 50) = 25 px.
			Font textFont = new Font(FontFamily.GenericMonospace , Math.Min(txtSpaceArea.Height / 2 , txtSpaceArea.Width / text.Length) , FontStyle.Bold , GraphicsUnit.Pixel);
			TxtGraphics.DrawString(text , textFont , Brushes.Black , txtSpaceArea , strFormat);
			textFont.Dispose();
			strFormat.Dispose();

			TxtGraphics.Dispose();
		}
		#endregion
	}
}
