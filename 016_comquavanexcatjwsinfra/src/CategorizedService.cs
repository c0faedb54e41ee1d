// ==============================================================================================================
// Description:		A service categorized (can be searched in UDDI server by category) and available
// ==============================================================================================================

namespace com.quavanex.catjwsinfra
{

	using Hashtable = global::java.util.Hashtable;
	using CategorizationInfo = global::com.quavanex.catjwsinfra.directory.CategorizationInfo;
	using ServiceInfo = global::com.quavanex.catjwsinfra.directory.ServiceInfo;

	/// <summary>
	/// Wraps one ServiceInfo directory entry. It exposes the service id, a proxy looked up by that
	/// id through CATServiceManager, and the service's categories as a name-to-value table.
	/// </summary>
	public class CategorizedService
	{
		private ServiceInfo _service;

		[global::com.ms.vjsharp.cor.JavaFlags(0)]
		public CategorizedService(ServiceInfo service)
		{
			this._service = service;
		}

		public virtual string getId()
		{
			return _service.getServiceId();
		}

		public virtual object getProxy()
		{
			// The lookup runs again on each call, using the service id; no proxy is kept in this
			// object.
			return CATServiceManager.getInstance().findService(_service.getServiceId());
		}

		public virtual Hashtable getCategories()
		{
			// A fresh table is built on every call, so callers may change it without touching the
			// ServiceInfo.
			Hashtable categories = new Hashtable();
			// May be zero *other* categories
			CategorizationInfo[] category = _service.getCategorization();
			// A null categorization array yields an empty table.
			if (category != null)
			{
				for (int i = 0; i < category.Length; i++)
				{
					// Filter out empty categories
					if (category[i] != null)
					{
						// A repeated name overwrites the earlier value: entries Region=EU then
						// Region=US give {Region=US}.
						categories.put(category[i].getName(), category[i].getValue());
					}
				}
			}
			return categories;
		}

		public override string ToString()
		{
			// Rebuilds the category table each time it is printed.
			return "[CategorizedService: " + getId() + " " + getCategories() + "]";
		}

		[global::com.ms.vjsharp.cor.JavaFlags(4227077)]
		[global::com.ms.vjsharp.cor.JavaThrownExceptions(@"1;java/lang/CloneNotSupportedException;")]
		public virtual object MemberwiseClone()
		{
			global::com.ms.vjsharp.lang.ObjectImpl.clone(this);
			// Shallow copy, so the clone shares the same ServiceInfo.
			return base.MemberwiseClone();
		}
	} // of CategorizedService class
} // of namespace com.quavanex.catjwsinfra

// vim: set ts=4 sw=4:
