// Part of the maker's framework (com.quavanex.catjsystem.binarystream), used by 038 and 014.
namespace com.quavanex.catjsystem.binarystream
{
	/// <summary>A reader of values beyond the stream's own: given the stream, returns the next value.</summary>
	[com.ms.vjsharp.cor.JavaInterface]
	public interface IStreamExtension
	{
		object getObjectFromStream(ObjectInputStream stream);
	}
}
