namespace Talmerel.BotDetect
{
	/// <summary>
	/// Characters the code is made of
	/// </summary>
	public enum CodeTypeEnum
	{
		Alpha ,
		Numeric ,
		AlphaNumeric
	}
}
