using System;

using com.quavanex.catjsystem;
using com.quavanex.catjwsinfra.catjwsitools.model;
using com.quavanex.uddiitf;

namespace com.quavanex.catjwsinfra.uddi
{
	/// <summary>
	/// This class manages the publication (first sub function) and the unpublication (second sub function) of:
	/// 
	/// ?	the default category tModel,
	/// </summary>
	public sealed class TModelPublish
	{
		/// <summary>Private constructor prevents instantiation.</summary>
		private TModelPublish() 
		{
		}

		/// <summary>
		/// This method publishes a default category tModel in the UDDI registry.
		/// </summary>
		/// <param name="connection">a UDDI connection</param>
		/// <param name="overwrite">boolean new WSDL overwrites previously published one</param>
		/// <returns>all is fine</returns>
		/// <exception cref="UDDIInquiryException">a UDDI inquiry went wrong</exception>
		/// <exception cref="UDDIAuthenticationException">the UDDI auth information is wrong</exception>
		/// <exception cref="UDDIPublishException">a UDDI publish went wrong</exception>
		public static void publishDefaultCategoryTModel(Connection connection, bool overwrite)
		{
			// Trace
			TraceUtils.traceInfo(Utils.getTrace(), "Publishing default category tModel in the UDDI registry");
			// The tModel name is the same literal that TModelInquiry searches for. Changing one
			// without the other means the published tModel is never found again.
			TraceUtils.traceInfo(Utils.getTrace(), "tModel name: " + "urn:x-quavanex:entity");

			// Find the default category tModel if any
			if(connection.getInquiryProxy().getDefaultCategoryInfo() != null)
			{
				// The default category tModel already exists
				TraceUtils.traceInfo(Utils.getTrace(), "Default category tModel already published");
				// Exists and overwrite: return without overwrite,
				// otherwise save again under the existing tModel key.
				TraceUtils.traceInfo(Utils.getTrace(), "tModelKey: " + 
					connection.getInquiryProxy().getDefaultCategoryInfo().getTModelKey());
				if (!overwrite)
				{
					// Do nothing => do not overwrite the existing default category tModel
					TraceUtils.traceInfo(Utils.getTrace(), "Existing default category tModel not overwritten");
					return;
				}
				// Overwrite the existing default category tModel
				TraceUtils.traceInfo(Utils.getTrace(), "Overwriting default category tModel found in the UDDI registry");
			}

			// Modeling UDDI metaobjects
			UddiFactory factory = connection.getFactory();
			// The tModelKey set below is empty for a new entry. With overwrite on,
			// the earlier tModel key is reused.
			ITModel tModel = factory.createTModel("urn:x-quavanex:entity");

			// tModelKey (dummy slot) 
			// Mandatory slot
			tModel.setTModelKey(connection.getInquiryProxy().getDefaultCategoryInfo() != null
				? connection.getInquiryProxy().getDefaultCategoryInfo().getTModelKey() : "");

			// categoryBag
			// Optional
			IKeyedReference categorizationKeyedReference 
				= Utils.getUDDITypesKeyedReference(connection, "categorization");
			IKeyedReference uncheckedKeyedReference 
				= Utils.getUDDITypesKeyedReference(connection, "unchecked");
			// Keep these two references in step with the search in
			// TModelInquiry.findDefaultCategoryTModelInfo.
			java.util.Vector categoryBag = new java.util.Vector(2);
			categoryBag.addElement(categorizationKeyedReference);
			categoryBag.addElement(uncheckedKeyedReference);
			tModel.setCategoryBag(categoryBag);

			// Send a TModelRequest.
			try
			{
				// One tModel is sent, and only element 0 of the reply is read.
				java.util.Vector tModels = new java.util.Vector(1);
				tModels.addElement(tModel);
				ITModelDetail response = connection.getProxy().saveTModel(connection.getAuthInfo(), tModels);

				// Process the specific TModelDetail.
				ITModel newtModel = (ITModel) response.getTModels().elementAt(0);

				// Trace
				TraceUtils.traceInfo(Utils.getTrace(), "Published default category tModel successfully");
				TraceUtils.traceInfo(Utils.getTrace(), "tModelKey: " + newtModel.getTModelKey());
			}				
			catch (Exception e)
			{
				// Get the exception
				java.lang.Throwable exception = com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e);
				TraceUtils.traceException(Utils.getTrace(), exception);
				throw new UDDIPublishException("Unable to publish default category tModel");
			}
		}

		/// <summary>This method deletes the default category tModel in the UDDI registry.</summary>
		/// <param name="connection">a UDDI connection</param>
		/// <returns>all is fine</returns>
		/// <exception cref="UDDIInquiryException">a UDDI inquiry went wrong</exception>
		/// <exception cref="UDDIPublishException">a UDDI publish went wrong</exception>
		public static void unpublishDefaultCategoryTModel(Connection connection)
		{
			// Trace
			TraceUtils.traceInfo(Utils.getTrace(), "Unpublishing default category tModel from the UDDI registry");
			
			// Find the default category tModel if any
			if(connection.getInquiryProxy().getDefaultCategoryInfo() != null)
			{
				// Deleting this tModel while services still reference it in their category bags is
				// not guarded here. The order of unpublish calls is left to the caller.
				string tModelKey 
					= connection.getInquiryProxy().getDefaultCategoryInfo().getTModelKey();

				// Trace
				TraceUtils.traceInfo(Utils.getTrace(), "tModelKey: " + tModelKey);

				// Send a request
				try
				{
					java.util.Vector tModelKeys = new java.util.Vector(1);
					tModelKeys.addElement(tModelKey);
					// One key is sent per request.
					IDispositionReport response = connection.getProxy().deleteTModel(connection.getAuthInfo(), tModelKeys);

					// Trace
					TraceUtils.traceInfo(Utils.getTrace(), "Unpublished default category tModel successfully");
				}				
				catch (Exception e)
				{
					// Get the exception
					java.lang.Throwable exception = com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e);
					TraceUtils.traceException(Utils.getTrace(), exception);
					throw new UDDIPublishException
						("Unable to unpublish default category tModel structure");
				}
			}
			else
			{
				// A missing tModel only logs a warning and does not throw.
				TraceUtils.traceWarning(Utils.getTrace(), "No default category tModel found in the UDDI registry");
			}
		}
	}
}
