/*
 * Attribute definition named by the decimal text of an integer key, so key 42 gives the name "42",
 * with the given attribute type.
 */
using System;
using AttributeDef = com.quavanex.catjsystem.catjsyreplica.AttributeDef;
using AttributeType = com.quavanex.catjsystem.catjsyreplica.AttributeType;
namespace com.quavanex.selveto.pprwebbrowser.ipd
{
	
	public class IPDAttributeDef : AttributeDef
	{
		public IPDAttributeDef(int key, AttributeType type):base(System.Convert.ToString(key), type)
		{
		}
	} //end of class
} //end of namespace
