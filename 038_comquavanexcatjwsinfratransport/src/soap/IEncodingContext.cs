/*
 * Supplies the serializer for a Java class, tells whether a class is referencable, and registers
 * objects once in each of the two encoding passes.
 */
using System;
namespace com.quavanex.catjwsinfra.transport.soap
{
	public interface IEncodingContext
	{
		ISoapSerializable getSerializer(java.lang.Class iClass);
		
		bool registerFirstPass(System.Object iObject);
		
		int registerSecondPass(System.Object iObject);
		
		bool isReferencable(java.lang.Class iClass);
	}
}
