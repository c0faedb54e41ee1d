using System;
using System.Collections;

namespace com.quavanex.catjwsinfra.clrbridge
{
	/// <summary>
	/// Summary description for CATServiceManagerClr.
	/// </summary>
	public class CATServiceManagerClr : ICATServiceManagerClr
	{
	    private CATServiceManager _manager;
	    
        public CATServiceManagerClr()
		{
		}
		
		/// <summary>
		/// Created lazily on first use and kept for the lifetime of this object.
		/// </summary>
		private CATServiceManager getManager()
		{
			if(_manager == null)
			{				
	    		// remind proxy are loaded on-demand (see CATClientSoapEngine)
		        // NEED to cast object type whith a cast method to force load these classes
		        Type objectTypeClient = typeof(CATServiceManagerClient);
		        // Naming both types forces their classes to load before the manager instance is
		        // obtained, because proxies are loaded on demand.
		        Type objectTypeSoap   = typeof(com.quavanex.catjwsinfra.transport.soap.IWsClientTransportDsSoapImpl);
		        _manager = CATServiceManager.getInstance();
			}

			return _manager;
		}

		public ICATJWSComInterface findService(string iServiceName)
		{
			try
			{
				object proxy = getManager().findService(iServiceName);
	
		    	// C'est un objet Java. il convient de le transformer en qqch compréhensible par C#
		    	// caster le résultat en l'interface de proxy attendue
				return ClrConverter.ConvertToClrProxy(proxy);
			}
			catch(Exception exp)
			{
				// Any failure is printed and turned into null, so callers must check for null
				// rather than catch.
				System.Console.WriteLine(exp.ToString());
				return null;
			}
		}

		public ICategorizedServiceClr[] findServices(string[] categoryKeys, string[] categoryValues)
		{
		    // assume parameters arrays are same lengths
            if(categoryKeys.Length != categoryValues.Length) 
            {
            	// Unequal key and value counts would misalign pairs, so they are rejected.
            	throw new CATServiceException();
            }
                
		    // generate expected categories map
		    java.util.Hashtable categories = new java.util.Hashtable();
		    for(int ind = 0, lg = categoryKeys.Length; ind < lg; ind++)
            {
            	// With a duplicate key, the later value replaces the earlier one.
            	categories.put(categoryKeys[ind], categoryValues[ind]);
            }
		    
		    // look
		    java.util.Vector services = getManager().findServices(categories);
            ICategorizedServiceClr[] clrServices = null;
            //
            // some services is found  
            if(services != null)
            {
            	clrServices = new ICategorizedServiceClr[services.size()];
                for(int ind = 0, lg = services.size(); ind < lg; ind++) // convert to clr objects
                {
                	clrServices[ind] = new CategorizedServiceClr((CategorizedService) services.elementAt(ind));
                }
            }

		    return clrServices;
		}
		
		public IInterfaceDescriptorClr getInterface(string iServiceName)
		{
			// The result is cast to the descriptor type, so any other type throws here.
			InterfaceDescriptor interfaceDescriptor = (InterfaceDescriptor) getManager().getInterface(iServiceName);
            		
            IInterfaceDescriptorClr descriptorsClr = null;
            if(interfaceDescriptor != null)
            {
	            descriptorsClr = new InterfaceDescriptorClr(interfaceDescriptor);
            }
			
            return descriptorsClr;
		}
	}

} // end of file
