using System;
using QName = javax.xml.@namespace.QName;
namespace com.quavanex.catjwsinfra.catjwsitools.model
{
    using List = java.util.List;
	
	/// <summary> This interface represents a "List" of values </summary>
	public interface IArrayType:IType
	{
		
		/// <summary>* Constant Fields </summary>
		
		/// <summary>* Element name at element level.
		/// 
		/// </summary>
		
		
		/// <summary> Element name at element level.
		/// 
		/// </summary>
		
		
		/// <summary> Element name at element level.
		/// 
		/// </summary>
		
		
		/// <summary> Element name at element level.
		/// 
		/// </summary>
		
		
		/// <summary> Element name at element level.
		/// 
		/// </summary>
		
		
		/// <summary> Element name at element level.
		/// 
		/// </summary>
		
		
		/// <summary> Element name at element level.
		/// 
		/// </summary>
		
		
		/// <summary> Element name at element level.
		/// 
		/// </summary>
		
		
		/// <summary> Element name at element level.
		/// 
		/// </summary>
		
		
		/// <summary>* QNames</summary>
		
		
		
		
		
		
		
		
		
		
		/// <summary>* Getters:
		/// 
		/// </summary>
		
		/// <summary> Returns the number of dimensions
		/// 
		/// </summary>
		
		List getDimensions();
		
		/// <summary> Returns the element type
		/// 
		/// </summary>
		
		IType getElementType();
		
		/// <summary> Returns the name of the element
		/// 
		/// </summary>
		
		System.String getElementName();
	}
	public class IArrayType_Fields
	{
		public const System.String SHORT_ELEMENT_NAME = "shortItem";
		public const System.String INT_ELEMENT_NAME = "intItem";
		public const System.String LONG_ELEMENT_NAME = "longItem";
		public const System.String FLOAT_ELEMENT_NAME = "floatItem";
		public const System.String DOUBLE_ELEMENT_NAME = "doubleItem";
		public const System.String STRING_ELEMENT_NAME = "stringItem";
		public const System.String DATETIME_ELEMENT_NAME = "dateTimeItem";
		public const System.String BOOLEAN_ELEMENT_NAME = "booleanItem";
		public const System.String DEFAULT_ELEMENT_NAME = "Item";
		public static readonly QName BOOLEANARRAY_QNAME = new QName(Namespaces.CATJWSINFRA_URI, "booleanArrayType");
		/// <summary>
		/// These array QNames name the predefined array complexTypes in the CATJWSInfra namespace,
		/// e.g. intArrayType.
		/// </summary>
		public static readonly QName BYTEARRAY_QNAME = new QName(Namespaces.CATJWSINFRA_URI, "byteArrayType");
		public static readonly QName SHORTARRAY_QNAME = new QName(Namespaces.CATJWSINFRA_URI, "shortArrayType");
		public static readonly QName INTARRAY_QNAME = new QName(Namespaces.CATJWSINFRA_URI, "intArrayType");
		public static readonly QName LONGARRAY_QNAME = new QName(Namespaces.CATJWSINFRA_URI, "longArrayType");
		public static readonly QName FLOATARRAY_QNAME = new QName(Namespaces.CATJWSINFRA_URI, "floatArrayType");
		public static readonly QName DOUBLEARRAY_QNAME = new QName(Namespaces.CATJWSINFRA_URI, "doubleArrayType");
		public static readonly QName STRINGARRAY_QNAME = new QName(Namespaces.CATJWSINFRA_URI, "stringArrayType");
		/// <summary>
		/// No array QName is declared for char or for the default element name; each type needing
		/// one must be declared here.
		/// </summary>
		public static readonly QName DATETIMEARRAY_QNAME = new QName(Namespaces.CATJWSINFRA_URI, "dateTimeArrayType");
	}
}
