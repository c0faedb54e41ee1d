/*
 * Static helpers for web services: they wrap an object's requested attribute values in an
 * IPDArray, keep a Hashtable in the current CATSession under a fixed key, and read the ids of
 * IPDBaseDataObject instances. The private constructor prevents instances, so the class is used
 * only through its static members.
 */
namespace com.quavanex.selveto.ipdutilities
{
	using System;

	using com.quavanex.catjsystem;
	using com.quavanex.selveto.ipdif;
	using com.ms.vjsharp.cor;
	using com.ms.vjsharp.lang;
	using PPRIPDAttributeNotFoundException = com.quavanex.selveto.pprwebbrowser.exception.PPRIPDAttributeNotFoundException;
	using PPRIPDException = com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException;

	public class IPDNETUtils : IPDNETWebService
	{
		private const System.String SESSIONDATAKEY_SESSIONTABLE = "sessionTable";

		[JavaThrownExceptions("2;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDAttributeNotFoundException;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;")]
		public static IPDArray getAttributesIPDArray(IPDBaseDataObject ipdObject, System.String[] iAttrNames)
		{
			return new IPDArray(ipdObject.getAttributes(iAttrNames));
		}

		public static java.util.Hashtable getSessionTable()
		{
			return (java.util.Hashtable) CATSession.getCurrentSession().getProperty(SESSIONDATAKEY_SESSIONTABLE);
		}

		/// <summary>
		/// Replaces any table already stored under the key, so its earlier entries can no longer be
		/// reached through getSessionTable.
		/// </summary>
		public static java.util.Hashtable getNewSessionTable()
		{
			java.util.Hashtable hashtable = new java.util.Hashtable();
			CATSession.getCurrentSession().setProperty(SESSIONDATAKEY_SESSIONTABLE, hashtable);
			return hashtable;
		}

		public static bool isInternalComObject(System.Object iObject)
		{
			return iObject is IPDBaseDataObject;
		}

		[JavaThrownExceptions("1;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;")]
		public static System.String getInternalComId(System.Object iObject)
		{
			// Any other value, null included, yields an empty string rather than an exception.
			if (isInternalComObject(iObject))
			{
				return ((IPDBaseDataObject) iObject).getId();
			}
			return "";
		}

		private IPDNETUtils() : base()
		{
		}
	}
}
