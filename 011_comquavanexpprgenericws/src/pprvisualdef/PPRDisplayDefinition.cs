// Display definitions of the PPR generic web service (com.quavanex.pprgenericws.pprvisualdef), used by
// (011 IPPRGenericServices2 holders, 027 IPDConfigurationManager.fillVisualCharacteristics).
namespace com.quavanex.pprgenericws.pprvisualdef
{
	/// <summary>How the attributes of a class are shown: its pages, for a class identifier, under a name.</summary>
	public class PPRDisplayDefinition
	{
		private PPRPageDefinition[] _pages;
		private string _classIdentifier;
		private string _name;

		public PPRDisplayDefinition()
		{
		}

		public PPRDisplayDefinition(PPRPageDefinition[] iPages)
		{
			_pages = iPages;
		}

		public virtual PPRPageDefinition[] getPages() { return _pages; }
		public virtual void setPages(PPRPageDefinition[] iPages) { _pages = iPages; }
		public virtual string getClassIdentifier() { return _classIdentifier; }
		public virtual void setClassIdentifier(string iClassIdentifier) { _classIdentifier = iClassIdentifier; }
		public virtual string getName() { return _name; }
		public virtual void setName(string iName) { _name = iName; }
	}
}
