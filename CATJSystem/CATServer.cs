// Part of the maker's framework (com.quavanex.catjsystem), used by 024 033, CATServerManager.
namespace com.quavanex.catjsystem
{
	/// <summary>A server plugin of the framework, made by CATServerManager and set up once for an environment.</summary>
	public class CATServer
	{
		private catjsyenv.CATEnvironment _env;

		public CATServer()
		{
		}

		public virtual void init(catjsyenv.CATEnvironment env)
		{
			_env = env;
		}

		public virtual catjsyenv.CATEnvironment getEnv() { return _env; }

		[com.ms.vjsharp.cor.JavaFlags(4227077)]
		public virtual object MemberwiseClone()
		{
			com.ms.vjsharp.lang.ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}
	}
}
