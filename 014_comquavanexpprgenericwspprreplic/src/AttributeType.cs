using System;
using com.ms.vjsharp.cor;

namespace com.quavanex.pprgenericws.pprreplica
{
 
	using CATIMonitor				= com.quavanex.catjsystem.catjsymonitor.CATIMonitor; 
	using Util						= com.quavanex.catjsystem.catjsyxmlparser.Util;  
	using System.Runtime.CompilerServices;

	
	/// <summary>
	/// The AttributeType class represents the type of attributes.
	/// The predefined types are Integer, Double, String, Date (yyyy-MM-ddTHH:mm:ss.SSS),
	/// Boolean, Binary, Relationship, BinaryRelationship, Short, Long and Float.
	/// Each type is registered under its XSD type and converts values
	/// to and from their string representation.
	/// </summary>

	public abstract class AttributeType 
	{

		/// <summary>
		/// Used in the constructor, so it must be ready before the first predefined type below is
		/// created.
		/// </summary>
		private static 	CATIMonitor 	mon = com.quavanex.catjsystem.catjsymonitor.CATMonitorInitializer.getMonitor(typeof(AttributeType));
		/// <summary>
		/// Holds every type in the order it was created, which is the order getAttributeTypes
		/// returns.
		/// </summary>
		private static 	java.util.Vector 					registeredAttributeTypes;
		/// <summary>
		/// Maps each XSD type name to its single registered instance.
		/// </summary>
		private static 	java.util.Hashtable 				hashRegisteredAttributeTypes;
		/// <summary>
		/// One calendar shared by all Date conversions.
		/// </summary>
		private	static	java.util.GregorianCalendar			calendar = new java.util.GregorianCalendar();

		/// <summary>
		/// Constructs a new AttributeType.
		/// </summary>
		public AttributeType() 
		{
			// Runs in the base constructor, before any subclass field initializer. getName and
			// getXsdType must therefore return constants and not use subclass state.
			if( mon.isTracing(15) )
				mon.traceText("AttributeType init "+ getName());
			// The collections are created lazily by the first type built. Static field
			// initializers do not cover them.
			if (registeredAttributeTypes == null)
			{
				registeredAttributeTypes = new java.util.Vector();
				hashRegisteredAttributeTypes = new java.util.Hashtable();
			}
			// check Xsd
			string xsd = getXsdType();
			// The XSD name must be non-empty and must not change when passed through
			// Util.encodeValue, so it can be written into XML as it is.
			if (xsd == null || xsd.Length == 0 || !Util.encodeValue(xsd).Equals(xsd))
				throw new java.lang.RuntimeException("AttributeType error: " + xsd + " is invalid");
			// check if xsd is not already registered
			if (getAttributeTypeFromXsd(xsd) != null)
				throw new java.lang.RuntimeException("AttributeType error: " + xsd + " already registered");
			// register the attribute type
			registeredAttributeTypes.addElement(this);
			// Each construction registers the new instance. A second instance of the same type has
			// the same XSD name and throws, so each type exists once.
			hashRegisteredAttributeTypes.put(xsd, this);
		}

		/// <summary>
		/// Gets the type name of the attribute.
		/// </summary>
		public abstract string getName();
		

		/// <summary>
		/// Test whether a given java object is valid for this attribute type.
		/// </summary>
		/// <param name="bMulti">
		/// tells whether object is an array or not.</param>
		/// <param name="obj">
		/// the object to test</param>
		public abstract bool isValidObject(bool bMulti, object obj);
		

		/// <summary>
		/// Test whether a given java object verifies a length constraint for this attribute type.
		/// </summary>
		/// <param name="bMulti">
		/// tells whether object is an array or not.</param>
		/// <param name="length">
		/// the length constraint</param>
		/// <param name="obj">
		/// the object to test</param>
		public virtual bool isLengthConstraintVerified(bool bMulti, int length, object obj)
		{
			// By default there is no length limit. Only String, Binary and BinaryRelationship
			// override this check.
			return true;
		}

		/// <summary>
		/// Gets the schema type of that attribute.
		/// Refers to xsd definition.
		/// </summary>
		public abstract string getXsdType();


		/// <summary>
		/// Gets an object for that attribute.
		/// </summary>
		public abstract object getObjectFromString(string str);

		/// <summary>
		/// Gets an array of object for that attribute.
		/// </summary>
		public abstract object getObjectFromStrings(string[] str);


		/// <summary>
		/// Gets a string representation for that attribute.
		/// </summary>
		public abstract string getStringFromObject(object obj);

		/// <summary>
		/// Gets a string array representation for that attribute.
		/// </summary>
		public abstract string[] getStringsFromObject(object obj);

		/// <summary>
		/// Gets the attribute type from its Xml schema equivalent.
		/// </summary>
		/// <param name="xsd">
		/// Schema for that attribute type.</param>
		[JavaFlags(12)]		public static AttributeType getAttributeTypeFromXsd(string xsd) 
		{
			// Returns null for an XSD name that is not registered.
			return (AttributeType) hashRegisteredAttributeTypes.@get(xsd);
		}

		/// <summary>
		/// Gets Registered AttributeTypes.
		/// </summary>
		[JavaFlags(8)]		public static java.util.Enumeration getAttributeTypes() 
		{
			// Returns an enumeration over the live list, in the order the types were created.
			return registeredAttributeTypes.elements();
		}

		// Predefined Attribute Types

		public static readonly AttributeType Integer = new AttributeType.IntegerType(); 
		/// <summary>
		/// These static initializers run in the order written, which sets the registration order:
		/// Integer first, Float last.
		/// </summary>
		public static readonly AttributeType Double = new AttributeType.DoubleType(); 
		public static readonly AttributeType String = new AttributeType.StringType(); 
		public static readonly AttributeType Date = new AttributeType.DateType(); 
		public static readonly AttributeType Boolean = new AttributeType.BooleanType(); 
		public static readonly AttributeType Binary = new AttributeType.BinaryType(); 
		public static readonly AttributeType Relationship = new AttributeType.RelationshipType(); 
		public static readonly AttributeType BinaryRelationship = new AttributeType.BinaryRelationshipType();

		// New AttributeType for v5

		public static readonly AttributeType Short = new AttributeType.ShortType(); 
		public static readonly AttributeType Long = new AttributeType.LongType(); 
		public static readonly AttributeType Float = new AttributeType.FloatType(); 

		/// <summary>
		/// The Integer attribute class.
		/// </summary>
		[JavaFlags(32)]
		[InnerAttribute()]		public class IntegerType : AttributeType 
		{

			/// <summary>
			/// Gets the name of the type.
			/// </summary>
			public override string getName() 
			{
				return "Integer";
			}

			/// <summary>
			/// Gets an Schemaxsds type for that attribute.
			/// </summary>
			public override string getXsdType() 
			{
				return "xs:int";
			}
			

			/// <summary>
			/// Test whether a given object is valid.
			/// </summary>
			/// <param name="bMulti">
			/// Whether object represents a list of Integers or not.</param>
			/// <param name="obj">
			/// The object to test.</param>
			public override bool isValidObject(bool bMulti, object obj) 
			{
				// A single value is a boxed java.lang.Integer, while a multi value is a primitive
				// int[], not an array of boxes. A null obj gives false.
				return (bMulti) ? obj is int[] : obj is java.lang.Integer;
			}
			
			/// <summary>
			/// Creates an integer object.
			/// </summary>
			/// <param name="str">
			/// The string of the value.</param>
			public override object getObjectFromString(string str) 
			{		
				// Throws a NumberFormatException on text that is not an integer or is out of
				// range.
				return new java.lang.Integer(str);
			}

			/// <summary>
			/// Gets an array of integer object.
			/// </summary>
			/// <param name="str">
			/// The string array of values.</param>
			public override object getObjectFromStrings(string[] str) 
			{
				// One bad entry throws and the whole array is lost.
				int[] intValues = new int[str.Length];
				
				for (int i = 0; i < str.Length; i ++) 
					intValues[i] = java.lang.Integer.parseInt(str[i]);
		
				return intValues;
			}
			
			/// <summary>
			/// Gets the string value of an integer.
			/// </summary>
			/// <param name="obj">
			/// The object containing an integer.</param>
			public override string getStringFromObject(object obj) 
			{ 
				return ((java.lang.Integer) obj).ToString();
			}

			/// <summary>
			/// Gets the string values of an array of integers.
			/// </summary>
			/// <param name="obj">
			/// The object containing an array of integers.</param>
			public override string[] getStringsFromObject(object obj) 
			{
				int[] intValues =  (int[]) obj;
				
				string[] str = new string[intValues.Length];
				
				for (int i = 0; i < intValues.Length; i ++) 
					str[i] = java.lang.Integer.toString(intValues[i]);
		
				return str;
			}
		}

		/// <summary>
		/// The Double attribute class.
		/// </summary>
		[JavaFlags(32)]
		[InnerAttribute()]		public class DoubleType : AttributeType 
		{

			/// <summary>
			/// Gets the name of the type.
			/// </summary>
			public override string getName() 
			{
				return "Double";
			}

			/// <summary>
			/// Gets an Schemaxsds type for that attribute.
			/// </summary>
			public override string getXsdType() 
			{
				return "xs:double";
			}
			

			/// <summary>
			/// Test whether a given object is valid.
			/// </summary>
			/// <param name="bMulti">
			/// Whether object represents a list of Doubles or not.</param>
			/// <param name="obj">
			/// The object to test.</param>
			public override bool isValidObject(bool bMulti, object obj) 
			{
				return (bMulti) ? obj is double[] : obj is java.lang.Double;
			}
			
			/// <summary>
			/// Creates a double object.
			/// </summary>
			/// <param name="str">
			///  The string of the value.</param>
			public override object getObjectFromString(string str) 
			{
				double d;
				// The special values are matched exactly and are case-sensitive. For example,
				// "infinity" goes to the Java parser.
				if( str.Equals("Infinity") )
					d = System.Double.PositiveInfinity;
				else if( str.Equals("-Infinity") )
					d = System.Double.NegativeInfinity;
				else if( str.Equals("NaN") )
					d = System.Double.NaN;
				else
					d = java.lang.Double.valueOf(str).doubleValue();

				return new java.lang.Double(d);
			}

			/// <summary>
			/// Gets an array of double object.
			/// </summary>
			/// <param name="str">
			/// The string array of values.</param>
			public override object getObjectFromStrings(string[] str) 
			{
				// Uses the same special-value rules as the single-value method, applied to each
				// entry.
				double[] val = new double[str.Length];
				for (int i = 0; i < str.Length; i++)
					if( str[i].Equals("Infinity") )
						val[i] = System.Double.PositiveInfinity;
					else if( str[i].Equals("-Infinity") )
						val[i] = System.Double.NegativeInfinity;
					else if( str[i].Equals("NaN") )
						val[i] = System.Double.NaN;
					else
						val[i] = java.lang.Double.valueOf(str[i]).doubleValue();

				return val;
			}
			
			/// <summary>
			/// Gets the string value of a double.
			/// </summary>
			/// <param name="obj">
			/// The object containing an double.</param>
			public override string getStringFromObject(object obj) 
			{
				// Relies on the boxed value's own ToString for the text form.
				return obj.ToString();
			}

			/// <summary>
			/// Gets the string values of an array of double.
			/// </summary>
			/// <param name="obj">
			/// The object containing an array of double.</param>
			public override string[] getStringsFromObject(object obj) 
			{
				double[] dblValues =  (double[]) obj;
				
				string[] str = new string[dblValues.Length];
				
				for (int i = 0; i < dblValues.Length; i ++) 
					str[i] = java.lang.Double.toString(dblValues[i]);
		
				return str;
			}
		}


		/// <summary>
		/// The String attribute class.
		/// </summary>
		[InnerAttribute()]
		[JavaFlags(32)]		public class StringType : AttributeType 
		{

			/// <summary>
			/// Gets the name of that type.
			/// </summary>
			public override string getName() 
			{
				return "String";
			}
				
			/// <summary>
			/// Gets an Schemaxsds type for that attribute.
			/// </summary>
			public override string getXsdType() 
			{
				return "xs:string";
			}
			

			/// <summary>
			/// Test whether a given object is valid.
			/// </summary>
			/// <param name="bMulti">
			/// Whether object represents a list of Strings or not.</param>
			/// <param name="obj">
			/// The object to test.</param>
			public override bool isValidObject(bool bMulti, object obj) 
			{
				// A null obj gives false in both cases.
				return (bMulti) ? obj is string[] : obj is string;
			}
			
			/// <summary>
			/// Creates a string object.
			/// </summary>
			/// <param name="str">
			/// The string of the value.</param>
			public override object getObjectFromString(string str) 
			{
				// The text is the value as it is, and the array below is the same array, not a
				// copy.
				return str;
			}

			/// <summary>
			/// Gets an array of string.
			/// </summary>
			/// <param name="str">
			/// The string array of values.</param>
			public override object getObjectFromStrings(string[] str) 
			{
				return str;
			}
			
			/// <summary>
			/// Gets the string value of a string.
			/// </summary>
			/// <param name="obj">
			/// The object containing a string.</param>
			public override string getStringFromObject(object obj) 
			{
				return (string) obj;
			}

			/// <summary>
			/// Gets the string values of an array of string.
			/// </summary>
			/// <param name="obj">
			/// The object containing an array of string.</param>
			public override string[] getStringsFromObject(object obj) 
			{
				return (string[]) obj;
			}
			

			/// <summary>
			/// Test whether a given java object verifies a length constraint for this attribute type.
			/// </summary>
			/// <param name="bMulti">
			/// Tells whether object is an array or not.</param>
			/// <param name="length">
			/// The length constraint</param>
			/// <param name="obj">
			/// The object to test</param>
			public override bool isLengthConstraintVerified(bool bMulti, int length, object obj)
			{
				// Length is counted in characters. A null string, or a null element in the array,
				// throws.
				if( bMulti )
				{
					string[] strings = (string[]) obj;
					for( int i=0 ; i<strings.Length ; i++ )
						if( strings[i].Length > length )
							return false;

					return true;
				}
				else
				{
					string str = (string) obj;
					return (str.Length <= length);
				}
			}

		}


		/// <summary>
		/// The Date attribute class.
		/// </summary>
		[JavaFlags(32)]
		[InnerAttribute()]		public class DateType : AttributeType 
		{

			/// <summary>
			/// Gets the name of that type.
			/// </summary>
			public override string getName() 
			{
				return "Date";
			}
				
			/// <summary>
			/// Gets an Schemaxsds type for that attribute.
			/// </summary>
			public override string getXsdType() 
			{
				return "xs:dateTime";
			}


			/// <summary>
			/// Test whether a given object is valid.
			/// </summary>
			/// <param name="bMulti">
			/// Whether object represents a list of Dates or not.</param>
			/// <param name="obj">
			/// The object to test.</param>
			public override bool isValidObject(bool bMulti, object obj) 
			{
				// A single value is java.util.Date and a multi value is Date[].
				return (bMulti) ? obj is java.util.Date[] : obj is java.util.Date;
			}
			
			/// <summary>
			/// Creates an Date object.
			/// </summary>
			/// <param name="sdate">
			/// The string of the value.</param>
			[MethodImpl(MethodImplOptions.Synchronized)]			public override object getObjectFromString(string sdate) 
			{
				// Reads fixed positions of yyyy-MM-ddTHH:mm:ss.SSS, with 48 being the code of '0'.
				// The separators are not checked. A string shorter than 23 characters throws. For
				// example, "2004-03-07T09:05:01.042" gives year 2004, month 3, day 7 and 42 ms.
				int year =  (sdate[0] -48) * 1000 + 
							(sdate[1] -48) * 100  + 
							(sdate[2] -48) * 10   +
							(sdate[3] -48);
				int month = (sdate[5] -48) * 10   +
							(sdate[6] -48);
				int date =  (sdate[8] -48) * 10   +
							(sdate[9] -48);
				int hour =  (sdate[11]-48) * 10   +
							(sdate[12]-48);
				int minute =(sdate[14]-48) * 10   + 
							(sdate[15]-48);
				int second =(sdate[17]-48) * 10   +
							(sdate[18]-48);
				int msecond = (sdate[20]-48) * 100 +
							(sdate[21]-48) * 10 +
							(sdate[22]-48);
				// Calendar months count from zero, so month 3 is passed as 2.
				calendar.set( year, month-1, date, hour, minute, second );
				// The milliseconds are set separately because the six-argument set does not take
				// them.
				calendar.set( java.util.Calendar.MILLISECOND, msecond );
				// Uses the shared calendar's time zone for the result.
				return calendar.getTime();
			}


			/// <summary>
			/// Gets an array of Date object.
			/// </summary>
			/// <param name="str">
			/// The string array of values.</param>
			public override object getObjectFromStrings(string[] str) 
			{
				java.util.Date[] val =  new java.util.Date[str.Length];
				for (int i = 0; i < val.Length; i ++) 
					val[i] = (java.util.Date) getObjectFromString( str[i] );
				
				return val;
			}


			/// <summary>
			/// Gets the string value of a date.
			/// </summary>
			/// <param name="obj">
			/// The object containing an Date.</param>
			[MethodImpl(MethodImplOptions.Synchronized)]			public override string getStringFromObject(object obj) 
			{
				// Synchronized because it changes the shared calendar.
				calendar.setTime((java.util.Date) obj);
				int year = calendar.get(java.util.Calendar.YEAR);
				// Adds back the month that Calendar counts from zero, so MONTH 2 is written as
				// "03".
				int month = calendar.get(java.util.Calendar.MONTH) + 1;
				int date = calendar.get(java.util.Calendar.DATE);
				int hour = calendar.get(java.util.Calendar.HOUR_OF_DAY);
				int minute = calendar.get(java.util.Calendar.MINUTE);
				int second = calendar.get(java.util.Calendar.SECOND);
				int msecond = calendar.get(java.util.Calendar.MILLISECOND);
				// The output is always 23 characters: yyyy-MM-ddTHH:mm:ss.SSS.
				java.lang.StringBuffer  strBuf = new java.lang.StringBuffer(23);
				char digit;
				char digitFollowed;
				char digitPreceded;
				char yearUnits;
				// The year is split into digits from the right. For 2004: units 4, then 200 gives
				// 0, then 20 gives 0, and 20/10 gives 2, making "2004". Years of 10000 or more put
				// a non-digit in the first position.
				yearUnits = (char)(year % 10 + 48);
				year = year/10;
				digitFollowed = (char)(year %10 + 48);
				year = year/10;
				digit = (char)(year %10 + 48 );
				digitPreceded = (char)(year / 10 + 48);
				strBuf.append(digitPreceded).append(digit).append(digitFollowed).append(yearUnits).append('-');
				digit = (char)(month % 10 +48);
				digitPreceded = (char)(month / 10 + 48 );
				strBuf.append(digitPreceded).append(digit).append('-');
				digit =  (char)(date % 10 + 48);
				digitPreceded = (char)(date / 10 +48 );
				strBuf.append(digitPreceded).append(digit).append('T');
				digit = (char)(hour % 10 + 48);
				digitPreceded = (char)(hour / 10 + 48);
				strBuf.append(digitPreceded).append(digit).append(':');
				digit = (char)(minute % 10 + 48);
				digitPreceded = (char)(minute / 10 + 48);
				strBuf.append(digitPreceded).append(digit).append(':');
				digit =  (char)(second % 10 + 48);
				digitPreceded = (char)(second / 10 + 48);
				strBuf.append(digitPreceded).append(digit).append('.');
				// The milliseconds are padded to three digits. For example, 42 gives 2, then 4,
				// then 0, which is written as "042".
				digitFollowed = (char)(msecond % 10 + 48);
				msecond = msecond/10;
				digit = (char)(msecond % 10 + 48);
				digitPreceded = (char)(msecond / 10 + 48);
				strBuf.append(digitPreceded).append(digit).append(digitFollowed);
				return strBuf.ToString();
			}
			
			/// <summary>
			/// Gets the string values of an array of Date.
			/// </summary>
			/// <param name="obj">
			/// The object containing an array of Date.</param>
			public override string[] getStringsFromObject(object obj) 
			{
				java.util.Date[] val = (java.util.Date[]) obj;
				
				string[] str = new string[val.Length];
				
				for (int i = 0; i < val.Length; i ++) 
					str[i] = getStringFromObject( val[i] );
		
				return str;
			}

		}

		/// <summary>
		/// The Boolean attribute class.
		/// </summary>
		[InnerAttribute()]
		[JavaFlags(32)]		public class BooleanType : AttributeType 
		{

			/// <summary>
			/// Gets the name of that type.
			/// </summary>
			public override string getName() 
			{
				return "Boolean";
			}
				
			/// <summary>
			/// Gets an Schemaxsds type for that attribute.
			/// </summary>
			public override string getXsdType() 
			{
				return "xs:boolean";
			}


			/// <summary>
			/// Test whether a given object is valid.
			/// </summary>
			/// <param name="bMulti">
			/// Whether object represents a list of Boolean or not.</param>
			/// <param name="obj">
			/// The object to test.</param>
			public override bool isValidObject(bool bMulti, object obj) 
			{
				// A single value is a boxed java.lang.Boolean and a multi value is a primitive
				// bool[].
				return (bMulti) ? obj is bool[] : obj is java.lang.Boolean;
			}
			
			/// <summary>
			/// Creates a boolean object.
			/// </summary>
			/// <param name="str">
			/// The string of the value.</param>
			public override object getObjectFromString(string str) 
			{
				// Only "true", in any case, gives TRUE. Null and any other text give FALSE and
				// never throw.
				return (str!=null && string.Equals(str, "true", StringComparison.OrdinalIgnoreCase)) ? java.lang.Boolean.TRUE : java.lang.Boolean.FALSE;
			}
			
			/// <summary>
			/// Gets an array of boolean object.
			/// </summary>
			/// <param name="str">
			/// The string array of values.</param>
			public override object getObjectFromStrings(string[] str) 
			{
				bool[] val = new bool[str.Length];
				
				for (int i = 0; i < str.Length; i ++) 
					val[i] = str[i]==null ? false : str[i].ToLower().Equals("true");
		
				return val;
			}
			
			/// <summary>
			/// Gets the string value of a boolean.
			/// </summary>
			/// <param name="obj">
			/// The object containing a boolean.</param>
			public override string getStringFromObject(object obj) 
			{
				java.lang.Boolean val = (java.lang.Boolean) obj;
				
				return val.ToString();
			}
			
			/// <summary>
			/// Gets the string values of an array of Boolean.
			/// </summary>
			/// <param name="obj">
			/// The object containing an array of Boolean.</param>
			public override string[] getStringsFromObject(object obj) 
			{
				bool[] val =  (bool[]) obj;
				
				string[] str = new string[val.Length];
				
				for (int i = 0; i < val.Length; i ++) 
					str[i] = (val[i]) ? "true" : "false";
		
				return str;
			}
		}


		/// <summary>
		/// The Binary attribute class.
		/// </summary>
		[InnerAttribute()]
		[JavaFlags(32)]		public class BinaryType : AttributeType 
		{

			/// <summary>
			/// Gets the name of that type.
			/// </summary>
			public override string getName() 
			{
				return "Binary";
			}
				
			/// <summary>
			/// Gets an Schemaxsds type for that attribute.
			/// </summary>
			public override string getXsdType() 
			{
				return "xs:base64Binary";
			}


			/// <summary>
			/// Test whether a given object is valid.
			/// </summary>
			/// <param name="bMulti">
			/// Whether object represents a list of Byte[] or not.</param>
			/// <param name="obj">
			/// The object to test.</param>
			public override bool isValidObject(bool bMulti, object obj) 
			{
				// A multi value is an object[] whose elements are each sbyte[]. A null element
				// makes the check fail. A non-array obj throws a cast exception.
				if( bMulti )
				{
					object[] val = (object[]) obj;
					for( int i=0 ; i<val.Length ; i++ )
						if( ! (val[i] is sbyte[]) )
							return false;
					return true;
				}
				return (obj is sbyte[]);
			}

			/// <summary>
			/// Gets an object and convert a base64 string.
			/// </summary>
			public override object getObjectFromString(string str) 
			{
				// Decodes base64 text to the byte value through Util.
				return Util.base64(str);
			}
			
			/// <summary>
			/// Gets an object and convert an array base64 array strings.
			/// </summary>
			public override object getObjectFromStrings(string[] str) 
			{
				object[] val = new object[ str.Length ];
				
				for (int i = 0; i < val.Length; i ++) 
					val[i] = getObjectFromString( str[i] );
		
				return val;
			}
			
			/// <summary>
			/// Gets the base64 string value of a Byte[].
			/// </summary>
			/// <param name="obj">
			/// The object containing a Sbyte [].</param>
			public override string getStringFromObject(object obj) 
			{
				return Util.base64( (sbyte[]) obj );
			}
			
			/// <summary>
			/// Gets an array of base64 string of an array of Byte[].
			/// </summary>
			public override string[] getStringsFromObject(object obj) 
			{
				object[] val =  (object[]) obj;
				
				string[] str = new string[val.Length];
				
				for (int i = 0; i < val.Length; i ++) 
					str[i] = getStringFromObject(val[i]);
		
				return str;
			}
			

			/// <summary>
			/// Test whether a given java object verifies a length constraint for this attribute type.
			/// </summary>
			/// <param name="bMulti">
			/// Tells whether object is an array or not.</param>
			/// <param name="length">
			/// The length constraint</param>
			/// <param name="obj">
			/// The object to test</param>
			public override bool isLengthConstraintVerified(bool bMulti, int length, object obj)
			{
				if( bMulti )
				{
					object[] val = (object[]) obj;
					for( int i=0 ; i<val.Length ; i++ )
					{
						// The limit applies to the byte count of each element, not to the length
						// of the base64 text.
						sbyte[] bytes = (sbyte[]) val[i];
						if( bytes.Length > length )
							return false;
					}
					return true;
				}
				else
				{
					sbyte[] bytes = (sbyte[]) obj;
					return (bytes.Length <= length);
				}
			}
		}


		/// <summary>
		/// The Relationship attribute class.
		/// </summary>
		[InnerAttribute()]
		[JavaFlags(32)]		public class RelationshipType : AttributeType 
		{

			/// <summary>
			/// Gets the name of that type.
			/// </summary>
			public override string getName() 
			{
				return "Relationship";
			}
				
			/// <summary>
			/// Gets an Schemaxsds type for that attribute.
			/// </summary>
			public override string getXsdType() 
			{
				return "xs:IDREF";
			}


			/// <summary>
			/// Test whether a given object is valid.
			/// </summary>
			/// <param name="bMulti">
			/// Whether object represents a list of Relationships or not.</param>
			/// <param name="obj">
			/// The object to test.</param>
			public override bool isValidObject(bool bMulti, object obj) 
			{
				// A Relationship value is an Instance or an Instance[].
				return (bMulti) ? obj is Instance[] : obj is Instance;
			}
			
			/// <summary>
			/// Gets an object from a string.</summary>
			public override object getObjectFromString(string str) 
			{
				// A Relationship has no text form here. All four conversions return null, so
				// callers must handle it apart from the others.
				return null;
			}
			
			/// <summary>
			/// Gets an object array from a string array.
			/// </summary>
			public override object getObjectFromStrings(string[] str) 
			{
				return null;
			}
			
			/// <summary>
			/// Gets the string value of a Relationship.
			/// </summary>
			public override string getStringFromObject(object obj) 
			{
				return null;
			}
			
			/// <summary>
			/// Gets array of string from a Relationship array.
			/// </summary>
			public override string[] getStringsFromObject(object obj) 
			{
				return null;
			}
		}

		/// <summary>
		/// The Binary Relationship attribute class.
		/// </summary>
		[JavaFlags(32)]
		[InnerAttribute()]		public class BinaryRelationshipType : AttributeType 
		{

			/// <summary>
			/// Gets the name of that type.
			/// </summary>
			public override string getName() 
			{
				return "BinaryRelationship";
			}
				
			/// <summary>
			/// Gets an Schemaxsds type for that attribute.
			/// </summary>
			public override string getXsdType() 
			{
				// The hexBinary form is used for this type's text form.
				return "xs:hexBinary";
			}


			/// <summary>
			/// Test whether a given object is valid.
			/// </summary>
			/// <param name="bMulti">
			/// Whether object represents a list of Byte[] or not.</param>
			/// <param name="obj">
			/// The object to test.</param>
			public override bool isValidObject(bool bMulti, object obj) 
			{
				if( bMulti )
				{
					object[] val = (object[]) obj;
					for( int i=0 ; i<val.Length ; i++ )
						if( ! (val[i] is sbyte[]) )
							return false;
					return true;
				}
				return (obj is sbyte[]);
			}

			/// <summary>
			/// Gets an object and convert a hexadecimal string.
			/// </summary>
			public override object getObjectFromString(string str) 
			{
				// Decodes hexadecimal text to the byte value through Util.
				return Util.hexa(str);
			}
			
			/// <summary>
			/// Gets an object and convert an array of hexadecimal strings.
			/// </summary>
			public override object getObjectFromStrings(string[] str) 
			{
				object[] val = new object[ str.Length ];
				
				for (int i = 0; i < val.Length; i ++) 
					val[i] = getObjectFromString( str[i] );
		
				return val;
			}
			
			/// <summary>
			/// Gets the hexadecimal string of a Byte[].
			/// </summary>
			/// <param name="obj">
			/// The object containing a Binary Relationship.</param>
			public override string getStringFromObject(object obj) 
			{
				return Util.hexa( (sbyte[]) obj );
			}
			
			/// <summary>
			/// Gets the array of hexadecimal string of an array of Byte[].
			/// </summary>
			public override string[] getStringsFromObject(object obj) 
			{
				object[] val =  (object[]) obj;
				
				string[] str = new string[val.Length];
				
				for (int i = 0; i < val.Length; i ++) 
					str[i] = getStringFromObject(val[i]);
		
				return str;
			}
			

			/// <summary>
			/// Test whether a given java object verifies a length constraint for this attribute type.
			/// </summary>
			/// <param name="bMulti">
			/// Tells whether object is an array or not.</param>
			/// <param name="length">
			/// The length constraint</param>
			/// <param name="obj">
			/// The object to test</param>
			public override bool isLengthConstraintVerified(bool bMulti, int length, object obj)
			{
				if( bMulti )
				{
					object[] val = (object[]) obj;
					for( int i=0 ; i<val.Length ; i++ )
					{
						// Counts bytes, not hex characters. For example, "0A1B" is 2 bytes.
						sbyte[] bytes = (sbyte[]) val[i];
						if( bytes.Length > length )
							return false;
					}
					return true;
				}
				else
				{
					sbyte[] bytes = (sbyte[]) obj;
					return (bytes.Length <= length);
				}
			}

		}
	
		/// <summary>
		/// The Short attribute class.
		/// </summary>
		[JavaFlags(32)]
		[InnerAttribute()]		public class ShortType : AttributeType 
		{

			/// <summary>
			/// Gets the name of the type.
			/// </summary>
			public override string getName() 
			{
				return "Short";
			}

			/// <summary>
			/// Gets an Schemaxsds type for that attribute.
			/// </summary>
			public override string getXsdType() 
			{
				return "xs:short";
			}
			

			/// <summary>
			/// Test whether a given object is valid.
			/// </summary>
			/// <param name="bMulti">
			/// Whether object represents a list of Shorts or not.</param>
			/// <param name="obj">
			/// The object to test.</param>
			public override bool isValidObject(bool bMulti, object obj) 
			{
				// A single value is a boxed java.lang.Short and a multi value is a primitive
				// short[].
				return (bMulti) ? obj is short[] : obj is java.lang.Short;
			}
			
			/// <summary>
			/// Creates a Short object.
			/// </summary>
			/// <param name="str">
			/// The string of the value.</param>
			public override object getObjectFromString(string str) 
			{		
				// Text outside the short range throws a NumberFormatException.
				return new java.lang.Short(str);
			}

			/// <summary>
			/// Gets an array of Short object.
			/// </summary>
			/// <param name="str">
			/// The string array of values.</param>
			public override object getObjectFromStrings(string[] str) 
			{
				short[] shortValues = new short[str.Length];
				
				for (int i = 0; i < str.Length; i ++) 
					shortValues[i] = java.lang.Short.parseShort(str[i]);
		
				return shortValues;
			}
			
			/// <summary>
			/// Gets the string value of a Short.
			/// </summary>
			/// <param name="obj">
			/// The object containing an Short.</param>
			public override string getStringFromObject(object obj) 
			{ 
				return ((java.lang.Short) obj).ToString();
			}

			/// <summary>
			/// Gets the string values of an array of Shorts.
			/// </summary>
			/// <param name="obj">
			/// The object containing an array of shorts.</param>
			public override string[] getStringsFromObject(object obj) 
			{
				short[] shortValues =  (short[]) obj;
				
				string[] str = new string[shortValues.Length];
				
				for (int i = 0; i < shortValues.Length; i ++) 
					str[i] = java.lang.Short.toString(shortValues[i]);
		
				return str;
			}
		}

		/// <summary>
		/// The Long attribute class.
		/// </summary>
		[InnerAttribute()]
		[JavaFlags(32)]		public class LongType : AttributeType 
		{

			/// <summary>
			/// Gets the name of the type.
			/// </summary>
			public override string getName() 
			{
				return "Long";
			}

			/// <summary>
			/// Gets an Schemaxsds type for that attribute.
			/// </summary>
			public override string getXsdType() 
			{
				return "xs:long";
			}
			

			/// <summary>
			/// Test whether a given object is valid.
			/// </summary>
			/// <param name="bMulti">
			/// Whether object represents a list of Longs or not.</param>
			/// <param name="obj">
			/// The object to test.</param>
			public override bool isValidObject(bool bMulti, object obj) 
			{
				// A single value is a boxed java.lang.Long and a multi value is a primitive
				// long[].
				return (bMulti) ? obj is long[] : obj is java.lang.Long;
			}
			
			/// <summary>
			/// Creates an Long object.
			/// </summary>
			/// <param name="str">
			/// The string of the value.</param>
			public override object getObjectFromString(string str) 
			{		
				return new java.lang.Long(str);
			}

			/// <summary>
			/// Gets an array of Long object.
			/// </summary>
			/// <param name="str">
			/// The string array of values.</param>
			public override object getObjectFromStrings(string[] str) 
			{
				long[] longValues = new long[str.Length];
				
				for (int i = 0; i < str.Length; i ++) 
					longValues[i] = java.lang.Long.parseLong(str[i]);
		
				return longValues;
			}
			
			/// <summary>
			/// Gets the string value of a Long.
			/// </summary>
			/// <param name="obj">
			/// The object containing an Long.</param>
			public override string getStringFromObject(object obj) 
			{ 
				return ((java.lang.Long) obj).ToString();
			}

			/// <summary>
			/// Gets the string values of an array of Longs.
			/// </summary>
			/// <param name="obj">
			/// The object containing an array of Longs.</param>
			public override string[] getStringsFromObject(object obj) 
			{
				long[] longValues =  (long[]) obj;
				
				string[] str = new string[longValues.Length];
				
				for (int i = 0; i < longValues.Length; i ++) 
					str[i] = java.lang.Long.toString(longValues[i]);
		
				return str;
			}
		}

		/// <summary>
		/// The Float attribute class.
		/// </summary>
		[InnerAttribute()]
		[JavaFlags(32)]		public class FloatType : AttributeType 
		{

			/// <summary>
			/// Gets the name of the type.
			/// </summary>
			public override string getName() 
			{
				return "Float";
			}

			/// <summary>
			/// Gets an Schemaxsds type for that attribute.
			/// </summary>
			public override string getXsdType() 
			{
				return "xs:float";
			}
			

			/// <summary>
			/// Test whether a given object is valid.
			/// </summary>
			/// <param name="bMulti">
			/// Whether object represents a list of Floats or not.</param>
			/// <param name="obj">
			/// The object to test.</param>
			public override bool isValidObject(bool bMulti, object obj) 
			{
				// A single value is a boxed java.lang.Float and a multi value is a primitive
				// float[].
				return (bMulti) ? obj is float[] : obj is java.lang.Float;
			}
			
			/// <summary>
			/// Creates a float object.
			/// </summary>
			/// <param name="str">
			/// The string of the value.</param>
			public override object getObjectFromString(string str) 
			{
				// Unlike the Double type, there is no special matching for Infinity or NaN here.
				// The text goes straight to the Java parser.
				return new java.lang.Float(str);
			}

			/// <summary>
			/// Gets an array of float object.
			/// </summary>
			/// <param name="str">
			/// The string array of values.</param>
			public override object getObjectFromStrings(string[] str) 
			{
				float[] val = new float[str.Length];
				
				for (int i = 0; i < str.Length; i ++) 
					val[i] = java.lang.Float.valueOf(str[i]).floatValue();
		
				return val;
			}
			
			/// <summary>
			/// Gets the string value of a Float.
			/// </summary>
			/// <param name="obj">
			/// The object containing an Float.</param>
			public override string getStringFromObject(object obj) 
			{
				return ((java.lang.Float) obj).ToString();
			}

			/// <summary>
			/// Gets the string values of an array of Float.
			/// </summary>
			/// <param name="obj">
			/// The object containing an array of Floats.</param>
			public override string[] getStringsFromObject(object obj) 
			{
				float[] val =  (float[]) obj;
				
				string[] str = new string[val.Length];
				
				for (int i = 0; i < val.Length; i ++) 
					str[i] = java.lang.Float.toString(val[i]);
		
				return str;
			}
		}
	}
}
