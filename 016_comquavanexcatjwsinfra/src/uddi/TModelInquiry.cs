using System;

using com.quavanex.catjsystem;
using com.quavanex.catjwsinfra.catjwsitools.model;
using com.quavanex.uddiitf;

namespace com.quavanex.catjwsinfra.uddi
{
	/// <summary>This class specifically deals wih tModels.</summary>
	public sealed class TModelInquiry
	{
		/// <summary>Private constructor prevents instantiation.</summary>
		private TModelInquiry() 
		{
		}

		/// <summary>
		/// Finds out the default category tModel in the UDDI registry. If several default 
		/// category tModels are found, the method throws an exception. If no default category
		/// tModel is found, the method returns a null value.
		/// </summary>
		/// <param name="connection">a UDDI connection</param>
		/// <returns>an information about the only default category tModel, otherwise null</returns>
		/// <exception cref="UDDIInquiryException">a UDDI inquiry went wrong</exception>
		public static ITModelInfo findDefaultCategoryTModelInfo(Connection connection)
		{
			// Query qualifiers (exact name matching)
			IKeyedReference categorizationKeyedReference =
				Utils.getUDDITypesKeyedReference(connection, "categorization");
			// The search uses this pair of references, categorization and unchecked, with an exact
			// name. They must match what publishDefaultCategoryTModel writes, or the published
			// tModel is not found.
			IKeyedReference uncheckedKeyedReference 
				= Utils.getUDDITypesKeyedReference(connection, "unchecked");
			java.util.Vector categoryBag 
				= new java.util.Vector(2);
			categoryBag.addElement(categorizationKeyedReference);
			categoryBag.addElement(uncheckedKeyedReference);
			// This starts as an empty vector so the size checks below stay valid.
			java.util.Vector tModelInfos = new java.util.Vector(0);

			// Send a request
			try
			{
				// int.MaxValue asks for every match, so duplicates are seen and reported instead
				// of hidden by a row limit.
				ITModelList response =
					connection.getProxy().findTModel("urn:x-quavanex:entity", categoryBag, null, null, int.MaxValue);
				tModelInfos = response.getTModelInfos();
			}
			catch (Exception e)
			{
				// Get the exception
				java.lang.Throwable exception = com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e);
				TraceUtils.traceException(Utils.getTrace(), exception);
				throw new UDDIInquiryException
					("Unable to fetch default category tModel information for name: " + 
					"urn:x-quavanex:entity");
			}

			// Select a default category tModel
			ITModelInfo tModelInfo = null;
			// Zero matches return null. Callers treat null as "not published".
			if(tModelInfos.size() == 1)
			{
				// One tModel have been found
				tModelInfo = (ITModelInfo) tModelInfos.elementAt(0);
			}
			else if(tModelInfos.size() > 1)
			{
				// Several tModels could be found
				throw new UDDIInquiryException
					("A duplicate default category tModel tModel has been found for name: " + 
					"urn:x-quavanex:entity");
			}
			// Null means no tModel have been found
				
			return tModelInfo;
		}
	}
}
