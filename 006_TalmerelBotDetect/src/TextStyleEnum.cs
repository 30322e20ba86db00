namespace Talmerel.BotDetect
{
	/// <summary>
	/// Style the code is drawn in
	/// </summary>
	public enum TextStyleEnum
	{
		Chess ,
		RandomSerif ,
		RandomSansSerif ,
		RandomMonospace ,
		RandomDomesticTypography ,
		RandomHandwriting ,
		ProfessorXing ,
		IgnVar ,
		LucidaScript ,
		Bronx ,
		Grid ,
		PerspectiveChess
	}
}
