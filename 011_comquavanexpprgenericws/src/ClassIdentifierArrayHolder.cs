/*
 * Wraps a ClassIdentifier array in a Holder and is the oTypes parameter of
 * getClassesShortDefinition in the service base. The public value field and getValue/setValue read
 * and write the same reference, which is null until set.
 */
using com.quavanex.catjwsinfra.catjwsitype;
using com.quavanex.pprgenericws;
namespace com.quavanex.pprgenericws
{
	public class ClassIdentifierArrayHolder:Holder
	{
		
		public ClassIdentifier[] value;
		
		public ClassIdentifierArrayHolder()
		{
		}
		
		public ClassIdentifierArrayHolder(ClassIdentifier[] iValue)
		{
			value = iValue;
		}
		
		public virtual ClassIdentifier[] getValue()
		{
			return value;
		}
		
		public virtual void  setValue(ClassIdentifier[] iValue)
		{
			value = iValue;
		}
	}
}
