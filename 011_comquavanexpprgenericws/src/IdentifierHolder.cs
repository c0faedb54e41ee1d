/*
 * Holder around a single Identifier, the output parameter of createObject in the service base; the
 * public field and the accessors read and write the same reference.
 */
using com.quavanex.catjwsinfra.catjwsitype;
using com.quavanex.pprgenericws;
namespace com.quavanex.pprgenericws
{
	public class IdentifierHolder:Holder
	{
		
		public Identifier value;
		
		public IdentifierHolder()
		{
		}
		
		public IdentifierHolder(Identifier iValue)
		{
			value = iValue;
		}
		
		public virtual Identifier getValue()
		{
			return value;
		}
		
		public virtual void  setValue(Identifier iValue)
		{
			value = iValue;
		}
	}
}
