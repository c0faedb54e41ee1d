// Part of the maker's framework (com.quavanex.catjsystem), used by 016/021/024.
namespace com.quavanex.catjsystem
{
	/// <summary>Registry of cookie filters; <see cref="filterCookies"/> passes cookies through each in turn.</summary>
	public class CATCookieFilterManager
	{
		private static readonly java.util.Vector _filters = new java.util.Vector();

		public static void register(CATICookieFilter filter)
		{
			lock (_filters) if (!_filters.contains(filter)) _filters.addElement(filter);
		}

		public static void unregister(CATICookieFilter filter)
		{
			lock (_filters) _filters.removeElement(filter);
		}

		public static string[] filterCookies(string[] cookies)
		{
			object[] filters;
			lock (_filters) { filters = new object[_filters.size()]; _filters.copyInto(filters); }
			foreach (CATICookieFilter f in filters)
				cookies = f.filterCookies(cookies);
			return cookies;
		}
	}
}
