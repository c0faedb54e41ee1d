// Stands in for the J# runtime (vjslib): java.text.SimpleDateFormat over .NET date formatting.
using System;
using System.Globalization;
using System.Text;
using java.util;

namespace java.text
{
	/// <summary>
	/// Formats and parses java.util.Date by translating the Java pattern, one run of a letter at a
	/// time, into a .NET custom format and converting between UTC and the chosen time zone.
	/// </summary>
	[Serializable] public class ParseException : java.lang.Exception
	{
		public ParseException(string message) : base(message) { }
	}

	/// <summary>Java date patterns translated to .NET custom formats (English names, as Java's default locale here).</summary>
	public class SimpleDateFormat
	{
		private readonly string pattern;
		private java.util.TimeZone zone = java.util.TimeZone.getDefault();
		public SimpleDateFormat(string pattern) { this.pattern = pattern; }
		public void setTimeZone(java.util.TimeZone z) { zone = z; }
		private string net(DateTime utc)
		{
			var sb = new StringBuilder();
			for (int i = 0; i < pattern.Length;)
			{
				char c = pattern[i];
				int n = 1;
				while (i + n < pattern.Length && pattern[i + n] == c) n++;
				if (c == '\'')
				{
					if (n >= 2) { sb.Append("\\'"); i += 2; continue; }
					int end = pattern.IndexOf('\'', i + 1);
					if (end < 0) end = pattern.Length;
					foreach (char q in pattern.Substring(i + 1, end - i - 1)) sb.Append('\\').Append(q);
					i = end + 1; continue;
				}
				string r;
				switch (c)
				{
					case 'y': r = n == 2 ? "yy" : "yyyy"; break;
					case 'M': r = new string('M', System.Math.Min(n, 4)); break;
					case 'd': r = n >= 2 ? "dd" : "%d"; break;
					case 'H': r = n >= 2 ? "HH" : "%H"; break;
					case 'h': r = n >= 2 ? "hh" : "%h"; break;
					case 'm': r = n >= 2 ? "mm" : "%m"; break;
					case 's': r = n >= 2 ? "ss" : "%s"; break;
					case 'S': r = new string('f', System.Math.Min(n, 7)); if (n == 1) r = "%f"; break;
					case 'E': r = n >= 4 ? "dddd" : "ddd"; break;
					case 'a': r = "tt"; break;
					case 'z': r = "\\" + string.Join("\\", zone.abbreviation(utc).ToCharArray()); break;
					case 'Z': { var off = zone.info.GetUtcOffset(utc); r = (off < TimeSpan.Zero ? "\\-" : "\\+") + off.Duration().ToString("hhmm"); r = r.Substring(0, 2) + "\\" + string.Join("\\", r.Substring(2).ToCharArray()); break; }
					default: r = char.IsLetter(c) ? throw new java.lang.IllegalArgumentException("Illegal pattern character '" + c + "'") : "\\" + string.Join("\\", new string(c, n).ToCharArray()); break;
				}
				sb.Append(r);
				i += n;
			}
			return sb.ToString();
		}
		public string format(Date date)
		{
			DateTime utc = Date.toUtc(date.getTime());
			return TimeZoneInfo.ConvertTimeFromUtc(utc, zone.info).ToString(net(utc), CultureInfo.InvariantCulture);
		}
		public Date parse(string text)
		{
			DateTime d;
			string f = net(DateTime.UtcNow);
			// The text must match the whole pattern exactly, whereas Java's parse ignores any text
			// after the date.
			if (!DateTime.TryParseExact(text, f, CultureInfo.InvariantCulture, DateTimeStyles.None, out d) && !DateTime.TryParseExact(text, f.Replace("%", ""), CultureInfo.InvariantCulture, DateTimeStyles.None, out d))
				throw new ParseException("Unparseable date: \"" + text + "\"");
			return new Date(Date.toMillis(TimeZoneInfo.ConvertTimeToUtc(DateTime.SpecifyKind(d, DateTimeKind.Unspecified), zone.info)));
		}
	}
}
