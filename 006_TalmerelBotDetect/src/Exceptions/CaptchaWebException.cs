namespace Talmerel.BotDetect.Exceptions
{
	/// <summary>
	/// Exception raised by a page that uses the CAPTCHA
	/// </summary>
	public class CaptchaWebException : CaptchaException
	{
		#region Constructors
		public CaptchaWebException(string message) : base(message)
		{
		}
		#endregion
	}
}
