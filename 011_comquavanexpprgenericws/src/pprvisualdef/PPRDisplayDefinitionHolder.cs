// Display definitions of the PPR generic web service (com.quavanex.pprgenericws.pprvisualdef), used by
// (011 IPPRGenericServices2 holders, 027 IPDConfigurationManager.fillVisualCharacteristics).
using com.quavanex.catjwsinfra.catjwsitype;
namespace com.quavanex.pprgenericws.pprvisualdef
{
	/// <summary>Out-parameter holder for a PPRDisplayDefinition.</summary>
	public class PPRDisplayDefinitionHolder : Holder
	{
		public PPRDisplayDefinition value;

		public PPRDisplayDefinitionHolder()
		{
		}

		public PPRDisplayDefinitionHolder(PPRDisplayDefinition iValue)
		{
			value = iValue;
		}

		public virtual PPRDisplayDefinition getValue()
		{
			return value;
		}

		public virtual void setValue(PPRDisplayDefinition iValue)
		{
			value = iValue;
		}
	}
}
