/*
 * Reads a process environment variable through System.Environment and returns null when it is
 * unset; the clone and string members follow the J# runtime's Java object conventions.
 */
namespace com.quavanex.catjwsinfra
{
	public class EnvAccess
	{
		public static string getEnv(string iName) => global::System.Environment.GetEnvironmentVariable(iName);

		[global::com.ms.vjsharp.cor.JavaFlags(4227077)]
		[global::com.ms.vjsharp.cor.JavaThrownExceptions(@"1;java/lang/CloneNotSupportedException;")]
		public virtual object MemberwiseClone()
		{
			global::com.ms.vjsharp.lang.ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}

		[global::com.ms.vjsharp.cor.JavaFlags(4227073)]
		public override string ToString()
		{
			return global::com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
		}
	}
}
