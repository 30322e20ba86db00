using System;
namespace Talmerel.BotDetect.Exceptions
{
	/// <summary>
	/// Base of the exceptions the CAPTCHA throws
	/// </summary>
	public class CaptchaException : Exception
	{
		#region Constructors
		public CaptchaException(string message) : base(message)
		{
		}
		#endregion
	}
}
