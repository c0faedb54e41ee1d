/*
 * Orders MethodInfo objects by ascending metadata token, returning the difference of the two
 * tokens.
 */
using System;
using System.Collections;
using System.Reflection;

namespace com.quavanex.catjwsinfra.clrbridge
{
	public class MethodComparator : IComparer
	{
		public int Compare(Object o1, Object o2)
		{
			return ((MethodInfo)o1).MetadataToken - ((MethodInfo)o2).MetadataToken;
		}
	}
}
