/*
 * Writes a value in two passes: the first receives no writer and works through the encoding
 * context alone, and the second writes the XML using the namespace registry.
 */
using System;
using com.quavanex.catjsystem;
using com.quavanex.catjwsinfra.catjwsitools.model;
namespace com.quavanex.catjwsinfra.transport.soap
{
	public interface ISoapSerializable
	{
        /// <summary>
        /// <exception cref="com.quavanex.catjsystem.catjsyhttp.TransportException">
        /// </exception>
        /// </summary>
		void  serializeFirstPass(IType type, System.Object value, IEncodingContext context);
        /// <summary>
        /// <exception cref="com.quavanex.catjsystem.catjsyhttp.TransportException">
        /// </exception>
        /// </summary>
        /// <param name="registry">de type NamespaceRegistry</param>
        void serializeSecondPass(java.io.Writer writer,IType type, System.Object value, NamespaceRegistry registry, IEncodingContext context);
	}
}
