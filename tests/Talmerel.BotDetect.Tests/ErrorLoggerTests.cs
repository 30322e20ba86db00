/*
 * Checks how ErrorLogger.WriteFormattedParams joins values: separated by commas, with empty and
 * null written as words, and that a call with no values throws.
 */
using System;
using System.Text;
using Talmerel.BotDetect.Troubleshooting;
using Xunit;

namespace Talmerel.BotDetect.Tests
{
	public class ErrorLoggerTests
	{
		[Fact]
		public void WriteFormattedParamsNamesEmptyAndNullValues()
		{
			Assert.Equal("a, empty, null" , ErrorLogger.WriteFormattedParams(new StringBuilder() , "a" , "" , null).ToString());
		}

		[Fact]
		public void WriteFormattedParamsRefusesNoValues()
		{
			Assert.Throws<ArgumentNullException>(() => ErrorLogger.WriteFormattedParams(new StringBuilder()));
		}
	}
}
