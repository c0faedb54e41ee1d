/*
 * Models a product as a Component with an id, a description, a visibility flag and five lists that
 * the set methods fill from arrays. authorizeBy walks these lists, so a granting product is
 * recorded in authorizedBy[0] of this product and of every product it authorizes, and is added to
 * its options, workbenches and framework levels. Component.isAuthorizedBy later matches a
 * context's transaction products against that record.
 */
using System;
using System.Collections;
using com.quavanex.catjsystem.catjsylm;

namespace com.quavanex.catjsystem.catjsylm
{
	/// <summary>
	/// Java to C# conversion for package com.quavanex.catjsystem.catjsylm
	/// </summary>
	public class CATLMProduct : Component
	{
		public int id;
		public string description;
		public bool hasLicenseValue;
		private bool isVisibleValue;

		private ArrayList prerequires;
		private ArrayList authorizes;
		private ArrayList frameworks;
		private ArrayList options;
		private ArrayList workbenches;

		public CATLMProduct(string iname, string idesc, int iid, bool hasLicense, bool iisVisible) : base(iname)
		{
			id = iid;
			description = idesc;
			hasLicenseValue = hasLicense;
			isVisibleValue = iisVisible;

			prerequires = new ArrayList();
			authorizes = new ArrayList();
			frameworks = new ArrayList();
			options = new ArrayList();
			workbenches = new ArrayList();
		}

		/// <summary>
		/// Component.ToString uses this prefix, so a licensed product named X prints as
		/// "&lt;P:X*&gt;" and an unlicensed one as "&lt;P:X&gt;".
		/// </summary>
		public override string getPrefix()
		{
			return "P:";
		}
		public override string getTypeName()
		{
			return "Product";
		}
		public override string getName()
		{
			return name;
		}
        
		/// <summary> 
		/// Gets the id.
		/// </summary>
		public virtual int getID()
		{
			return id;
		}


		/// <summary> 
		/// Gets the description.
		/// </summary>
		public virtual string getDescription()
		{
			return description;
		}


		/// <summary> 
		/// Indicates whether the product is displayed/visible
		/// </summary>
		public virtual bool isVisible()
		{
			return isVisibleValue;
		}


		/// <summary> 
		/// Indicates whether the product is licensed.
		/// </summary>
		public override bool isLicensed()
		{
			return hasLicenseValue;
		}
        
		
		public virtual void  setPrerequires(Component[] tab)
		{
			for (int i = 0; i < tab.Length; i++)
				prerequires.Add(tab[i]);
		}


		public virtual void  setAuthorizes(Component[] tab)
		{
			for (int i = 0; i < tab.Length; i++)
			{
				if (tab[i] != null)
					authorizes.Add(tab[i]);
			}
		}


		/// <summary>
		/// Pairs tab[i] with levels[i], so levels needs at least tab.Length entries. A level
		/// outside 1 to 5 is accepted here but makes Framework.authorize throw CATLMException once
		/// authorizeBy reaches it.
		/// </summary>
		public virtual void  setFrameworks(Framework[] tab, int[] levels)
		{
			for (int i = 0; i < tab.Length; i++)
			{
				FrameworkLevel fl = new FrameworkLevel(tab[i], levels[i]);
				frameworks.Add(fl);
			}
		}

		public virtual void  setOptions(Component[] tab)
		{
			for (int i = 0; i < tab.Length; i++)
				options.Add(tab[i]);
		}


		public virtual void  setWorkbenches(Component[] tab)
		{
			for (int i = 0; i < tab.Length; i++)
				workbenches.Add(tab[i]);
		}
		/// <summary> 
		/// Displays to the std output stream.
		/// </summary>
		public override void  dump()
		{
			base.dump();
			System.Console.Out.WriteLine("  Description: " + description);
			dumpSet("  Prerequires:", prerequires);
			dumpSet("   Authorizes:", authorizes);
			dumpSet("   Frameworks:", frameworks);
			dumpSet("      Options:", options);
			dumpSet("  Workbenches:", workbenches);
		}


		/// <summary> 
		/// Records the given product as authorizing this product and everything it authorizes.
		/// </summary>
		public virtual void  authorizeBy(CATLMProduct p)
		{
			// This test keeps the walk finite: if A authorizes B and B authorizes A,
			// A.authorizeBy(p) records p and calls B.authorizeBy(p). That call records p and calls
			// A.authorizeBy(p), which finds p already present and returns.
			if (!authorizedBy[0].Contains(p))
			{
				authorizedBy[0].Add(p);

				foreach (CATLMProduct child in authorizes)
				{
					if (child != null)
						child.authorizeBy(p);
				}
				foreach (Component child in options) child.authorize(p);
				foreach (Component child in workbenches) child.authorize(p);
				foreach (FrameworkLevel child in frameworks) child.authorize(p);
			}
		}

	}

}
