/*
 * Shared state a SOAP decoder uses while parsing: ids of decoded objects and pending href
 * callbacks, the object just decoded, and stacks for the enclosing structure or array and for the
 * Java class expected next.
 */
using System;
using com.quavanex.catjsystem.catjsyxmlparser;
namespace com.quavanex.catjwsinfra.transport.soap
{
	public interface IDecodingContext
	{
		bool isNullValue(ParserAttributes iAttributes);
		
		System.String getIdAttribute(ParserAttributes iAttributes);
		
		System.String getHrefAttribute(ParserAttributes iAttributes);
		
		void  putIdObject(System.String id, System.Object @object);
		
		System.Object getIdObject(System.String id);
		
		void  setResolveCallback(System.String id, ISoapResolveCallback cbk);
		
		void  setCurrentObject(System.Object iValue);
		
		System.Object getCurrentObject();
		
		ISoapDeserializable getDeserializer(java.lang.Class iClass);
		
		InterfaceDescriptor getServiceDescriptor();
		
		void  pushArrayOrStructureContext(System.Object iContext);
		
		System.Object peekArrayOrStructureContext();
		
		System.Object popArrayOrStructureContext();
		
		void  pushCurrentClass(java.lang.Class iClass);
		
		java.lang.Class peekCurrentClass();
		
		java.lang.Class popCurrentClass();
		
		/// <summary>
		/// Carries side information to the next deserializer; the response decoder stores a replica
		/// type's schema here for the replica decoder to read.
		/// </summary>
		void  setDecodingExtraInfo(System.Object info);
		
		System.Object getDecodingExtraInfo();
	}
}
