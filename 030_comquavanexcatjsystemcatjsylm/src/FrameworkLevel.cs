/*
 * Pairs a framework with the level a product grants it. setFrameworks builds these pairs, and
 * authorize passes the product and the level on to Framework.authorize, which accepts only levels
 * 1 to 5.
 */
using com.quavanex.catjsystem.catjsylm;

namespace com.quavanex.catjsystem.catjsylm
{
	/// <summary>
	/// Java to C# conversion for package com.quavanex.catjsystem.catjsylm
	/// </summary>
	public class FrameworkLevel
	{
		public com.quavanex.catjsystem.catjsylm.Framework framework;
		public int level;
        
		public FrameworkLevel(com.quavanex.catjsystem.catjsylm.Framework comp, int lev)
		{
			framework = comp;
			level = lev;
		}


		public override string ToString()
		{
			return "[" + framework + " " + level + "]";
		}


		public virtual void  authorize(com.quavanex.catjsystem.catjsylm.CATLMProduct p)
		{
			framework.authorize(p, level);
		}
	}
}
