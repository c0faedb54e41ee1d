/*
 * Holder around a PackageDefinition array, the output parameter of getPackagesDefinition in the
 * service base; the public value field and getValue/setValue share one reference, which is null
 * until set.
 */
using com.quavanex.catjwsinfra.catjwsitype;
using com.quavanex.pprgenericws;
namespace com.quavanex.pprgenericws
{
	public class PackageDefinitionArrayHolder:Holder
	{
		
		public PackageDefinition[] value;
		
		public PackageDefinitionArrayHolder()
		{
		}
		
		public PackageDefinitionArrayHolder(PackageDefinition[] iValue)
		{
			value = iValue;
		}
		
		public virtual PackageDefinition[] getValue()
		{
			return value;
		}
		
		public virtual void  setValue(PackageDefinition[] iValue)
		{
			value = iValue;
		}
	}
}
