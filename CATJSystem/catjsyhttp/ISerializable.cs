// Part of the maker's framework (com.quavanex.catjsystem.catjsyhttp), used by 016/038.
namespace com.quavanex.catjsystem.catjsyhttp
{
	/// <summary>Writes a request body.</summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface ISerializable
	{
		void serialize(java.io.OutputStream stream);
	}
}
