using com.quavanex.catjsystem.catjsymonitor;
using com.quavanex.catjsystem.catjsyodt;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
using System.ComponentModel;
using System;

namespace com.quavanex.catjsystem.catjsyodt
{
	
	/// <summary>
	/// LocalOdtStarter class.
	/// <BR>
	/// <B><U>Role:</U></B>
	/// This class is the main entry of LocalOdt. It invokes the <B>main</B> method of CATLocalOdtSupport.
	/// It can be arguments passed to the process. Please refer to CATOdtInitManager to perform a specific ODT.
	/// </summary>
	public sealed partial class CATLocalOdtStarter
	{
		
		/// <summary>
		/// Main system function of CATLocalOdtStarter
		/// </summary>
		/// <param name="args">
		/// arguments passed to the streamer
		/// </param>
		public static void  main(System.String[] args, java.util.Properties iEnvironment)
		{
			// All starter work runs in the constructor; main keeps no reference to the instance.
			new CATLocalOdtStarter(args, iEnvironment);
		}
		
		private System.String _envName;
		
		
		[JavaInterfaces("1;com/quavanex/catjsystem/catjsymonitor/CATIMonitorListener;")]
		[InnerAttribute]
		[JavaFlags(32)]
		public class MonitorListener : CATIMonitorListener
		{
			[EditorBrowsable(EditorBrowsableState.Never)]
			[JavaFlags(32770)]
			private CATLocalOdtStarter _starter;
			
			public virtual void  writeToClient(System.String message)
			{
				// Monitor messages go straight to standard output and are not routed through an
				// ODT support.
				java.lang.System.@out.println(message);
			}
			public MonitorListener(CATLocalOdtStarter iStarter)
			{
				this._starter = iStarter;
				// Reading the class of a null reference throws, so a null starter is rejected at
				// construction, the same way a Java inner class rejects a null outer instance.
				if (iStarter == null)
				{
					ObjectImpl.getClass(iStarter);
				}
			}
			
			[JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
			[JavaFlags(4227077)]
			public virtual System.Object MemberwiseClone()
			{
				ObjectImpl.clone(this);
				return base.MemberwiseClone();
			}
			
			[JavaFlags(4227073)]
			public override System.String ToString()
			{
				return ObjectImpl.jloToString(this);
			}
		}
		
		[JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		[JavaFlags(4227077)]
		public System.Object MemberwiseClone()
		{
			ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}

		[JavaFlags(4227073)]
		public override System.String ToString()
		{
			return ObjectImpl.jloToString(this);
		}
	}
}
