/*
 * Builds a bitmap of the given size, clears it to white and has a text drawer chosen by the style
 * draw the code on it. Chess, Grid and PerspectiveChess each have their own drawer. Every other
 * style goes to FontTextGenerator, which picks a font family from the style.
 */
using System.Drawing;
namespace Talmerel.BotDetect
{
	/// <summary>
	/// Draws the code on a white image in the chosen style
	/// </summary>
	internal class ImageGenerator
	{
		#region Constructors
		private Bitmap _image;

		public ImageGenerator(string code , TextStyleEnum style , Size size)
		{
			_image = new Bitmap(size.Width , size.Height);
			Graphics background = Graphics.FromImage(_image);
			background.Clear(Color.White);
			background.Dispose();
			CreateGenerator(style).DrawText(code , _image);
		}
		#endregion

		#region Public Properties
		/// <summary>
		/// The bitmap is not disposed here; its caller owns it.
		/// </summary>
		public Bitmap Image
		{
			get {return _image;}
		}
		#endregion

		#region Private Methods
		private static ITextGenerator CreateGenerator(TextStyleEnum style)
		{
			switch(style)
			{
				case TextStyleEnum.Chess            : return new BrokenTextGenerator();
				case TextStyleEnum.Grid             : return new GridTextGenerator();
				case TextStyleEnum.PerspectiveChess : return new PerspectiveChessTextGenerator();
				default                             : return new FontTextGenerator(style);
			}
		}
		#endregion
	}
}
