using System;
using com.quavanex.catjsystem.catjsyxmlparser;

namespace com.quavanex.catjwsinfra.transport.soap.literal
{
	/// <summary> Class invoked by the SoapDeserializer when the global element is 
	/// an instance of the XSD:Any type or if parsing a Replica resolved by a href attribute 
	/// </summary>
	public class ReplicaEncoderDecoder : EncoderDecoder
	{
		/// <summary>
		/// Set when the element carries a nil marker; endElement then reports null.
		/// </summary>
		public bool _isNull;
		
		public ISaxParser _replica;
		
		public java.lang.Class replicaClass;
		
		/// <exception cref="com.quavanex.catjsystem.catjsyxmlparser.ParserException">
		/// </exception>
		public override void  endElement(System.String uri, System.String localName, IDecodingContext context)
		{
			//operation is finished, we push to the svfc the built Replica.
			context.setCurrentObject(_isNull?null:_replica);
			// Cleared so a later element cannot reuse the finished parser.
			_replica = null;
			return ;
		}
		/// <exception cref="com.quavanex.catjsystem.catjsyxmlparser.ParserException">
		/// </exception>
		public override void  endSubElement(System.String uri, System.String localName, IDecodingContext context)
		{
			// Throws a NullReferenceException if no parser was assigned before the sub-element
			// ends.
			_replica.endDocument();
			return ;
		}
	}
}
