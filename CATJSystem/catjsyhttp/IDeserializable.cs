// Part of the maker's framework (com.quavanex.catjsystem.catjsyhttp), used by 016/038.
namespace com.quavanex.catjsystem.catjsyhttp
{
	/// <summary>Reads a response body.</summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IDeserializable
	{
		void deserialize(java.io.InputStream stream);
	}
}
