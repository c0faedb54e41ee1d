// Part of the maker's framework, used by 016.
namespace com.quavanex.catjsystem.catjsysetting
{
	/// <summary>A setting repository that cannot be read or written.</summary>
	public class CATSettingException : java.lang.Exception
	{
		public CATSettingException(string message) : base(message) { }
	}
}
