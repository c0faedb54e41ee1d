// Part of the maker's framework, used by 016 (CATServiceSessionTable).
namespace com.quavanex.catjsystem.catjsypo
{
	/// <summary>A user known to the persistent-object server.</summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface CATIUser
	{
		string getID();
	}
}
