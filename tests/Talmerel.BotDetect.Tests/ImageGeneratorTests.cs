/*
 * For every text style, draws two different codes of equal length. It requires at least one dark
 * pixel and at least one pixel where the two images differ, once with 13 characters in 100×40 and
 * once with 4 in 500×200.
 */
using System;
using System.Drawing;
using Xunit;

namespace Talmerel.BotDetect.Tests
{
	public class ImageGeneratorTests
	{
		[Theory]
		[InlineData(13 , 100 , 40)]
		[InlineData(4 , 500 , 200)]
		public void EveryTextStyleDrawsTheCode(int codeLength , int width , int height)
		{
			foreach(TextStyleEnum style in Enum.GetValues(typeof(TextStyleEnum)))
			{
				Bitmap first = new ImageGenerator("ABCDEFGHJKLMN".Substring(0 , codeLength) , style , new Size(width , height)).Image;
				Bitmap second = new ImageGenerator("9876543219876".Substring(0 , codeLength) , style , new Size(width , height)).Image;

				bool dark = false , differ = false;
				for(int x = 0 ; x < width ; x++)
					for(int y = 0 ; y < height ; y++)
					{
						// Brightness below 0.3 counts as drawn text on the white background.
						dark |= first.GetPixel(x , y).GetBrightness() < 0.3f;
						differ |= first.GetPixel(x , y) != second.GetPixel(x , y);
					}
				Assert.True(dark , style + " draws nothing dark");
				Assert.True(differ , style + " draws two codes alike");
			}
		}
	}
}
