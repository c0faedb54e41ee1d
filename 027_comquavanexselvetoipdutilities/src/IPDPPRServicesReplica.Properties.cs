// The half of IPDPPRServicesReplica that addObject, addRelatedObject and 044
// queryObjectsInternal/expandObjectInternal call (getProperties).
using System;
using com.quavanex.catjsystem.catjsyreplica;
using com.quavanex.selveto.ipdif;
using com.quavanex.selveto.pprwebbrowser.ipd;

namespace com.quavanex.selveto.ipdutilities
{
	public partial class IPDPPRServicesReplica
	{
		/// <summary>
		/// The instance of iClassDef for the object (made when missing, keyed by the object id), its
		/// attributes read from the object in one call and converted to the replica types; "bitmap" is the
		/// object's bitmap. Relationship attributes and values the object does not hold stay unset.
		/// </summary>
		public static IPDInstance getProperties(IPDConnector ipdConnector, IPDReplica ioResult, IPDBaseDataObject iObject, ClassDef iClassDef)
		{
			IPDInstance instance = ioResult.createIPDInstance(iClassDef.getName(), iObject.getId());
			AttributeDefList attributes = iClassDef.getAttributes();
			java.util.Vector names = new java.util.Vector();
			for (int i = 0; i < attributes.getCount(); i++)
			{
				AttributeDef attribute = attributes.getItem(i);
				string name = attribute.getName();
				if (name.Equals(WSArgConstants.INSTANCE_ID) || name.Equals("bitmap") || attribute.getAttributeType() == AttributeType.Relationship)
					continue;
				names.addElement(name);
			}
			if (ioResult.hasAttribute(iClassDef.getName(), "bitmap"))
				ioResult.setValue(instance, "bitmap", IPDPPRServicesIPD.getBitmap(ipdConnector, iObject));
			if (names.isEmpty())
				return instance;
			string[] nameArray = new string[names.size()];
			names.copyInto(nameArray);
			IPDArray values = IPDNETUtils.getAttributesIPDArray(iObject, nameArray);
			for (int i = 0; i < values.getLength(); i++)
			{
				string name = (string)values.getValue(i, 0);
				object value = values.getValue(i, 1);
				if (value == null || value is DBNull)
					continue;
				if (value is IPDBaseDataObject)
					value = ((IPDBaseDataObject)value).getId();
				ioResult.setValue(instance, name, toReplicaValue(ioResult.getAttribute(iClassDef.getName(), name).getAttributeType(), value));
			}
			return instance;
		}

		private static object toReplicaValue(AttributeType iType, object iValue)
		{
			if (iType == AttributeType.Double) return Utilities.getAttributeDoubleObject(iValue);
			if (iType == AttributeType.Integer) return new java.lang.Integer(Utilities.getAttributeInt(iValue));
			if (iType == AttributeType.Long) return new java.lang.Long(Utilities.getAttributeLong(iValue));
			if (iType == AttributeType.Boolean) return new java.lang.Boolean(Utilities.getAttributeBoolean(iValue));
			if (iType == AttributeType.Date) return Utilities.getAttributeDate(iValue);
			if (iType == AttributeType.Binary) return iValue is byte[] ? (sbyte[])(Array)iValue : iValue;
			return Utilities.getAttributeString(iValue);
		}
	}
}
