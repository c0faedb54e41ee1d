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
		
		const System.String SHORT_ELEMENT_NAME = "shortItem";
		
		/// <summary> Element name at element level.
		/// 
		/// </summary>
		
		const System.String INT_ELEMENT_NAME = "intItem";
		
		/// <summary> Element name at element level.
		/// 
		/// </summary>
		
		const System.String LONG_ELEMENT_NAME = "longItem";
		
		/// <summary> Element name at element level.
		/// 
		/// </summary>
		
		const System.String FLOAT_ELEMENT_NAME = "floatItem";
		
		/// <summary> Element name at element level.
		/// 
		/// </summary>
		
		const System.String DOUBLE_ELEMENT_NAME = "doubleItem";
		
		/// <summary> Element name at element level.
		/// 
		/// </summary>
		
		const System.String STRING_ELEMENT_NAME = "stringItem";
		
		/// <summary> Element name at element level.
		/// 
		/// </summary>
		
		const System.String DATETIME_ELEMENT_NAME = "dateTimeItem";
		
		/// <summary> Element name at element level.
		/// 
		/// </summary>
		
		const System.String BOOLEAN_ELEMENT_NAME = "booleanItem";
		
		/// <summary> Element name at element level.
		/// 
		/// </summary>
		
		const System.String DEFAULT_ELEMENT_NAME = "Item";
		
		/// <summary>* QNames</summary>
		
		static readonly QName BOOLEANARRAY_QNAME;
		
		/// <summary>
		/// These array QNames are declared static readonly without an initializer in the interface,
		/// so nothing here gives them a value.
		/// </summary>
		static readonly QName BYTEARRAY_QNAME;
		
		static readonly QName SHORTARRAY_QNAME;
		
		static readonly QName INTARRAY_QNAME;
		
		static readonly QName LONGARRAY_QNAME;
		
		static readonly QName FLOATARRAY_QNAME;
		
		static readonly QName DOUBLEARRAY_QNAME;
		
		static readonly QName STRINGARRAY_QNAME;
		
		/// <summary>
		/// No array QName is declared for char or for the default element name; each type needing
		/// one must be declared here.
		/// </summary>
		static readonly QName DATETIMEARRAY_QNAME;
		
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
}
