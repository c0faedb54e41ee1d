namespace com.quavanex.selveto.ipdifcomimpl
{
	using System;

	using EPCONFIGFACTORYCACHELib;
	using EPPOOLINGSERVERLib;
	using ERGOPLANDOIMPLLib;

	using IPDSERVERLib;

	using com.quavanex.pprgenericws;

	using com.quavanex.selveto.ipdif;
	using com.quavanex.selveto.pprwebbrowser.exception;
	using System.Runtime.InteropServices;
	using com.quavanex.selveto.pprwebbrowser.util;

	/// 	<summary> * Implementation of the COM version of the IPDConfigFactory.
	/// 	  * 
	/// 	  * @version 1.0  </summary>	
	/// 	<seealso cref="com.quavanex.selveto.pprwebbrowser.ipdif.IPDtypeFactory">
	/// 	</seealso>
	/// 	<remarks>
	/// 	Created 15.12.98  </remarks>
	public partial class IPDConfigFactoryCOM : IPDBasicImplCOM, IPDConfigFactory
	{
		/// <summary>
		/// Cache object that every lookup in this class goes through. Some calls cast it to
		/// IEPConfigFactory, so the object passed in must implement that interface as well.
		/// </summary>
		private IEPConfigFactoryCache _factory;

		public IPDConfigFactoryCOM(int clientID, IEPConfigFactoryCache factory) : base(clientID)
		{
			_factory = factory;
		}

		//-----------------------------------------------------------------------
		/// 	<summary> * Calls the according method of the IPD-COM-Interface.
		/// 	  * If there is no such type "null" is returned.
		/// 	  * 
		/// 	  * </summary>
		/// 	<seealso cref="com.quavanex.selveto.ipdif.IPDConfigFactory">
		/// 	</seealso>
		/// 	<remarks>
		/// 	Created 04.01.99  </remarks>
		public virtual IPDType getType(string typeName, string configuration)
		{
            // The profiler start time is paired with endIPDMeasurement in the finally block, so
            // every call is recorded, including failed ones.
            long queryStartTime = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEPConfigFactory.GetType");
			
			// Starts as true and is cleared only in the COMException handler. Any other exception
			// is therefore recorded as a successful call.
			bool queryExecutionSuccessful = true;
			
			try
			{
				// Cast from the cache interface to IEPConfigFactory. If the object does not
				// implement it, an InvalidCastException is thrown here, which is not converted
				// into a PPRIPDException.
				IEPConfigFactory factory =(IEPConfigFactory)_factory;
				// A type the server does not know gives null.
				IEPType type = factory.GetType(typeName, configuration);
				return type == null ? null : new IPDTypeCOM(getClientID(), type);
			}
			catch (System.Runtime.InteropServices.COMException ex)
			{
				queryExecutionSuccessful = false;
				// The COM error is wrapped so callers deal only with PPRIPDException and not with
				// interop types.
				throw new PPRIPDException(ex);
			}
			finally
			{
				com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), queryStartTime, queryExecutionSuccessful);
			}
		} //getType()

		//-----------------------------------------------------------------------
		/// 	<summary> *  </summary>
		/// 	<seealso cref="com.quavanex.selveto.ipdif.IPDConfigFactory">
		/// 	</seealso>
		/// 	<remarks>
		/// 	Created 04.01.99  </remarks>
		public virtual java.util.Enumeration getPPRRelationsEnum(IPDBaseDataObject parent, string configuration)
		{
			IEPParentChildEnum relations = getPPRRelationsEnumInternal(parent, configuration); 
			
			// The enumeration is read to the end into a Vector before returning. Every element
			// costs one timed GetSingleNext call, so ten relations mean ten profiler entries.
			return toVector(relations).elements();
		}

		//-----------------------------------------------------------------------
		/// 	<summary> *  </summary>
		/// 	<seealso cref="com.quavanex.selveto.ipdif.IPDConfigFactory">
		/// 	</seealso>
		/// 	<remarks>
		/// 	Created 04.01.99  </remarks>
		public virtual java.util.Enumeration getPPRRelationsEnum(string typeName, string configuration)
		{
			IEPParentChildEnum relations = getPPRRelationsEnumInternal(typeName, configuration);
			
			return toVector(relations).elements();
		}

		//-----------------------------------------------------------------------
		/// 	<summary> *  </summary>
		/// 	<seealso cref="com.quavanex.selveto.ipdif.IPDConfigFactory">
		/// 	</seealso>
		/// 	<remarks>
		/// 	Created 04.01.99  </remarks>
		public virtual java.util.Enumeration getParentChildEnum(string typeName, string configuration)
		{
			IEPParentChildEnum relations = getParentChildEnumInternal(typeName, configuration);

			return toVector(relations).elements();
		}

		//-----------------------------------------------------------------------
		/// 	<summary> *  </summary>
		/// 	<seealso cref="com.quavanex.selveto.ipdif.IPDConfigFactory">
		/// 	</seealso>
		/// 	<remarks>
		/// 	Created 04.01.99  </remarks>
		public virtual java.util.Enumeration getPCEnum(IPDBaseDataObject bdo, string typeName, string browserId, int filter)
		{
			IEPParentChildEnum relations = getPCEnumInternal(bdo,typeName,browserId,filter);

			return toVector(relations).elements();
		}

		//-----------------------------------------------------------------------
		/// 	<summary> *  </summary>
		/// 	<seealso cref="com.quavanex.selveto.ipdif.IPDConfigFactory">
		/// 	</seealso>
		/// 	<remarks>
		/// 	Created 04.01.99  </remarks>
		public virtual java.util.Enumeration getPCEnum2(IPDBaseDataObject bdo, string typeName, string browserId, int filter)
		{
			IEPParentChildEnum relations = getPCEnum2Internal(bdo,typeName,browserId,filter);

			return toVector(relations).elements();
		}
		//-----------------------------------------------------------------------
		/// 	<summary> * This method is called by the PlanTypeEnum method to generate a enumeration
		/// 	  * over the permitted planning types. This method has been added to cope
		/// 	  * with broken modifiactions to the IPDInterface.
		/// 	  *  </summary>
		/// 	<seealso cref="com.quavanex.selveto.ipdif.IPDConfigFactory">
		/// 	</seealso>
		/// 	<remarks>
		/// 	Created 04.01.99  </remarks>
		public virtual java.util.Enumeration getPlanTypeEnum(string iConfig)
		{
			// This goes through the real configuration factory behind the cache, not through the
			// cache itself. That call is not timed or wrapped, so a COMException here reaches the
			// caller unchanged.
			IEP_ConfigurationFactory configFactory = _factory.GetRealConfigFactory();

			IEPTypeEnum planTypes = configFactory.GetPlanTypeEnum(iConfig);

			return toVector(planTypes).elements();
		}

		/// 	<summary> * Returns a Vector-Object filled with IEPong-objects with
		/// 	  * the given data.
		/// 	  *  </summary>
		/// 	<seealso cref="com.quavanex.selveto.ipdif.IPDConfigFactory">
		/// 	</seealso>
		/// 	<remarks>
		/// 	Created 04.01.99  </remarks>
		private java.util.Vector toVector(IEPParentChildEnum relations)
		{
			// A null enumeration gives an empty Vector, never null, so callers can always call
			// elements().
			java.util.Vector vector = new java.util.Vector();
			if (relations != null)
			{
				IEPParentChild relation = this.getNextParentChild(relations);
				// A null element from the server marks the end of the enumeration. Each element is
				// wrapped with this client's ID.
				while (relation != null)
				{
					vector.addElement(new IPDParentChildCOM(getClientID(), relation));
					relation = this.getNextParentChild(relations);
				}//while()
			}
			return vector;
		} //toVector()
		
		/// 	<summary> * Returns a Vector-Object filled with IEPong-objects with
		/// 	  * the given data.
		/// 	  *  </summary>
		/// 	<remarks>
		/// 	Created 04.01.99  </remarks>
		private java.util.Vector toVector(IEPTypeEnum types)
		{
			// A null enumeration gives an empty Vector. Since getNextType returns null straight
			// away, the result here is always empty.
			java.util.Vector vector = new java.util.Vector();
			if (types != null)
			{
				IEPType type = this.getNextType(types);
				while (type != null)
				{
					vector.addElement(new IPDTypeCOM(getClientID(), type));
					type = this.getNextType(types);
				}//while()
			}
			return vector;
		} //toVector()

		/// 	<summary> * Do a get on the enumeration to retrieve the next element.
		/// 	  * Transform the COMException into a PPRIPDException
		/// 	  *  </summary>
		/// 	<seealso cref="com.quavanex.selveto.ipdif.IPDConfigFactory">
		/// 	</seealso>
		/// 	<remarks>
		/// 	Created 04.01.99  </remarks>
		private IEPParentChild getNextParentChild(IEPParentChildEnum relations)
		{
            // Each GetSingleNext call is measured on its own, so the profiler records one entry
            // per element.
            long queryStartTime = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEPParentChildEnum.GetSingleNext");

            bool queryExecutionSuccessful = true;

			try
			{
				// Returns null once the enumeration is used up; toVector uses that null as its
				// stop signal.
				return relations.GetSingleNext();
			}
			catch (System.Runtime.InteropServices.COMException ex)
			{
				queryExecutionSuccessful = false;
			   throw new PPRIPDException(ex);
			}
			finally
			{
				com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(),queryStartTime,queryExecutionSuccessful);
			}
		} //getNextParentChild()


		/// 	<summary> * Do a get on the enumeration to retrieve the next element.
		/// 	  * Transform the COMException into a PPRIPDException
		/// 	  *  </summary>
		/// 	<seealso cref="com.quavanex.selveto.ipdif.IPDConfigFactory">
		/// 	</seealso>
		/// 	<remarks>
		/// 	Created 04.01.99  </remarks>
		private IEPType getNextType(IEPTypeEnum types)
		{
            long queryStartTime = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEPTypeEnum.GetSingleNext");

            bool queryExecutionSuccessful = true;

			try
			{
				// No server call is made here; null is returned straight away, so the loop in
				// toVector ends at once.
				return null;
			}
			catch (System.Runtime.InteropServices.COMException ex)
			{
				queryExecutionSuccessful = false;
				throw new PPRIPDException(ex);
			}
			finally
			{
				com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(),queryStartTime,queryExecutionSuccessful);
			}
		} //getNextType()


	
		/// 	<summary> * Get a Enumeration of relations. It can depend on the type.
		/// 	  * 
		/// 	  * @param	typeName	The name of the parent element.
		/// 	  * @param 	configuration	The name of the configuration where this method should look
		/// 	  * 					for an entry. This value could be obtained using the COM EP_ConfigurationFactory
		/// 	  * 					@see epglobalcomobjects.ep_configurationfactory
		/// 	  * 					Example: a configuration looks like this
		/// 	  * 					Production   Foundry=1 Level=3 Product=2
		/// 	  * @exception	pprwebbrowser.pprexceptions.PPRIPDException
		/// 	  * 				In case of COM errors
		/// 	  *  </summary>
		/// 	<seealso cref="com.quavanex.selveto.ipdif.IPDConfigFactory.getPCEnum">
		/// 	</seealso>
		/// 	<remarks>
		/// 	Created 04.01.99  </remarks>
		private IEPParentChildEnum getPCEnumInternal(IPDBaseDataObject bdo, string typeName, string browserId, int filter)
		{
			long queryStartTime = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEPConfigFactoryCache.GetPCEnum");
            
			bool queryExecutionSuccessful = true;

			try
			{
				// The data object must be the COM implementation, because the raw server object is
				// taken from it. Any other IPDBaseDataObject causes an InvalidCastException.
				IPDBaseDataObjectCOM theBdo = (IPDBaseDataObjectCOM)bdo;
				// Of the parameters, the data object, typeName, browserId and filter are passed on.
				// The third argument is always null, and the caller's filter value is passed as
				// the last argument.
				return _factory.GetPCEnum(theBdo.getBdo(),typeName, null,browserId,filter);
			}
			catch (System.Runtime.InteropServices.COMException ex)
			{
				queryExecutionSuccessful = false;
				throw new PPRIPDException(ex);
			}
			finally
			{
				com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(),queryStartTime,queryExecutionSuccessful);
			}
		} //getPCEnum()

		/// 	<summary> * 
		/// 	  * @param	typeName	The name of the parent element.
		/// 	  * @param 	configuration	The name of the configuration where this method should look
		/// 	  * 					for an entry. This value could be obtained using the COM EP_ConfigurationFactory
		/// 	  * 					@see epglobalcomobjects.ep_configurationfactory
		/// 	  * 					Example: a configuration looks like this
		/// 	  * 					Production   Foundry=1 Level=3 Product=2
		/// 	  * @exception	pprwebbrowser.pprexceptions.PPRIPDException
		/// 	  * 				In case of COM errors
		/// 	  *  </summary>
		/// 	<seealso cref="com.quavanex.selveto.ipdif.IPDConfigFactory.getPCEnum">
		/// 	</seealso>
		/// 	<remarks>
		/// 	Created 04.01.99  </remarks>
		public virtual IEPParentChildEnum getParentChildEnumInternal(string typeName, string configuration)
		{
			long queryStartTime = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEPConfigFactory.GetParentChildEnum");

			bool queryExecutionSuccessful = true;

			try
			{
				// Same cast as in getType: the cache object must also implement IEPConfigFactory.
				IEPConfigFactory factory =(IEPConfigFactory)_factory;
				return factory.GetParentChildEnum(typeName,configuration);
			}
			catch (System.Runtime.InteropServices.COMException ex)
			{
				queryExecutionSuccessful = false;
				throw new PPRIPDException(ex);
			}
			finally
			{
				com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), queryStartTime, queryExecutionSuccessful);
			}
		} //getParentChildEnum()

		/// 	<summary> * 
		/// 	  * @param	typeName	The name of the parent element.
		/// 	  * @param 	configuration	The name of the configuration where this method should look
		/// 	  * 					for an entry. This value could be obtained using the COM EP_ConfigurationFactory
		/// 	  * 					@see epglobalcomobjects.ep_configurationfactory
		/// 	  * 					Example: a configuration looks like this
		/// 	  * 					Production   Foundry=1 Level=3 Product=2
		/// 	  * @exception	pprwebbrowser.pprexceptions.PPRIPDException
		/// 	  * 				In case of COM errors
		/// 	  *  </summary>
		/// 	<seealso cref="com.quavanex.selveto.ipdif.IPDConfigFactory.getParentChildEnum">
		/// 	</seealso>
		/// 	<remarks>
		/// 	Created 04.01.99  </remarks>
		private IEPParentChildEnum getPPRRelationsEnumInternal(IPDBaseDataObject bdo, string configuration)
		{
			long queryStartTime = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEPConfigFactoryCache.GetPPRRelationsEnumByDO");

			bool queryExecutionSuccessful = true;
			
			try
			{
				// The data object must be an IPDBaseDataObjectCOM so the raw server object can be
				// passed to the cache.
				IPDBaseDataObjectCOM theBdo = (IPDBaseDataObjectCOM)bdo;
				return _factory.GetPPRRelationsEnumByDO(theBdo.getBdo(), configuration);
			}
			catch (System.Runtime.InteropServices.COMException ex)
			{
				queryExecutionSuccessful = false;
				throw new PPRIPDException(ex);
			}
			finally
			{
				com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), queryStartTime, queryExecutionSuccessful);
			}
		} //getPPRRelationsEnum()
	} //IPDConfigFactory
}
