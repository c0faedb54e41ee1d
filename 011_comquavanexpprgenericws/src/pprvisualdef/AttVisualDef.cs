// Display definitions of the PPR generic web service (com.quavanex.pprgenericws.pprvisualdef), used by
// (011 IPPRGenericServices2 holders, 027 IPDConfigurationManager.fillVisualCharacteristics).
namespace com.quavanex.pprgenericws.pprvisualdef
{
	/// <summary>How one attribute is shown: name, group number, editable, visible, help texts and location.</summary>
	public class AttVisualDef
	{
		private string _name;
		private int _groupNumber;
		private bool _isEditable;
		/// <summary>
		/// Visible by default, whereas page and group definitions start hidden; the other fields
		/// start at null, 0 or false.
		/// </summary>
		private bool _isVisible = true;
		private string[] _helpValues;
		private AttributeLocation _location;

		public AttVisualDef()
		{
		}

		/// <summary>
		/// Leaves visibility at true and leaves the help values and location null until their
		/// setters are called.
		/// </summary>
		public AttVisualDef(string iName, int iGroupNumber, bool iIsEditable)
		{
			_name = iName;
			_groupNumber = iGroupNumber;
			_isEditable = iIsEditable;
		}

		public virtual string getName() { return _name; }
		public virtual void setName(string iName) { _name = iName; }
		public virtual int getGroupNumber() { return _groupNumber; }
		public virtual void setGroupNumber(int iGroupNumber) { _groupNumber = iGroupNumber; }
		public virtual bool getIsEditable() { return _isEditable; }
		public virtual void setIsEditable(bool iIsEditable) { _isEditable = iIsEditable; }
		public virtual bool getIsVisible() { return _isVisible; }
		public virtual void setIsVisible(bool iIsVisible) { _isVisible = iIsVisible; }
		/// <summary>
		/// The help array and the location are stored and returned as given, not copied, so a
		/// change made through either reference shows in both.
		/// </summary>
		public virtual string[] getHelpValues() { return _helpValues; }
		public virtual void setHelpValues(string[] iHelpValues) { _helpValues = iHelpValues; }
		public virtual AttributeLocation getLocation() { return _location; }
		public virtual void setLocation(AttributeLocation iLocation) { _location = iLocation; }
	}
}
