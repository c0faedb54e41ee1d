// Part of the maker's framework (com.quavanex.catjsystem.catjsyhttp), written from its callers in 016/038.
namespace com.quavanex.catjsystem.catjsyhttp
{
	/// <summary>Reads a response body.</summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IDeserializable
	{
		void deserialize(java.io.InputStream stream);
	}
}
