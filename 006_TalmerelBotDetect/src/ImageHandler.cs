/*
 * An HTTP handler that passes every request to CodeImage.DrawImage, which streams a cached captcha
 * image once and drops it.
 */
using System.Web;
using System.Web.Caching;
namespace Talmerel.BotDetect
{
	/// <summary>
	/// ImageHandler Class
	/// </summary>
	internal class ImageHandler:IHttpHandler
	{
		#region IHttpHandler Members
		public bool IsReusable
		{
			get{return true;}
		}
		public void ProcessRequest(System.Web.HttpContext context) {
			CodeImage.DrawImage(context);
		}
		#endregion
	}
}
