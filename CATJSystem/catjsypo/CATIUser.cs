// Part of the maker's framework, written from its callers in 016 (CATServiceSessionTable).
namespace com.quavanex.catjsystem.catjsypo
{
	/// <summary>A user known to the persistent-object server.</summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface CATIUser
	{
		string getID();
	}
}
