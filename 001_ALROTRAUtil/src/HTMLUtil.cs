using System.Web;

namespace ALROTRA.Util
{
	public class HTMLUtil
	{
		/// <summary>
		/// HTML-encodes the text and turns each line break into a &lt;br&gt; tag.
		/// </summary>
		public static string HTMLEncodeWithLineBreaks(string s)
		{
			string encoded = HttpUtility.HtmlEncode(StringUtil.Denullify(s));
			return encoded.Replace("\r\n", "<br>").Replace("\n", "<br>");
		}
	}
}
