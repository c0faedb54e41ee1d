// Part of the maker's framework (com.quavanex.catjsystem.catjsyreplica, the replica object model), used by
// (011 v2 interface, 014 ReplicaMigration, 019 IPDReplica/IPDInstance, 027, 044).
namespace com.quavanex.catjsystem.catjsyreplica
{
	/// <summary>An attribute of a <see cref="ClassDef"/>: name, type, multi-valuation, length limit (-1 = none), composition mode of a relationship.</summary>
	public class AttributeDef : Element
	{
		private readonly AttributeType _type;
		private bool _multi;
		private int _length = -1;
		private bool _composition;

		public AttributeDef(string iName, AttributeType iType) : base(iName)
		{
			_type = iType;
		}

		public virtual AttributeType getAttributeType()
		{
			return _type;
		}

		public virtual bool isMultiValuated()
		{
			return _multi;
		}

		public virtual void setMultiValuation(bool iMulti)
		{
			_multi = iMulti;
		}

		public virtual int getLength()
		{
			return _length;
		}

		public virtual void setLength(int iLength)
		{
			_length = iLength;
		}

		public virtual bool isCompositionMode()
		{
			return _composition;
		}

		public virtual void setCompositionMode(bool iComposition)
		{
			_composition = iComposition;
		}
	}
}
