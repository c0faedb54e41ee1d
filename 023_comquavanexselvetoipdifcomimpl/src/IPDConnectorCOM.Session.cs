// The session half of IPDConnectorCOM: the session set-up that assigns every field, getServerClassId, getGlobalData
// and queryObjects.
namespace com.quavanex.selveto.ipdifcomimpl
{
	using System;

	using EPCONFIGFACTORYCACHELib;
	using ERGOPLANDOIMPLLib;
	using IPDSERVERLib;

	using com.quavanex.selveto.ipdif;
	using com.quavanex.selveto.pprwebbrowser.util;
	using com.quavanex.selveto.pprwebbrowser.exception;

	public partial class IPDConnectorCOM
	{
		/// <summary>
		/// Logs in to the IPD server and opens the session: the configuration factory, the shared query,
		/// the project, archive and system-elements roots and the global (session) data store.
		/// </summary>
		public IPDConnectorCOM(string iUser, string iPassword) : base(-1)
		{
			IPDLoginCOM login = new IPDLoginCOM(-1);
			setClientID(login.login(iUser, iPassword));
			_ipdLogin = login;
			_ipdServer = login.getServer();
			_performance = new WebServicePerformance();
			_configFactory = new IPDConfigFactoryCOM(getClientID(), (IEPConfigFactoryCache)getServerObject("EPConfigFactoryCache.EPConfigFactoryCache"));
			_query = getNewQuery();
			myProjectRoot = new IPDBaseDataObjectCOM(getClientID(), (EPCONFIGFACTORYCACHELib.IEP_BaseDataObject)getServerObject("ErgoplanDOImpl.DOProjectRoot"));
			myArchivRoot = new IPDBaseDataObjectCOM(getClientID(), (EPCONFIGFACTORYCACHELib.IEP_BaseDataObject)getServerObject("ErgoplanDOImpl.DOArchivRoot"));
			java.util.Enumeration sysEle = myProjectRoot.getChildren("systemelementsroot");
			mySysEleRoot = sysEle.hasMoreElements() ? (IPDBaseDataObject)sysEle.nextElement() : null;
			object config = myProjectRoot.getAttribute("configtypename");
			_configName = config == null ? "" : config.ToString();
			myObjectStorageRoot = (IEP_SessionDataIOEx)getServerObject("ErgoplanDOImpl.EPSessionDataMng");
		}

		private object getServerObject(string iProgId)
		{
			tagComObjectParam param = new tagComObjectParam();
			param.bstrParamName = "";
			param.varValue = "";
			return _ipdServer.getComObject(getClientID(), getServerClassId(iProgId), 0, param);
		}

		public virtual Guid getServerClassId(string iProgId)
		{
			return _ipdServer.getServerClassId(iProgId);
		}

		public virtual string getGlobalData(string iKeyName, string iValueName)
		{
			long queryStartTime = WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEP_SessionDataIOEx.ReadData");
			bool queryExecutionSuccessful = true;
			try
			{
				return myObjectStorageRoot.ReadData(iKeyName, iValueName);
			}
			catch (System.Runtime.InteropServices.COMException ex)
			{
				queryExecutionSuccessful = false;
				throw new PPRIPDException(ex);
			}
			finally
			{
				WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), queryStartTime, queryExecutionSuccessful);
			}
		}

		/// <summary>
		/// Runs the where clause under key STR0 ("WHERE a = STR1 AND ( t.b &gt;= STR2 OR c != STR3 )", from
		/// IPDSelectParser.preprocessConditions; the literals under their STRn keys) as one search in the
		/// table under "entity" (the type): a "table.attribute" name sets another search table, each
		/// condition becomes a search attribute and AND/OR/XOR/brackets its catenation to the next one.
		/// </summary>
		public virtual java.util.Enumeration queryObjects(java.util.Hashtable compiledQuery)
		{
			string clause = (string)compiledQuery.get("STR0");
			if (clause == null)
				throw new PPRSelectException("No where clause given.");
			IPDQuery query = getNewQuery();
			query.resetSearch(0);
			if (compiledQuery.get("entity") != null)
				query.setSearchTable((string)compiledQuery.get("entity"));
			java.util.StringTokenizer st = new java.util.StringTokenizer(clause, " ");
			int catenation = 0;
			bool hasCondition = false;
			string elem;
			while ((elem = nextValidElem(st)) != null)
			{
				if (elem.Equals("WHERE", StringComparison.OrdinalIgnoreCase))
					continue;
				int cat = numCatenation(elem.ToUpper());
				if (cat != 0)
				{
					if (hasCondition)
					{
						catenation |= cat;
						query.setSearchCatenation(catenation);
					}
					continue;
				}
				string op = nextValidElem(st);
				string value = nextValidElem(st);
				if (numOperator(op) == 0 || value == null)
					throw new PPRSelectException("Invalid condition at '" + elem + "'.");
				string attribute = elem;
				int dot = attribute.IndexOf('.');
				if (dot >= 0)
				{
					query.setSearchTable(attribute.Substring(0, dot));
					attribute = attribute.Substring(dot + 1);
				}
				object criterion = compiledQuery.containsKey(value) ? compiledQuery.get(value) : (value.Equals("NULL", StringComparison.OrdinalIgnoreCase) ? null : value);
				query.setSearchAttribute(attribute, numOperator(op), criterion, IPDQuery_Fields.SC_NoCatenation);
				catenation = 0;
				hasCondition = true;
			}
			return query.getSearchResult();
		}
	}
}
