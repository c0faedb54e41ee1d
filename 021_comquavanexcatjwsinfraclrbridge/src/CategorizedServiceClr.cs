/*
 * Presents a CategorizedService to CLR callers, reading its id and proxy from the service on each
 * call and answering category queries from the Hashtable read once at construction.
 */
using System.Collections;

namespace com.quavanex.catjwsinfra.clrbridge
{
	/// <summary>
	/// Summary description for CategorizedServiceClr.
	/// </summary>
	internal class CategorizedServiceClr : ICategorizedServiceClr
	{
		private CategorizedService   _service;
		private java.util.Hashtable  _categories;
		
		internal CategorizedServiceClr(CategorizedService service)
		{
			_service    = service;
			_categories = service.getCategories();
		}

        public string getId()
		{
            return _service.getId();
		}
        
        public ICATJWSComInterface getProxy()
        {
        	// use the current converter installed by the process
        	return ClrConverter.ConvertToClrProxy(_service.getProxy());
        }
        
        public string[] getCategoryNames()
        {        	
            // The array is sized from size() before enumerating, and each key is cast to string,
            // so a table with keys a and b gives a length-2 array in the Hashtable's enumeration
            // order.
            string [] keyArray = new string[_categories.size()];
            java.util.Enumeration en = _categories.keys();
            int ind = 0;
            while(en.hasMoreElements())
            {
            	keyArray[ind] = (string) en.nextElement();
            	ind++;
            }
            return keyArray;
        }
        
        public string getCategoryValue(string categoryKey)
        {
            // Returns null when the key is absent, and a value that is not a string fails the
            // cast.
            return (string) _categories.get(categoryKey);
        }
    }
}
