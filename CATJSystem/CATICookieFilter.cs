// Part of the maker's framework (com.quavanex.catjsystem), used by 016/021/024.
namespace com.quavanex.catjsystem
{
	/// <summary>Filters the cookies of a request; returns the cookies to keep.</summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface CATICookieFilter
	{
		string[] filterCookies(string[] cookies);
	}
}
