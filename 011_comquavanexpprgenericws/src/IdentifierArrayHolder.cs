/*
 * Holder around an Identifier array, the output parameter of createObjects in the service base;
 * the public value field and getValue/setValue share one reference.
 */
using com.quavanex.catjwsinfra.catjwsitype;
using com.quavanex.pprgenericws;
namespace com.quavanex.pprgenericws
{
	public class IdentifierArrayHolder:Holder
	{
		
		public Identifier[] value;
		
		public IdentifierArrayHolder()
		{
		}
		
		public IdentifierArrayHolder(Identifier[] iValue)
		{
			value = iValue;
		}
		
		public virtual Identifier[] getValue()
		{
			return value;
		}
		
		public virtual void  setValue(Identifier[] iValue)
		{
			value = iValue;
		}
	}
}
