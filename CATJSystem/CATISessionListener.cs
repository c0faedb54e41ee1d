// Part of the maker's framework (com.quavanex.catjsystem), used by 016/021/024.
namespace com.quavanex.catjsystem
{
	/// <summary>Told when a session it registered with (CATSession.addSessionListener) is closed.</summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface CATISessionListener
	{
		void close(CATSession iSession);
	}
}
