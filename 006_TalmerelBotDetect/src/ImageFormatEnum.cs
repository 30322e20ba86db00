namespace Talmerel.BotDetect
{
	/// <summary>
	/// Format of the served image
	/// </summary>
	public enum ImageFormatEnum
	{
		Jpeg ,
		Gif ,
		Png ,
		Bmp
	}
}
