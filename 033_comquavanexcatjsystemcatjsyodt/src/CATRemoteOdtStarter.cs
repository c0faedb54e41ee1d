using com.quavanex.catjsystem.catjsymonitor;
using java.io;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
using System;

namespace com.quavanex.catjsystem.catjsyodt
{
	/// <summary>
	/// Launcher for client of Remote ODT. This class implements connection of the
	/// client side of ODT with the server running the real data collection of the 
	/// testbed.
	/// </summary>
	public sealed partial class CATRemoteOdtStarter
	{
		
		// For web browser remote applications testing, keeps url of server (useless
		// for simple RemoteOdt clients).
		private System.String _wasURL;

		private static System.String SERVER_AUTHORIZATION;
		
		
		/// <summary>
		/// Main system function of CATRemoteOdtStarter.
		/// </summary>
		/// <param name="args">arguments passed to the process</param>
		/// <param name="iEnvironment">environment to use</param>
		public static void  main(System.String[] args, java.util.Properties iEnvironment)
		{
			new CATRemoteOdtStarter(args, iEnvironment);
		}

        

		/// <summary> write argument to socket connection
		/// </summary>
		[JavaThrownExceptions("1;java/io/IOException;")]
		private void  marchallArgs(System.String[] args, java.io.OutputStream iOutput)
		{
			// Number of arguments
			iOutput.write(StringImpl.getBytes(System.Convert.ToString(args.Length)));
			// Each value, starting with the count, ends in a newline, so args {"a","b"} is written
			// as "2\na\nb\n"; an argument that contains a newline would be read back as two.
			iOutput.write('\n');
			
			// User Args
			for (int i = 0; i < args.Length; i++)
			{
                // getBytes uses the platform default charset, so the reader must decode with the
                // same one.
                iOutput.write(StringImpl.getBytes(args[i]));
                iOutput.write('\n');
            }
		}

	    [JavaFlags(4227077)]
		[JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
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
