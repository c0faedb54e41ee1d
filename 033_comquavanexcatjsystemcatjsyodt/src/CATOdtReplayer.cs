using com.ms.vjsharp.cor;

namespace com.quavanex.catjsystem.catjsyodt
{
	[JavaInterfaces("1;com/quavanex/catjsystem/catjsyodt/CATIOdt;")]
	public class CATOdtReplayer : CATIOdt
	{
		[JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		[JavaFlags(4227077)]
		public virtual System.Object MemberwiseClone()
		{
			com.ms.vjsharp.lang.ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}
		
		[JavaFlags(4227073)]
		public override System.String ToString()
		{
			return com.ms.vjsharp.lang.ObjectImpl.jloToString(this);
		}
	}
}
