/*
 * Contract for drawers that render a code onto a bitmap the caller supplies.
 */
using System.Drawing;
namespace Talmerel.BotDetect
{
	/// <summary>
	/// ITextGenerator Interface
	/// </summary>
	internal interface ITextGenerator
	{
		#region Methods
		void DrawText(string text , Bitmap textDestination);
		#endregion
	}
}
