using System;
using System.Collections;
using com.quavanex.catjsystem.catjsylm;

namespace com.quavanex.catjsystem.catjsylm
{
	
	/// <summary>
	/// Java to C# conversion for package com.quavanex.catjsystem.catjsylm
	/// </summary>
	public class Framework : com.quavanex.catjsystem.catjsylm.Component
	{
		public const int maxLevel = 5;

		public Framework(string iname)
		{
			name = iname;
			// Slots start null and are created on first use by authorize; slot i holds products
			// granting level i+1.
			authorizedBy = new ArrayList[maxLevel]; // set for DSLUM
		}


		public override string getPrefix()
		{
			return "F:";
        }
        
		public override string getTypeName()
		{
			return "Framework";
		}


		///<summary>
		///Adds authorization</summary>
		/// <param name="p">
		/// Product to be authorized</param>
		/// <param name="level">
		/// Authorization Level</param>
		public virtual void  authorize(com.quavanex.catjsystem.catjsylm.CATLMProduct p, int level)
		{
			// Levels are 1-based here; level 3 goes to slot 2.
			if (level < 1 || level > maxLevel)
				throw new CATLMException("Invalid authorization level " + level);

			if (authorizedBy[level - 1] == null) // resize internal array
				authorizedBy[level - 1] = new ArrayList();

			authorizedBy[level - 1].Add(p);
		}


		///<summary>
		///CATLM authorization function, indicates whether the context passed in as parameter allows
		/// to use this component at a specified level or higher.</summary>
		public virtual bool isAuthorizedBy(CATLMContext context, int level)
		{
			// Level 0 is accepted as a query but maps to index 0 like level 1.
			if (level < 0 || level > maxLevel)
				return false;

			int levelIndex = (level == 0) ? 0 : level - 1;
			int transCount = context.getTransactionCount();

			// Scans slots strictly below levelIndex, so level 0 or 1 scans nothing and always
			// returns false, and level 3 checks slots 0 and 1 only.
			for (int i = 0; i < levelIndex; i++)
				for (int j = 0; j < transCount; j++)
					if (authorizedBy[i] != null && authorizedBy[i].Contains(context.getTransaction(j).product))
						return true;

			return false;
		}
	}
}
