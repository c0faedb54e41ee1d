using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace com.quavanex.catjsystem.catjsylm
{
    /// <summary>
    /// LUM object for JNI, should be a singleton.
    /// To get an instance it is required:
    /// <pre>
    /// To init the MagiCAP structure,
    /// DSLUMjni(int hbPeriod, boolean traceOn) // 36000L is OK
    /// 
    /// To request a token hence a transaction id,
    /// public synchronized int request(int license);
    /// 
    /// To release a potential token according to a TransactionId
    /// public synchronized void release(int tranId);
    /// 
    /// To check if a transaction is alive, i.e. if the token is used.
    /// public synchronized void check(int tranId);
    /// 
    /// To print the DSDObject.
    /// public java.lang.String toString()
    /// 
    /// To return all possible license entities.
    /// public synchronized int[] getLicenseArray();
    /// </pre>
    /// </summary>
    public sealed class DSLUMjni : InternalLM
    {
        /// <summary>
        /// Sets up a single native license session. request returns a transaction id that is later
        /// passed to check and release.
        /// </summary>
        [DllImport("CATLMclr", CallingConvention = CallingConvention.Cdecl)]
        [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_BSTR)]
        private static extern string[] FillStrArray();
        /// <summary>
        /// The heart beat period in second.
        /// </summary>
        private int heartBeatPeriod;

        /// <summary>
        /// True if we want to have stdout messages.
        /// </summary>
        private bool traceOn;

        /// <summary>
        /// Static, so it holds the value returned by the latest init call on any instance.
        /// </summary>
        private static int version;

        /// <summary>
        /// The highest supported version
        /// </summary>
        private const int supportedVersion = 12345;

        [DllImport("CATLMclr", CallingConvention = CallingConvention.Cdecl)]
        private extern static int _make(bool traceOn, int hbPeriod);

        [DllImport("CATLMclr", CallingConvention = CallingConvention.Cdecl)]
        private extern static int _unmake();

        [DllImport("CATLMclr", CallingConvention = CallingConvention.Cdecl)]
        private extern static int _request(int Licence);

        [DllImport("CATLMclr", CallingConvention = CallingConvention.Cdecl)]
        private extern static int _release(int tranId);

        [DllImport("CATLMclr", CallingConvention = CallingConvention.Cdecl)]
        private extern static int _check(int tranId);

        [DllImport("CATLMclr", CallingConvention = CallingConvention.Cdecl)]
        [return: MarshalAs(UnmanagedType.LPStr)]
        private extern static string _getLastError();

        [DllImport("CATLMclr", CallingConvention = CallingConvention.Cdecl)]
        [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_I4)]
        private extern static int[] _getLicenseArray();

        public DSLUMjni(int hbPeriod, bool traceFlag)
        {
            traceOn = traceFlag;
            heartBeatPeriod = hbPeriod;
        }

        /// <summary>
        /// Opens the native session with the trace flag and the heart beat period given to the
        /// constructor.
        /// </summary>
        [MethodImpl(MethodImplOptions.Synchronized)]
        public void init()
        {
            version = _make(traceOn, heartBeatPeriod);
        }

        public override string ToString()
        {
            return "DSLUMclr";
        }

        /// <summary>
        /// A negative native result means failure, and the native error text becomes the exception
        /// message. Any non-negative result is returned as the transaction id.
        /// </summary>
        [MethodImpl(MethodImplOptions.Synchronized)]
        public int request(int license)
        {
            int ret = _request(license);
            if (ret < 0)
                throw new CATLMException(_getLastError());
            return ret;

        }

        /// <summary>
        /// The native call reports success only by returning exactly 1. Any other value raises an
        /// exception carrying the native error text.
        /// </summary>
        [MethodImpl(MethodImplOptions.Synchronized)]
        public void release(int tranID)
        {
            if (1 != _release(tranID))
            {
                string str = DSLUMjni._getLastError();
                throw new CATLMException(str);
            }

        }

        /// <summary>
        /// As with release, only a return of 1 counts as success. Any other value throws with the
        /// native error text.
        /// </summary>
        [MethodImpl(MethodImplOptions.Synchronized)]
        public void check(int tranid)
        {
            if (1 != _check(tranid))
                throw new CATLMException(_getLastError());

        }

        private void traceln(string what)
        {
            if (traceOn)
                java.lang.System.@out.println(what);
        }

        /// <summary>
        /// Always returns null.
        /// </summary>
        public string[] getServerArray()
        {
            return null;
        }

        /// <summary>
        /// Synchronized like the token calls, so the array is not fetched while a request, check or
        /// release on this instance is in progress.
        /// </summary>
        [MethodImpl(MethodImplOptions.Synchronized)]
        public int[] getLicenseArray()
        {
            return DSLUMjni._getLicenseArray();
        }

        public object MemberwiseClone()
        {
            com.ms.vjsharp.lang.ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }

    }
}
