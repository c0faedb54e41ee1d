// Part of the maker's framework (com.quavanex.catjsystem.binarystream), used by 038 and 014.
namespace com.quavanex.catjsystem.binarystream
{
	/// <summary>An object that writes and reads its own state on the binary streams.</summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface Streamable
	{
		void writeObject(ObjectOutputStream stream);
		void readObject(ObjectInputStream stream);
	}
}
