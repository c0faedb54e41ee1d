// Display definitions of the PPR generic web service (com.quavanex.pprgenericws.pprvisualdef), used by
// (011 IPPRGenericServices2 holders, 027 IPDConfigurationManager.fillVisualCharacteristics).
namespace com.quavanex.pprgenericws.pprvisualdef
{
	/// <summary>A group of attributes on a page: number, name, visible, expanded, its attributes.</summary>
	public class PPRGroupDefinition
	{
		/// <summary>
		/// The number is held as text, while AttVisualDef holds its group number as an int.
		/// </summary>
		private string _number;
		private string _name;
		/// <summary>
		/// The parameterless constructor leaves the group hidden and collapsed, since both flags
		/// start false; the full constructor sets every field at once.
		/// </summary>
		private bool _isVisible;
		private bool _isExpanded;
		private AttVisualDef[] _attributes;

		public PPRGroupDefinition()
		{
		}

		public PPRGroupDefinition(string iNumber, string iName, bool iIsVisible, bool iIsExpanded, AttVisualDef[] iAttributes)
		{
			_number = iNumber;
			_name = iName;
			_isVisible = iIsVisible;
			_isExpanded = iIsExpanded;
			_attributes = iAttributes;
		}

		public virtual string getNumber() { return _number; }
		public virtual void setNumber(string iNumber) { _number = iNumber; }
		public virtual string getName() { return _name; }
		public virtual void setName(string iName) { _name = iName; }
		public virtual bool getIsVisible() { return _isVisible; }
		public virtual void setIsVisible(bool iIsVisible) { _isVisible = iIsVisible; }
		public virtual bool getIsExpanded() { return _isExpanded; }
		public virtual void setIsExpanded(bool iIsExpanded) { _isExpanded = iIsExpanded; }
		/// <summary>
		/// The attribute array is stored and returned as is, not copied, so a caller's later edits
		/// to it change this group.
		/// </summary>
		public virtual AttVisualDef[] getAttributes() { return _attributes; }
		public virtual void setAttributes(AttVisualDef[] iAttributes) { _attributes = iAttributes; }
	}
}
