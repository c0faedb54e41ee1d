// Part of the maker's framework (com.quavanex.catjsystem), used by 016/021/024.
namespace com.quavanex.catjsystem
{
	/// <summary>
	/// Login exit: given the authentication challenge header of a server (or proxy), returns the
	/// header lines to send back (e.g. "Authorization: Basic ..."), or null when it has none.
	/// </summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface CATILogin
	{
		string[] login(string header);
		string[] proxyLogin(string header);
	}
}
