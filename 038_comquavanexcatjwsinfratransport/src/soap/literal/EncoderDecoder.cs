using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyxmlparser;
using com.quavanex.catjwsinfra.catjwsitools.model;

namespace com.quavanex.catjwsinfra.transport.soap.literal
{
	/// <summary>
	/// Base of the literal codecs. A codec decodes one element: the parser engine calls
	/// startElement/characters/endElement for the element itself and startSubElement/endSubElement
	/// around each child, the child's codec leaving its value with context.setCurrentObject. It
	/// encodes a value in two passes: the first registers objects referenced more than once, the
	/// second writes the element content (the enclosing element's tags are written by the caller).
	/// The members default to doing nothing; the plain SAX calls are not used for codecs.
	/// The static codecs handle the simple types as XML Schema text.
	/// </summary>
	public abstract class EncoderDecoder : ISoapSerializable, ISoapDeserializable
	{
		/// <summary> True when the element being decoded carries xsi:nil="true". </summary>
		public bool _isNull;

		public virtual void startElement(string uri, string localName, ParserAttributes attributes, IDecodingContext context) { }
		public virtual void endElement(string uri, string localName, IDecodingContext context) { }
		public virtual ISaxParser startSubElement(string uri, string localName, ParserAttributes attributes, IDecodingContext context) { return this; }
		public virtual void endSubElement(string uri, string localName, IDecodingContext context) { }
		public virtual void serializeFirstPass(IType type, object value, IEncodingContext context) { }
		public virtual void serializeSecondPass(java.io.Writer writer, IType type, object value, NamespaceRegistry registry, IEncodingContext context) { }

		public virtual void startDocument() { }
		public virtual void endDocument() { }
		public virtual void startPrefixMapping(string prefix, string uri) { }
		public virtual void endPrefixMapping(string prefix) { }
		public virtual void startElement(string uri, string localName, string qName, ParserAttributes attributes) { }
		public virtual void endElement(string uri, string localName, string qName) { }
		public virtual void characters(char[] ch, int start, int length) { }
		public virtual string getSchemaLocation() { return null; }
		public virtual bool isNamespaceAware() { return true; }

		/// <summary>
		/// The value to write for a parameter: for an out or in/out parameter the value held by its
		/// holder (null holder, null value), otherwise the parameter itself.
		/// </summary>
		public static object dereference(object param, java.util.Set directions)
		{
			if (param == null || directions == null || !directions.contains(IParameter.Direction.OUT))
				return param;
			if (!(param is com.quavanex.catjwsinfra.catjwsitype.Holder))
				return param;
			java.lang.reflect.Method getValue = com.ms.vjsharp.lang.ObjectImpl.getClass(param).getMethod("getValue", new java.lang.Class[0]);
			return getValue.invoke(param, new object[0]);
		}

		public static readonly EncoderDecoder BooleanCoDec = new SimpleCoDec(s => s.Trim() == "true" || s.Trim() == "1", v => ((bool)v) ? "true" : "false");
		public static readonly EncoderDecoder ByteCoDec = new SimpleCoDec(s => sbyte.Parse(s.Trim(), System.Globalization.CultureInfo.InvariantCulture), v => ((sbyte)v).ToString(System.Globalization.CultureInfo.InvariantCulture));
		public static readonly EncoderDecoder ShortCoDec = new SimpleCoDec(s => short.Parse(s.Trim(), System.Globalization.CultureInfo.InvariantCulture), v => ((short)v).ToString(System.Globalization.CultureInfo.InvariantCulture));
		public static readonly EncoderDecoder IntegerCoDec = new SimpleCoDec(s => int.Parse(s.Trim(), System.Globalization.CultureInfo.InvariantCulture), v => ((int)v).ToString(System.Globalization.CultureInfo.InvariantCulture));
		public static readonly EncoderDecoder LongCoDec = new SimpleCoDec(s => long.Parse(s.Trim(), System.Globalization.CultureInfo.InvariantCulture), v => ((long)v).ToString(System.Globalization.CultureInfo.InvariantCulture));
		public static readonly EncoderDecoder FloatCoDec = new SimpleCoDec(s => parseFloating(s), v => float.IsNaN((float)v) || float.IsInfinity((float)v) ? formatFloating((float)v) : ((float)v).ToString("R", System.Globalization.CultureInfo.InvariantCulture), true);
		public static readonly EncoderDecoder DoubleCoDec = new SimpleCoDec(s => parseFloating(s), v => formatFloating((double)v));
		public static readonly EncoderDecoder StringCoDec = new SimpleCoDec(s => s, v => Util.encodeValue((string)v), false, true);
		public static readonly EncoderDecoder ByteArrayCoDec = new SimpleCoDec(s => Util.base64(s.Trim()), v => Util.base64((sbyte[])v));
		public static readonly EncoderDecoder CalendarCoDec = new SimpleCoDec(s => parseDateTime(s.Trim()), v => formatDateTime((java.util.Calendar)v));

		private static object parseFloating(string s)
		{
			s = s.Trim();
			if (s == "INF") return double.PositiveInfinity;
			if (s == "-INF") return double.NegativeInfinity;
			if (s == "NaN") return double.NaN;
			return double.Parse(s, System.Globalization.CultureInfo.InvariantCulture);
		}

		private static string formatFloating(double d)
		{
			if (double.IsPositiveInfinity(d)) return "INF";
			if (double.IsNegativeInfinity(d)) return "-INF";
			if (double.IsNaN(d)) return "NaN";
			return d.ToString("R", System.Globalization.CultureInfo.InvariantCulture);
		}

		/// <summary>xsd:dateTime in UTC, with milliseconds: 2024-05-01T10:20:30.000Z.</summary>
		private static string formatDateTime(java.util.Calendar calendar)
		{
			java.text.SimpleDateFormat format = new java.text.SimpleDateFormat("yyyy-MM-dd'T'HH:mm:ss.SSS'Z'");
			format.setTimeZone(java.util.TimeZone.getTimeZone("GMT"));
			return format.format(calendar.getTime());
		}

		private static object parseDateTime(string text)
		{
			System.DateTimeOffset parsed = System.Xml.XmlConvert.ToDateTimeOffset(text);
			java.util.GregorianCalendar calendar = new java.util.GregorianCalendar();
			calendar.setTimeZone(java.util.TimeZone.getTimeZone("GMT"));
			calendar.setTime(new java.util.Date(parsed.ToUnixTimeMilliseconds()));
			return calendar;
		}

		/// <summary>
		/// A codec of a simple type: the element text is parsed into the value, the value is
		/// written as text.
		/// </summary>
		private class SimpleCoDec : EncoderDecoder
		{
			private readonly System.Func<string, object> _parse;
			private readonly System.Func<object, string> _format;
			private readonly bool _single;
			private readonly bool _keepEmpty;
			private System.Text.StringBuilder _text = new System.Text.StringBuilder();

			public SimpleCoDec(System.Func<string, object> parse, System.Func<object, string> format, bool single = false, bool keepEmpty = false)
			{
				_parse = parse;
				_format = format;
				_single = single;
				_keepEmpty = keepEmpty;
			}

			public override void startElement(string uri, string localName, ParserAttributes attributes, IDecodingContext context)
			{
				_isNull = context.isNullValue(attributes);
				_text.Length = 0;
			}

			public override void characters(char[] ch, int start, int length)
			{
				_text.Append(ch, start, length);
			}

			public override void endElement(string uri, string localName, IDecodingContext context)
			{
				string text = _text.ToString();
				if (_isNull || (text.Trim().Length == 0 && !_keepEmpty))
				{
					context.setCurrentObject(null);
					return;
				}
				object value = _parse(text);
				context.setCurrentObject(_single ? (object)(float)(double)value : value);
			}

			public override void serializeSecondPass(java.io.Writer writer, IType type, object value, NamespaceRegistry registry, IEncodingContext context)
			{
				writer.write(_format(clr(value)));
			}

			/// <summary>The CLR value of a Java box (the array codec writes elements as java.lang boxes).</summary>
			private static object clr(object v)
			{
				switch (v)
				{
					case java.lang.Integer i: return i.intValue();
					case java.lang.Long l: return l.longValue();
					case java.lang.Short s: return s.shortValue();
					case java.lang.Byte b: return b.byteValue();
					case java.lang.Float f: return f.floatValue();
					case java.lang.Double d: return d.doubleValue();
					case java.lang.Boolean z: return z.booleanValue();
				}
				return v;
			}
		}
	}
}
