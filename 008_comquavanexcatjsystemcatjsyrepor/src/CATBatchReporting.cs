namespace com.quavanex.catjsystem.catjsyreporting {
	/// <summary>
	/// Batch entry point for reporting; it adds nothing to the base type and relies on CATIOdt for
	/// its behaviour.
	/// </summary>
	public class CATBatchReporting : com.quavanex.catjsystem.catjsyodt.CATIOdt {
		public CATBatchReporting() {
		}
	}
}
