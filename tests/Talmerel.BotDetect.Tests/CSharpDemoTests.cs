/*
 * Drives the C# demo site end to end: the served CAPTCHA image, a wrong answer, and a simulated
 * error written to error.log.
 */
using System.IO;
using Xunit;

namespace Talmerel.BotDetect.Tests
{
	public class CSharpDemoTests
	{
		[Fact]
		public void ImageWrongCodeAndSimulatedErrorWork()
		{
			using(DemoSite site = new DemoSite("001_CSharpBotDetectDemo"))
			{
				string page = site.Get("");
				byte[] image = site.Client.GetByteArrayAsync(DemoSite.ImageUrl(page)).Result;
				// Every JPEG opens with FF D8; a second fetch of the same URL must come back
				// empty.
				Assert.Equal(new byte[]{0xFF , 0xD8} , new byte[]{image[0] , image[1]});
				Assert.Empty(site.Client.GetByteArrayAsync(DemoSite.ImageUrl(page)).Result);

				page = site.Post(page , "CodeTextBox" , "wrong" , "ValidateButton" , "Validate");
				Assert.Contains("Incorrect!" , page);
				Assert.DoesNotContain("value=\"wrong\"" , page);

				string log = Path.Combine(site.Folder , "error.log");
				File.Delete(log);
				site.Post(page , "CauseErrorButton" , "Simulate error");
				string logged = File.ReadAllText(log);
				Assert.Contains("CaptchaWebException: Simulated exception" , logged);
				Assert.Contains("ID : " , logged);
				Assert.Contains("Chrome/120.0" , logged);
				// The error.log notice must appear on the next page load and be gone on the one
				// after.
				Assert.Contains("error.log" , site.Get(""));
				Assert.DoesNotContain("error.log" , site.Get(""));
			}
		}
	}
}
