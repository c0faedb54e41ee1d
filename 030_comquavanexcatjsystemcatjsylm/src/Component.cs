using System;
using System.Collections;
using com.quavanex.catjsystem.catjsylm;

namespace com.quavanex.catjsystem.catjsylm
{
	
	/// <summary>
	/// Java to C# conversion for package com.quavanex.catjsystem.catjsylm
	/// </summary>
	public class Component
	{
		public string name;
		/// <summary>
		/// Array of sets: plain components use only index 0, while Framework keeps one set per
		/// authorization level.
		/// </summary>
		public ArrayList[] authorizedBy;

		// ......................................
		public Component()
		{
		}


		public Component(string iname)
		{
			name = iname;
			authorizedBy = new ArrayList[1]; // set for LUM
			authorizedBy[0] = new ArrayList(); // set for LUM
		}


		/// <summary>
		/// Returns an identifying letter for the Component (C for generic product, 
		/// F for Framework, P for product with license, O for Option,
		/// W for product without any license)
		/// </summary>
		public virtual string getPrefix()
		{
			return "C:";
		}
		/// <summary>
		/// Returns a type name (Name of Class for debug)
		/// </summary>
		public virtual string getTypeName()
		{
			return "Component";
		}
		/// <summary>
		/// Indicates whether the Component requires a license
		/// </summary>
		public virtual bool isLicensed()
		{
			return false;
		}
		public override string ToString()
		{
			string has_licence = isLicensed() ? "*>" : ">";
			return "<" + getPrefix() + name + has_licence;
		}
        

		/// <summary> 
		/// Returns the name of the product.
		/// </summary>
		public virtual string getName()
		{
			return name;
		}
    

		///<summary>
		///Adds authorization.</summary>
		/// <param name="p">
		/// Product to be authorized</param>
		public virtual void   authorize(com.quavanex.catjsystem.catjsylm.CATLMProduct p)
		{
			// No duplicate check; a product added twice appears twice in dump but does not change
			// isAuthorizedBy.
			authorizedBy[0].Add(p);
		}
  

		/// <summary>
		/// Called by dump() for authorization output</summary>
		/// <param name="title">
		/// Title</param>
		/// <param name="set">
		/// ArrayList</param>
		public virtual void dumpSet(string title, ArrayList set)
		{
			if (set == null) return;
			System.Console.Out.Write(title);
			for (int i = 0; i < set.Count; i++)
			{
				System.Console.Out.Write(" ");
				System.Console.Out.Write(set[i]);
			}
			System.Console.Out.WriteLine("");
		}


		/// <summary>
		/// Dumps the object to debug info</summary>
		public virtual void dump()
		{
			System.Console.Out.WriteLine("\n" + getTypeName() + " " + name + ":");
			// A length of 1 means a single unlevelled set; longer arrays are printed per level,
			// and null levels are skipped by dumpSet.
			if (authorizedBy.Length == 1)  // LUM set
				dumpSet("Authorized by:", authorizedBy[0]);
			else
			{
				for (int i = 0; i < authorizedBy.Length; i++)
					dumpSet("Authorized " + (i + 1) + ":", authorizedBy[i]);
			}
		}
        

		/// <summary>
		/// CATLM authorization function, indicates if product was authorized in a given context</summary>
		/// <param name="context">
		/// Transaction context</param>
		/// <returns>
		/// True if the context parameter authorizes this component, false otherwise</returns>
		public virtual bool isAuthorizedBy(CATLMContext context)
		{
			int transCount = context.getTransactionCount();
			if (transCount == 0)
				return false;

			for (int i = 0; i < transCount; i++)
				if (authorizedBy[0].Contains(context.getTransaction(i).product))
					return true;
			return false;
		}

	}
}
