using System;
using QName = javax.xml.@namespace.QName;
namespace com.quavanex.catjwsinfra.catjwsitools.model
{
	
	/// <summary> This interface represents an instance of a Replica type
	/// 
	/// </summary>
	public interface IReplicaType:IType
	{
		
		/// <summary>* Constant fields </summary>
		
		/* UNTYPED is a special type created internally to represent our implicit lack of typing */
		/*@ThrowsAll@{Returned=(1;javax/xml/namespace/QName); ReturnValue=null;
		FieldValue=(/*[ new
		com/quavanex/catjwsinfra/catjwsitools/model/QNameImpl("http://www.w3.org/2001/XMLSchema/",
		"UNTYPED")]/)}@*/
		/*@FieldConstraints ReadOnly(UNTYPED_QNAME)@*/
		
		
		/*@ThrowsAll@{Returned=(1;java/lang/String);
		ReturnValue=getElement().getText();}@*/
		
		/// <summary>* Returns the schema text.
		/// *
		/// 
		/// Extracts the element (as XML) from the schema. The element referenced
		/// by this type is located either as a child of a &lt;schema> element or
		/// nested within another &lt;element>.
		/// </summary>
		System.String getSchema();

        /*@ThrowsAll@{Returned=(1;java/lang/String);
		ReturnValue=getElement().getNamespaceURI();}@*/

        /// <summary>* Returns the schema namespace.
        /// *
        /// 
        /// Extracts the element name from the schema. The element referenced
        /// by this type is located either as a child of a &lt;schema> element or
        /// nested within another &lt;element>.
        /// </summary>
        System.String getSchemaType();

        /*@ThrowsAll@{Returned=(1;Replica.Element);
		ReturnValue=getElementType().getElement();}@*/
		
		/// <summary>* Gets the element
		/// 
		/// </summary>
		com.quavanex.catjsystem.catjsyreplica.Replica getReplica();
	}
	public class IReplicaType_Fields
	{
		public static readonly QName UNTYPED_QNAME = new QName("http://www.w3.org/2001/XMLSchema/", "UNTYPED");
	}
}
