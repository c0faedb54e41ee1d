/*
 * Resolves a type name through java.lang.Class.forName and returns the matching CLR Type.
 */
using System;

namespace com.quavanex.catjwsinfra.clrbridge
{
	public class TypeLoader
	{
		public TypeLoader()
		{
		}
		
		public static Type LoadType(String typeName)
		{
			return java.lang.Class.forName(typeName).ToType();
		}
	}
}
