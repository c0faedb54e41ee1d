// Display definitions of the PPR generic web service (com.quavanex.pprgenericws.pprvisualdef), used by
// (011 IPPRGenericServices2 holders, 027 IPDConfigurationManager.fillVisualCharacteristics).
namespace com.quavanex.pprgenericws.pprvisualdef
{
	/// <summary>A page of the display: number, name, visible, expanded, its groups.</summary>
	public class PPRPageDefinition
	{
		/// <summary>
		/// The page number is held as text, like the group number in PPRGroupDefinition.
		/// </summary>
		private string _number;
		private string _name;
		private bool _isVisible;
		/// <summary>
		/// A page built with the parameterless constructor starts hidden and collapsed, with no
		/// groups, until the setters fill it in.
		/// </summary>
		private bool _isExpanded;
		private PPRGroupDefinition[] _groups;

		public PPRPageDefinition()
		{
		}

		public PPRPageDefinition(string iNumber, string iName, bool iIsVisible, bool iIsExpanded, PPRGroupDefinition[] iGroups)
		{
			_number = iNumber;
			_name = iName;
			_isVisible = iIsVisible;
			_isExpanded = iIsExpanded;
			_groups = iGroups;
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
		/// The groups array is shared, not copied: the array given to the constructor or setter is
		/// the one returned.
		/// </summary>
		public virtual PPRGroupDefinition[] getGroups() { return _groups; }
		public virtual void setGroups(PPRGroupDefinition[] iGroups) { _groups = iGroups; }
	}
}
