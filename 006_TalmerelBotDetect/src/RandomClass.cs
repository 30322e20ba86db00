/*
 * Supplies random geometry drawn from one shared Random, which is locked on each use.
 */
using System;
using System.Drawing;
namespace Talmerel.BotDetect
{
	/// <summary>
	/// RandomClass Class
	/// </summary>
	internal class RandomClass
	{
		#region Fields
		private static readonly Random _random = new Random();
		#endregion

		#region Public Methods
		/// <summary>
		/// A random rectangle that holds inner and lies within outer
		/// </summary>
		public RectangleF GetBetweenRectangle(RectangleF outer , RectangleF inner)
		{
			// Each edge is drawn uniformly between the matching outer and inner edges. With outer
			// 0..100 and inner 20..80, left falls in 0..20 and right in 80..100.
			float left   = Between(outer.Left , inner.Left);
			float top    = Between(outer.Top , inner.Top);
			float right  = Between(inner.Right , outer.Right);
			float bottom = Between(inner.Bottom , outer.Bottom);
			return RectangleF.FromLTRB(left , top , right , bottom);
		}
		#endregion

		#region Private Methods
		private static float Between(float low , float high)
		{
			// Locked because the static Random is shared across threads.
			lock(_random)
			{
				return low + (float)_random.NextDouble() * (high - low);
			}
		}
		#endregion
	}
}
