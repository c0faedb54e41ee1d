using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
using System;

namespace com.quavanex.catjsystem.catjsyodt
{
	
	/// <summary>
	/// This class is a facility to allow odt code coverage metric. It is able to measure the
	/// percent of code coverage according to the entire application source code.
	/// What is measured when using this class is real code invocation, different from direct
	/// url testing without pulling hooks (see ADL documentation to learn about hooks), that
	/// is based on tests created by ADL developpers. This class is only used by ADLAps.
	/// </summary>
	public partial class CATPureCoverage
	{
		
		/// <summary>
		/// pure coverage file name created during odt run, retrived when invoking stopAndGetFile method.
		/// </summary>
		private const System.String COVERAGE_FILENAME = "c:\\temp\\COV_WAS.txt";

		private const System.String COVERAGE_CLASS = "com.Rational.Coverage";

		/// <summary>
		/// This method starts coverage recording. A test is performed at this time to
		/// determine whether coverage is running or not. Returns true is Coverage has started.
		/// Initialize the coverage metric.
		/// </summary>
		public static bool start()
		{
			// When coverage is not running, start returns false without touching any recording
			// state.
			if (CATPureCoverage.isRunning() != CATPureCoverage.OK)
				return false;
			// Recording is first stopped and disabled so that each run starts from a known state.
			CATPureCoverage.stopRecordingData();
			CATPureCoverage.disableRecordingData();
			if (CATPureCoverage.startRecordingData() != CATPureCoverage.OK)
				return false;
			return true;
		}
		
		/// <summary>
		/// This method stops the coverage recording, creates the coverage file (it has been erased
		/// when the server started). Retrieves the coverage file and send it to the client.
		/// Terminates coverage metric.
		/// </summary>
		[JavaThrownExceptions("1;java/io/FileNotFoundException;")]
		public static java.io.InputStream stopAndGetFile()
		{
			if (CATPureCoverage.isRunning() != CATPureCoverage.OK)
				return null;
			CATPureCoverage.stopRecordingData();
			// The recording is disabled only after a successful save; if saving fails, it stays
			// enabled.
			if (CATPureCoverage.saveData() != CATPureCoverage.OK)
				return null;
			CATPureCoverage.disableRecordingData();
			
			// The file is read from a fixed path, so it must be the same location the coverage
			// tool writes to.
			return new java.io.FileInputStream(COVERAGE_FILENAME);
		}
		
		// Methods dealing with invocation of a static method of a class through reflection
		private static int staticCall(System.String className, System.String methodName)
		{
			// Any outcome that is not OK is seen by callers only as a code different from OK.
			return staticCall(className, methodName, new java.lang.Class[0], new System.Object[0]);
		}
		
		public static int isRunning()
		{
			return staticCall(COVERAGE_CLASS, "isRunning");
		}
		
		public static int disableRecordingData()
		{
			return staticCall(COVERAGE_CLASS, "disableRecordingData");
		}
		
		public static int startRecordingData()
		{
			return staticCall(COVERAGE_CLASS, "startRecordingData");
		}
		
		public static int stopRecordingData()
		{
			return staticCall(COVERAGE_CLASS, "stopRecordingData");
		}
		
		public static int isRecordingData()
		{
			return staticCall(COVERAGE_CLASS, "isRecordingData");
		}
		
		public static int clearData()
		{
			return staticCall(COVERAGE_CLASS, "clearData");
		}
		
		public static int saveData()
		{
			return staticCall(COVERAGE_CLASS, "saveData");
		}
		
		public static int addAnnotation(System.String annotation)
		{
			java.lang.Class[] types = new java.lang.Class[1];
			types[0] = java.lang.Class.FromType(typeof(System.String));
			System.Object[] values = new System.Object[1];
			values[0] = annotation;
			// The String parameter type must match the target method's signature for the
			// reflective lookup to find it.
			return staticCall(COVERAGE_CLASS, "addAnnotation", types, values);
		}

        /// <summary>
        /// Success code.
        /// </summary>
        public const int OK = 1;

        /// <summary>
        /// Failure code.
        /// </summary>
        public const int KO = 0;

        /// <summary>
        /// Error code.
        /// </summary>
        public const int ERROR = -1;

		[JavaFlags(4227077)]
		[JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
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
}
