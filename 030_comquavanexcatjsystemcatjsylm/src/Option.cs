using com.quavanex.catjsystem.catjsylm;

namespace com.quavanex.catjsystem.catjsylm
{
	/// <summary>
	/// Java to C# conversion for package com.quavanex.catjsystem.catjsylm
	/// </summary>
	public class Option : com.quavanex.catjsystem.catjsylm.Component
	{
		/// <summary>
		/// Options carry a single authorization set via Component(string).
		/// </summary>
		public Option(string name) : base(name)
		{
		}
		public override string getPrefix()
		{
			return "O:";
		}
        
		public override string getTypeName()
		{
			return "Option";
		}
	}
}
