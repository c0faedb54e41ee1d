// The helper of IPDPPRServicesIPD that setBdoAttributesFromInstance calls, beside
// setBdoAttributes.
using System;
using com.quavanex.catjsystem.catjsyreplica;
using com.quavanex.selveto.ipdif;
using com.quavanex.selveto.pprwebbrowser.ipd;

namespace com.quavanex.selveto.ipdutilities
{
	public partial class IPDPPRServicesIPD
	{
		/// <summary>
		/// The [name, value] rows to write into the object from the instance: every defined database
		/// attribute (not the replica's own instanceid, bitmap, __updatemode, createobject_* or multi-valued
		/// relationships); a cleared one gives null, a related instance its object, dates and boxed numbers
		/// their .NET values.
		/// </summary>
		private static object[][] prepareSetAttributes(IPDConnector ipdConnector, IPDInstance instance)
		{
			AttributeDefList attributes = instance.getClassDef().getAttributes();
			java.util.Vector rows = new java.util.Vector();
			for (int i = 0; i < attributes.getCount(); i++)
			{
				AttributeDef attribute = attributes.getItem(i);
				string name = attribute.getName();
				if (!instance.isDefined(attribute) || name.Equals(WSArgConstants.INSTANCE_ID) || name.Equals("bitmap")
					|| name.Equals(WSArgConstants.ATTRIBUTE_UPDATEMODE) || name.StartsWith("createobject_") || !Utilities.isAttributeNameValid(name))
					continue;
				if (attribute.getAttributeType() == AttributeType.Relationship && attribute.isMultiValuated())
					continue;
				object value = instance.isCleared(attribute) ? null : instance.getValue(attribute);
				if (value is IPDInstance) value = ipdConnector.findBdoById(((IPDInstance)value).getID());
				else if (value is java.util.Date) value = Utilities.getSharpDate((java.util.Date)value);
				else if (value is java.lang.Integer) value = ((java.lang.Integer)value).intValue();
				else if (value is java.lang.Long) value = ((java.lang.Long)value).longValue();
				else if (value is java.lang.Double) value = ((java.lang.Double)value).doubleValue();
				else if (value is java.lang.Boolean) value = ((java.lang.Boolean)value).booleanValue();
				rows.addElement(new object[] { name, value });
			}
			object[][] result = new object[rows.size()][];
			rows.copyInto(result);
			return result;
		}
	}
}
