using QName = javax.xml.@namespace.QName;

namespace com.quavanex.catjwsinfra.catjwsitools.model
{
	/// <summary> This interface represents a generic type.</summary>
	public interface IType:IModelElement
	{
		
		/// <summary>* Constant Fields </summary>
		/*@ThrowsAll@{Returned=(1;javax/xml/namespace/QName); ReturnValue=null;
		FieldValue=(/*[ new QNameImpl("http://www.w3.org/2001/XMLSchema",
		"boolean")]/)}@*/
		/*@FieldConstraints ReadOnly(BOOLEAN_QNAME)@*/
		
		
		/*@ThrowsAll@{Returned=(1;javax/xml/namespace/QName); ReturnValue=null;
		FieldValue=(/*[ new QNameImpl("http://www.w3.org/2001/XMLSchema",
		"byte")]/)}@*/
		/*@FieldConstraints ReadOnly(BYTE_QNAME)@*/
		
		
		/*@ThrowsAll@{Returned=(1;javax/xml/namespace/QName); ReturnValue=null;
		FieldValue=(/*[ new QNameImpl("http://www.w3.org/2001/XMLSchema",
		"short")]/)}@*/
		/*@FieldConstraints ReadOnly(SHORT_QNAME)@*/
		
		
		/*@ThrowsAll@{Returned=(1;javax/xml/namespace/QName); ReturnValue=null;
		FieldValue=(/*[ new QNameImpl("http://www.w3.org/2001/XMLSchema",
		"int")]/)}@*/
		/*@FieldConstraints ReadOnly(INT_QNAME)@*/
		
		
		/*@ThrowsAll@{Returned=(1;javax/xml/namespace/QName); ReturnValue=null;
		FieldValue=(/*[ new QNameImpl("http://www.w3.org/2001/XMLSchema",
		"long")]/)}@*/
		/*@FieldConstraints ReadOnly(LONG_QNAME)@*/
		
		
		/*@ThrowsAll@{Returned=(1;javax/xml/namespace/QName); ReturnValue=null;
		FieldValue=(/*[ new QNameImpl("http://www.w3.org/2001/XMLSchema",
		"float")]/)}@*/
		/*@FieldConstraints ReadOnly(FLOAT_QNAME)@*/
		
		
		/*@ThrowsAll@{Returned=(1;javax/xml/namespace/QName); ReturnValue=null;
		FieldValue=(/*[ new QNameImpl("http://www.w3.org/2001/XMLSchema",
		"double")]/)}@*/
		/*@FieldConstraints ReadOnly(DOUBLE_QNAME)@*/
		
		
		/*@ThrowsAll@{Returned=(1;javax/xml/namespace/QName); ReturnValue=null;
		FieldValue=(/*[ new QNameImpl("http://www.w3.org/2001/XMLSchema",
		"string")]/)}@*/
		/*@FieldConstraints ReadOnly(STRING_QNAME)@*/
		
		
		/*@ThrowsAll@{Returned=(1;javax/xml/namespace/QName); ReturnValue=null;
		FieldValue=(/*[ new QNameImpl("http://www.w3.org/2001/XMLSchema",
		"QName")]/)}@*/
		/*@FieldConstraints ReadOnly(DATETYPE_QNAME)@*/
		
		
		/*@ThrowsAll@{Returned=(1;javax/xml/namespace/QName); ReturnValue=null;
		FieldValue=(/*[ new QNameImpl("http://www.w3.org/2001/XMLSchema",
		"anyType")]/)}@*/
		/*@FieldConstraints ReadOnly(ANY_QNAME)@*/
		
		
		/// <summary> This method is essential to the dispatcher that will order the way and
		/// sort the files to be generated. This list represent the references of
		/// this type on other types defined in the model.
		/// The referents are structured types, union types, or any types that have an
		/// explicit MSXML name (in the case of table of MSXML structs).
		/// </summary>
        /// <returns> the set of types referenced by this element
        /// 
        /// </returns>        
		
		java.util.Set getReferents();
	}
	public class IType_Fields
	{
		public static readonly QName BOOLEAN_QNAME = new QName("http://www.w3.org/2001/XMLSchema", "boolean");
		public static readonly QName BYTE_QNAME = new QName("http://www.w3.org/2001/XMLSchema", "byte");
		public static readonly QName SHORT_QNAME = new QName("http://www.w3.org/2001/XMLSchema", "short");
		public static readonly QName INT_QNAME = new QName("http://www.w3.org/2001/XMLSchema", "int");
		public static readonly QName LONG_QNAME = new QName("http://www.w3.org/2001/XMLSchema", "long");
		public static readonly QName FLOAT_QNAME = new QName("http://www.w3.org/2001/XMLSchema", "float");
		public static readonly QName DOUBLE_QNAME = new QName("http://www.w3.org/2001/XMLSchema", "double");
		public static readonly QName STRING_QNAME = new QName("http://www.w3.org/2001/XMLSchema", "string");
		public static readonly QName DATETYPE_QNAME = new QName("http://www.w3.org/2001/XMLSchema", "dateTime");
		public static readonly QName ANY_QNAME = new QName("http://www.w3.org/2001/XMLSchema", "anyType");
	}
}
