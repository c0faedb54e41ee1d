// Part of the maker's framework (com.quavanex.catjsystem.catjsyreplica), used by 021 ClrConverter.
namespace com.quavanex.catjsystem.catjsyreplica
{
	/// <summary>What a replica shows to the CLR bridge; <see cref="Replica"/> implements it.</summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IReplica
	{
		string getName();
		bool isRuntimeViewDefined();
	}
}
