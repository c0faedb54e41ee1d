// Part of the maker's framework (com.quavanex.catjsystem.catjsyenv), used by 005 014 033 041.
namespace com.quavanex.catjsystem.catjsyenv
{
	/// <summary>An environment could not be read or saved.</summary>
	public class CATEnvException : java.lang.Exception
	{
		public CATEnvException(string message) : base(message)
		{
		}
	}
}
