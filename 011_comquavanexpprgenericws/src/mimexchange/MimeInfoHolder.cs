// The v1 holder of the MIME description (com.quavanex.mimexchange), used by (011 IPPRGenericServices,
// PPRGenericServicesHelper getDocumentStream1); same shape as the v2 com.quavanex.pprgenericws.MimeInfoHolder.
using com.quavanex.catjwsinfra.catjwsitype;
namespace com.quavanex.mimexchange
{
	/// <summary>Out-parameter holder filled by getDocumentStream1 (v1) alongside the stream.</summary>
	public class MimeInfoHolder : Holder
	{
		public com.quavanex.pprgenericws.MimeInfo value;

		public MimeInfoHolder()
		{
		}

		public MimeInfoHolder(com.quavanex.pprgenericws.MimeInfo iValue)
		{
			value = iValue;
		}

		public virtual com.quavanex.pprgenericws.MimeInfo getValue()
		{
			return value;
		}

		public virtual void setValue(com.quavanex.pprgenericws.MimeInfo iValue)
		{
			value = iValue;
		}
	}
}
