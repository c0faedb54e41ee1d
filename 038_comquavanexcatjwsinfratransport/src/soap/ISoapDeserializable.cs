/*
 * SAX-style handler for one SOAP element that receives the decoding context with each event; the
 * start and end callbacks frame the element, and the sub-element callbacks handle its children.
 */
using System;
using com.quavanex.catjsystem.catjsyxmlparser;
namespace com.quavanex.catjwsinfra.transport.soap
{
	public interface ISoapDeserializable:ISaxParser
	{
        /// <summary>
        /// <exception cref="com.quavanex.catjsystem.catjsyxmlparser.ParserException">
        /// </exception>
        /// </summary>
		void  startElement(System.String uri, System.String localName, ParserAttributes attributes, IDecodingContext context);
        /// <summary>
        /// <exception cref="com.quavanex.catjsystem.catjsyxmlparser.ParserException">
        /// </exception>
        /// </summary>
		void  endElement(System.String uri, System.String localName, IDecodingContext context);
        /// <summary>
        /// <exception cref="com.quavanex.catjsystem.catjsyxmlparser.ParserException">
        /// </exception>
        /// </summary>
		ISaxParser startSubElement(System.String uri, System.String localName, ParserAttributes attributes, IDecodingContext context);
        /// <summary>
        /// <exception cref="com.quavanex.catjsystem.catjsyxmlparser.ParserException">
        /// </exception>
        /// </summary>
		void  endSubElement(System.String uri, System.String localName, IDecodingContext context);
	}
}
