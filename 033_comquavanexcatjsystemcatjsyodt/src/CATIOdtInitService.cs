/*
 * Declares a one-call initialization taking a name and an Odt support object.
 */
namespace com.quavanex.catjsystem.catjsyodt
{

	public interface CATIOdtInitService
	{
		void init(System.String iName, CATIOdtSupport iSupport);
	}
}
