/*
 * Static string helpers used elsewhere in the library for null-safe checks, tokenizing, parsing
 * and character filtering. The null helpers treat DBNull.Value like null, so database fields can
 * go straight into text. The Parse methods wrap any failure in an ApplicationException that names
 * the field and the bad value, and they keep the original exception as the inner one. The
 * character helpers take either a set of characters or a CharTestDelegate predicate. Two of the
 * methods, ReplaceCaseInsensitive and MakePlural, work on whole words rather than single
 * characters.
 */
using System;
using System.Collections;
using System.Text;
using System.Collections.Specialized;
using System.Web;
using System.Web.UI;

using ALROTRA.Util;


namespace ALROTRA.Util 
{
	public class StringUtil
	{
		public static bool IsEmpty( string s)
		{
			return (s == null || s == string.Empty);
		}
		
		/// <summary>
		/// Unlike IsEmpty, a string of only whitespace also counts as blank here.
		/// </summary>
		public static bool IsBlank( string s)
		{
			return (s == null || s == string.Empty || s.Trim() == string.Empty);
		}
		
		public static string Denullify(object o)
		{
			if (o == null || o == DBNull.Value)
				return string.Empty;
			return o.ToString();
		}
		
		public static string Denullify(object o, string defaultValue)
		{
			if (o == null || o == DBNull.Value)
				return defaultValue;
			else
				return o.ToString();
		}
		
		/// <summary>
		/// An empty string returns false, because the flag starts false and the loop never runs;
		/// ContainsOnlyDigits returns true for the same input.
		/// </summary>
		public static bool HasOnlyDigits(string s)
		{
			bool digits = false;
			foreach(char c in s)
			{
				digits = char.IsDigit(c);
				if (! digits)
				{
					break;
				}
			}
			return digits;
		}
		
		public static string[] SplitEncodedString(string s)
		{
			return SplitEncodedString(s, ' ');
		}
		public static string[] SplitEncodedString(string s, char delimiter)
		{
			return SplitEncodedString(s, new string(delimiter, 1));
		}
		
		/// <summary>
		/// Splits on any character in delimiters, and a token that starts with a single or double
		/// quote runs to the next matching quote with the quotes removed. For example, "a 'b c' d"
		/// gives "a", "b c", "d", and '' gives an empty token. There is no escape for a quote
		/// inside a quoted token.
		/// </summary>
		public static string[] SplitEncodedString(string s, string delimiters)
		{
			ArrayList list = new ArrayList();
			int i = 0;
			while(true)
			{
				// skip any delimiters
				for(; i < s.Length && delimiters.IndexOf(s[i]) > -1; ++i){}
				if (i >= s.Length)
					break;
				if (s[i] == '\'' || s[i] == '\"')
				{
					// string is encoded
					char quoteChar = s[i];
					int endpos = s.IndexOf(quoteChar, i + 1);
					// The quote is reported by its index in the input string.
					if (endpos < 0)
						throw new ApplicationException("Unterminated quote at position " + i);
					list.Add(s.Substring(i + 1, endpos - i - 1));
					// The text right after a closing quote starts a new token even with no
					// delimiter between, so "'ab'cd" gives "ab" and "cd".
					i = endpos + 1;
				} else {
					// it is not encoded
					int endpos = i + 1;
					// An unquoted token runs to the next delimiter, so quotes in its middle stay
					// part of it.
					for(; endpos < s.Length && delimiters.IndexOf(s[endpos]) < 0; ++endpos) {}
					list.Add(s.Substring(i, endpos - i));
					i = endpos;
				}
			}
			string[] array = new string[list.Count];
			for(int j = 0; j < list.Count; j++)
				array[j] = (string)list[j];
			return array;
		}
		
		public static string ValueOrEmpty(NameValueCollection col, string name)
		{
			return Denullify(col[name]);
		}
		
		/// <summary>
		/// int.Parse uses the current culture, and null, empty or out-of-range input all end up in
		/// the wrapped exception.
		/// </summary>
		public static int ParseInt(string input, string name)
		{
			try 
			{
				return int.Parse(input);
			} catch (Exception exc) {
				throw new ApplicationException(string.Format("Invalid value '{0}' for field '{1}'", input, name), exc);
			}
		}
		
		
		/// <summary>
		/// Only null or empty input gets the default value; whitespace is passed on to bool.Parse
		/// and throws.
		/// </summary>
		public static bool ParseBool(string input, string name, bool defaultValue)
		{
			if(IsEmpty(input)) return defaultValue;
			else return ParseBool(input, name);
		}
		
		public static bool ParseBool(string input, string name)
		{
			try 
			{
				return bool.Parse(input);
			} catch (Exception exc) {
				throw new ApplicationException(string.Format("Invalid value '{0}' for field '{1}'", input, name), exc);
			}
		}

		/// <summary>
		/// The custom words are compared exactly and case-sensitively, and only then does
		/// bool.Parse get the input.
		/// </summary>
		public static bool ParseBool(string input, string name, string trueString, string falseString)
		{
			if (input.Equals(trueString)) return true;
			else if (input.Equals(falseString)) return false;
			else return ParseBool(input, name);
		}

		/// <summary>
		/// The value is parsed at float precision and widened to double, so "0.1" returns about
		/// 0.10000000149.
		/// </summary>
		public static double ParseSingle(string input, string name)
		{
			try 
			{
				return float.Parse(input);
			} catch (Exception exc) {
				throw new ApplicationException(string.Format("Invalid value '{0}' for field '{1}'", input, name), exc);
			}
		}
		
		public static double ParseDouble(string input, string name)
		{
			try 
			{
				return double.Parse(input);
			} catch (Exception exc) {
				throw new ApplicationException(string.Format("Invalid value '{0}' for field '{1}'", input, name), exc);
			}
		}
		
		public static DateTime ParseDateTime(string input, string name)
		{
			try 
			{
				// decode a "nopunct" date format, which is defined as [YYYY][MM][DD][HH][MM]
				if (input.Length == 12 && StringUtil.HasOnlyDigits(input))
				{
					int year = int.Parse(input.Substring(0,4));
					int mon = int.Parse(input.Substring(4,2));
					int day = int.Parse(input.Substring(6,2));
					int hour = int.Parse(input.Substring(8,2));
					int min = int.Parse(input.Substring(10,2));
					return new DateTime(year, mon, day, hour, min, 0);
				}
				// if it is not in hi-fidelity nopunct format, then leave it for tradition .NET-style parsing
				return DateTime.Parse(input);
			} catch (Exception exc) {
				throw new ApplicationException(string.Format("Invalid value '{0}' for field '{1}'", input, name), exc);
			}
		}
		
		/// <summary>
		/// This is the predicate used by the overloads below, for example Char.IsDigit.
		/// </summary>
		public delegate bool CharTestDelegate(char c);
		
		/// <summary>
		/// An empty s returns true, because no character fails the test.
		/// </summary>
		public static bool ContainsOnly(string s, string characters)
		{
			foreach(char c in s)
				if (characters.IndexOf(c) < 0)
					return false;
			return true;
		}
		
		public static bool ContainsOnly(string s, CharTestDelegate testFunction)
		{
			foreach(char c in s)
				if (! testFunction(c))
					return false;
			return true;
		}
		
		/// <summary>
		/// An empty character set never matches, so the result is false.
		/// </summary>
		public static bool ContainsAny(string s, string characters)
		{
			return s.IndexOfAny(characters.ToCharArray()) >= 0;
		}
		
		public static bool ContainsAny(string s, CharTestDelegate testFunction)
		{
			foreach(char c in s)
				if (testFunction(c))
					return true;
			return false;
		}
		
		public static bool ContainsOnlyDigits(string s)
		{
			return ContainsOnly(s, new CharTestDelegate(Char.IsDigit));
		}
		
		public static bool ContainsAnyDigits(string s)
		{
			return ContainsAny(s, new CharTestDelegate(Char.IsDigit));
		}
		
		/// <summary>
		/// Drops the characters that pass the test; FilterCharacters does the opposite and keeps
		/// only those.
		/// </summary>
		public static string RemoveCharacters(string s, CharTestDelegate testFunction)
		{
			StringBuilder sb = new StringBuilder(s.Length);
			foreach(char c in s) if(! testFunction(c)) sb.Append(c);
			return sb.ToString();
		}
		
		public static string RemoveCharacters(string s, string characters)
		{
			StringBuilder sb = new StringBuilder(s.Length);
			foreach(char c in s)
				if (characters.IndexOf(c) < 0)
					sb.Append(c);
			return sb.ToString();
		}
		
		public static string FilterCharacters(string s, CharTestDelegate testFunction)
		{
			StringBuilder sb = new StringBuilder(s.Length);
			foreach(char c in s)
				if(testFunction(c))
					sb.Append(c);
			return sb.ToString();
		}
		
		public static string FilterCharacters(string s, string characters)
		{
			StringBuilder sb = new StringBuilder(s.Length);
			foreach(char c in s)
				if (characters.IndexOf(c) >= 0)
					sb.Append(c);
			return sb.ToString();
		}
		
		public static string RemoveDigits(string s)
		{
			return RemoveCharacters(s, new CharTestDelegate(Char.IsDigit));
		}
		
		public static string FilterDigits(string s)
		{
			return FilterCharacters(s, new CharTestDelegate(Char.IsDigit));
		}
		
		
		// Does a case-insensitive search and replace. Adapted from Knowledge Base Article 812030:
		//	"How to perform a case-sensitive string comparison in Visual Basic .NET" 
		public static string ReplaceCaseInsensitive(string targetStr, string searchStr, string replaceStr)
		{
			string retStr = "";
			int pos;
			// An empty search string would make IndexOf return 0 forever, so the target is
			// returned unchanged.
			if (searchStr.Length == 0)
				return targetStr;
			searchStr = searchStr.ToUpper();
			string targetUpper = targetStr.ToUpper();

			// Matches are found in upper-cased copies, but the same positions cut the original
			// string, which depends on ToUpper keeping the length. Only the text after a match is
			// searched again, so replacement text is never rescanned. For example, ("Foo foo",
			// "FOO", "x") gives "x x".
			while ((pos = targetUpper.IndexOf(searchStr)) >= 0)
			{
				retStr = retStr + targetStr.Substring(0, pos) + replaceStr;
				targetStr = targetStr.Substring(pos + searchStr.Length);
				targetUpper = targetUpper.Substring(pos + searchStr.Length);
			}
			retStr += targetStr;
			return retStr;
		}
		
		public static string MakePlural(string name)
		{
			// Only a lowercase trailing "s" is checked: "James" gives "James'", "Bob" gives
			// "Bob's".
			if(name.EndsWith("s")) return name + "'";
			else return name + "'s";
		}
	}
}
