// Used by 027 IPDConfigurationManager and the trace fields of 027/044.
namespace com.quavanex.selveto.ipdutilities
{
	using com.quavanex.catjsystem;

	public class IPDUtilities
	{
		/// <summary>The trace of a class of the IPD web service (named after the class).</summary>
		public static CATTrace getTrace(System.Type iType)
		{
			return CATTrace.getTrace(iType);
		}
	}
}
