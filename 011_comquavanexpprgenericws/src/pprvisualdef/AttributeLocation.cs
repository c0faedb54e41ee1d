// Display definitions of the PPR generic web service (com.quavanex.pprgenericws.pprvisualdef), used by
// (011 IPPRGenericServices2 holders, 027 IPDConfigurationManager.fillVisualCharacteristics).
namespace com.quavanex.pprgenericws.pprvisualdef
{
	/// <summary>Where an attribute is shown: its index (-1 = in order), its page and its group.</summary>
	public class AttributeLocation
	{
		private int _index;
		private int _pageIndex;
		private int _groupIndex;

		public AttributeLocation()
		{
		}

		public AttributeLocation(int iIndex, int iPageIndex, int iGroupIndex)
		{
			_index = iIndex;
			_pageIndex = iPageIndex;
			_groupIndex = iGroupIndex;
		}

		public virtual int getIndex() { return _index; }
		public virtual void setIndex(int iIndex) { _index = iIndex; }
		public virtual int getPageIndex() { return _pageIndex; }
		public virtual void setPageIndex(int iPageIndex) { _pageIndex = iPageIndex; }
		public virtual int getGroupIndex() { return _groupIndex; }
		public virtual void setGroupIndex(int iGroupIndex) { _groupIndex = iGroupIndex; }
	}
}
