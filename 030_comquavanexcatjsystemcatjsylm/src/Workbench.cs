using com.quavanex.catjsystem.catjsylm;

namespace com.quavanex.catjsystem.catjsylm
{
	/// <summary>
	/// Java to C# conversion for package com.quavanex.catjsystem.catjsylm
	/// </summary>
	public class Workbench : com.quavanex.catjsystem.catjsylm.Component
	{
		/// <summary>
		/// Workbenches carry a single authorization set via Component(string).
		/// </summary>
		public Workbench(string iname) : base(iname)
		{
		}
		public override string getPrefix()
		{
			return "W:";
		}
        
		public override string getTypeName()
		{
			return "Workbench";
		}
	}
}
