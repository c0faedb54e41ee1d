// Used by 027 IPDPPRServicesReplica, which makes one replica attribute per property of an
// IEPPCInfo (pcinfo), properties 0..9. As for the class AttributeProperties there, each attribute is named by its property id.
using AttributeType = com.quavanex.catjsystem.catjsyreplica.AttributeType;

namespace com.quavanex.selveto.ipdwsconstants
{
	/// <summary>Replica attribute names and types of the 10 properties of an IEPPCInfo (pcinfo).</summary>
	public class IPDCPCInfo
	{
		public static readonly string[] names = { "0", "1", "2", "3", "4", "5", "6", "7", "8", "9" };
		public static readonly AttributeType[] types = { AttributeType.String, AttributeType.String, AttributeType.String, AttributeType.String, AttributeType.String, AttributeType.String, AttributeType.String, AttributeType.String, AttributeType.String, AttributeType.String };
	}
}
