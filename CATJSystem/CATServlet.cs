// Part of the maker's framework (com.quavanex.catjsystem), used by 008 016 017.
namespace com.quavanex.catjsystem
{
	/// <summary>
	/// A servlet of the framework's HTTP server: request() answers one request for the path
	/// below the servlet's own, in the caller's session.
	/// </summary>
	public abstract class CATServlet
	{
		public abstract void request(string pathInfo, CATSession session, CATServletRequest request);

		[com.ms.vjsharp.cor.JavaFlags(4227077)]
		public virtual object MemberwiseClone()
		{
			com.ms.vjsharp.lang.ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}
	}
}
