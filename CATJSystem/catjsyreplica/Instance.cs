// Part of the maker's framework (com.quavanex.catjsystem.catjsyreplica, the replica object model), used by
// (011 v2 interface, 014 ReplicaMigration, 019 IPDReplica/IPDInstance, 027, 044).
namespace com.quavanex.catjsystem.catjsyreplica
{
	/// <summary>
	/// An instance of a <see cref="ClassDef"/>. Each attribute is undefined (never set), cleared (set to no
	/// value) or holds a value (an Instance or Instance[] for relationships). Instances made from one
	/// another (a base instance and its extension instances) form a group; getRelatedInstances gives the
	/// other members of the group.
	/// </summary>
	public class Instance : binarystream.Streamable
	{
		private const int UNDEFINED = 0, CLEARED = 1, VALUED = 2;

		private readonly ClassDef _classDef;
		private readonly System.Collections.Hashtable _values = new System.Collections.Hashtable();
		private readonly System.Collections.Hashtable _cleared = new System.Collections.Hashtable();
		private readonly java.util.Vector _group;

		internal Instance(ClassDef iClassDef, Instance iRelated)
		{
			_classDef = iClassDef;
			_group = iRelated == null ? new java.util.Vector() : iRelated._group;
			_group.addElement(this);
		}

		public virtual ClassDef getClassDef()
		{
			return _classDef;
		}

		private AttributeDef at(int iIndex)
		{
			return _classDef.getAttributes().getItem(iIndex);
		}

		public virtual object getValue(int iIndex)
		{
			return getValue(at(iIndex));
		}

		public virtual object getValue(AttributeDef iAttributeDef)
		{
			return _values[iAttributeDef];
		}

		public virtual void setValue(int iIndex, object iValue)
		{
			setValue(at(iIndex), iValue);
		}

		public virtual void setValue(AttributeDef iAttributeDef, object iValue)
		{
			_cleared.Remove(iAttributeDef);
			_values[iAttributeDef] = iValue;
		}

		public virtual void clearValue(int iIndex)
		{
			clearValue(at(iIndex));
		}

		public virtual void clearValue(AttributeDef iAttributeDef)
		{
			_values.Remove(iAttributeDef);
			_cleared[iAttributeDef] = iAttributeDef;
		}

		public virtual bool isDefined(int iIndex)
		{
			return isDefined(at(iIndex));
		}

		public virtual bool isDefined(AttributeDef iAttributeDef)
		{
			return _values.ContainsKey(iAttributeDef) || _cleared.ContainsKey(iAttributeDef);
		}

		public virtual bool isCleared(int iIndex)
		{
			return isCleared(at(iIndex));
		}

		public virtual bool isCleared(AttributeDef iAttributeDef)
		{
			return _cleared.ContainsKey(iAttributeDef);
		}

		/// <summary>The other members of this instance's group (empty when it stands alone).</summary>
		public virtual Instance[] getRelatedInstances()
		{
			Instance[] related = new Instance[_group.size() - 1];
			int n = 0;
			for (int i = 0; i < _group.size(); i++)
				if (_group.elementAt(i) != this) related[n++] = (Instance)_group.elementAt(i);
			return related;
		}

		/// <summary>True for the same instance.</summary>
		public virtual bool isEqual(object iOther)
		{
			return iOther == this;
		}

		/// <summary>
		/// Writes the state and value of each attribute, in attribute order. Relationship values
		/// (instances) are written as null: they only make sense inside their replica.
		/// </summary>
		public virtual void writeObject(binarystream.ObjectOutputStream oStream)
		{
			AttributeDefList attributes = _classDef.getAttributes();
			oStream.writeInt(attributes.getCount());
			for (int i = 0; i < attributes.getCount(); i++)
			{
				AttributeDef attribute = attributes.getItem(i);
				oStream.writeByte(isCleared(attribute) ? CLEARED : isDefined(attribute) ? VALUED : UNDEFINED);
				if (isDefined(attribute) && !isCleared(attribute))
				{
					object value = getValue(attribute);
					oStream.writeObject(value is Instance || value is Instance[] ? null : value);
				}
			}
		}

		/// <summary>Reads back what writeObject wrote into the attributes of this instance's class.</summary>
		public virtual void readObject(binarystream.ObjectInputStream iStream)
		{
			int count = iStream.readInt();
			for (int i = 0; i < count; i++)
			{
				int state = iStream.readByte();
				if (state == CLEARED) clearValue(i);
				else if (state == VALUED) setValue(i, iStream.readObject());
			}
		}

		public override string ToString()
		{
			return _classDef.getName() + "@" + System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(this);
		}
	}
}
