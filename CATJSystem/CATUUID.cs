// Part of the maker's framework (com.quavanex.catjsystem), used by 016/021/024.
namespace com.quavanex.catjsystem
{
	/// <summary>A new universally unique identifier; ToString gives its 36-character text.</summary>
	public class CATUUID
	{
		private readonly System.Guid _id = System.Guid.NewGuid();
		public override string ToString() => _id.ToString();
	}
}
