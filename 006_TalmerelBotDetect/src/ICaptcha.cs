/*
 * Declares the code settings a CAPTCHA control exposes: character type, length and text style.
 */
namespace Talmerel.BotDetect
{
	/// <summary>
	/// ICaptcha Interface
	/// </summary>
	public interface ICaptcha
	{
		#region Properties
		CodeTypeEnum CodeType {get; set;}
		int CodeLength {get; set;}
		TextStyleEnum TextStyle {get; set;}
		#endregion
	}
}
