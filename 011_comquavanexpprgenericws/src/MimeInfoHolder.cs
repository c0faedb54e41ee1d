/*
 * Holder around a MimeInfo, taken as the oMimeInfo parameter of getDocumentStream1 in the service
 * base; the field and the accessors share one reference.
 */
using com.quavanex.catjwsinfra.catjwsitype;
using com.quavanex.pprgenericws;
namespace com.quavanex.pprgenericws
{
	public class MimeInfoHolder:Holder
	{
		
		public MimeInfo value;
		
		public MimeInfoHolder()
		{
		}
		
		public MimeInfoHolder(MimeInfo iValue)
		{
			value = iValue;
		}
		
		public virtual MimeInfo getValue()
		{
			return value;
		}
		
		public virtual void  setValue(MimeInfo iValue)
		{
			value = iValue;
		}
	}
}
