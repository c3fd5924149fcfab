/*
 * Checks StringUtil's splitting, parsing and character helpers and the DXFormat format provider
 * against sample inputs and expected outputs.
 */
using System;
using Xunit;

namespace ALROTRA.Util.Tests
{
	public class StringAndFormatTests
	{
		[Fact]
		public void SplitsOnDelimitersKeepingQuotedRunsWhole()
		{
			// A run of spaces counts as one delimiter, single or double quotes keep a run whole,
			// and an empty quoted pair yields an empty element.
			Assert.Equal(new[] { "a", "b c", "d", "" }, StringUtil.SplitEncodedString("  a 'b c'  d \"\""));
			Assert.Equal(new[] { "x", "y z" }, StringUtil.SplitEncodedString("x,'y z'", ','));
			// An unclosed quote throws.
			Assert.Throws<ApplicationException>(() => StringUtil.SplitEncodedString("a 'b"));
		}

		[Fact]
		public void ParsesOrNamesTheFieldThatFailed()
		{
			// Dates are read from a compact string of year, month, day, hour and minute.
			Assert.Equal(new DateTime(2004, 1, 2, 15, 30, 0), StringUtil.ParseDateTime("200401021530", "when"));
			Assert.Equal(42, StringUtil.ParseInt("42", "n"));
			Assert.True(StringUtil.ParseBool("", "b", true));
			Assert.False(StringUtil.ParseBool("nee", "b", "ja", "nee"));
			// A failed parse is rethrown naming the value and the field, with the FormatException
			// kept as the inner exception.
			ApplicationException ex = Assert.Throws<ApplicationException>(() => StringUtil.ParseInt("4x", "count"));
			Assert.Equal("Invalid value '4x' for field 'count'", ex.Message);
			Assert.IsType<FormatException>(ex.InnerException);
		}

		[Fact]
		public void TestsFiltersAndReplacesCharacters()
		{
			// HasOnlyDigits needs at least one character, while ContainsOnlyDigits accepts the
			// empty string.
			Assert.False(StringUtil.HasOnlyDigits(""));
			Assert.True(StringUtil.ContainsOnlyDigits(""));
			Assert.Equal("a1b2", StringUtil.FilterCharacters("a1-b2!", "ab12"));
			Assert.Equal("ab", StringUtil.RemoveDigits("a1b2"));
			Assert.Equal("x-x-x", StringUtil.ReplaceCaseInsensitive("abc-ABC-aBc", "abc", "x"));
			// A name ending in s gets a bare apostrophe; any other name gets an apostrophe and s.
			Assert.Equal("James'", StringUtil.MakePlural("James"));
			Assert.Equal("Tom's", StringUtil.MakePlural("Tom"));
			Assert.Equal("-", StringUtil.Denullify(DBNull.Value, "-"));
		}

		[Fact]
		public void FormatsFirstCharacterOrAllUpperAndPassesOthersOn()
		{
			// u upper-cases the first character and U the whole string. Other formats go to the
			// normal formatter, and null renders as empty.
			Assert.Equal("Abc ABC 007 ", string.Format(new DXFormat(), "{0:u} {0:U} {1:D3} {2:u}", "abc", 7, null));
		}
	}
}
