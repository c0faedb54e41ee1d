/*
 * Wraps a COM IEP_Query so that callers can build and run a search through IPDQuery: reset it,
 * choose a table, add attribute conditions or sub-queries joined by catenation codes, then read
 * the matches as an enumeration. Data objects passed in are unwrapped to their COM objects, and
 * COM objects returned are wrapped with this query's client id. Each COM call is timed through
 * WebServiceProfiler, with COM errors rethrown as PPRIPDException. Most search-building calls also
 * write a readable line to the query trace.
 */
using System;

namespace com.quavanex.selveto.ipdifcomimpl
{
    using global::com.quavanex.selveto.ipdif;
 
#region JSharp Imports
using IPDBaseDataObject = com.quavanex.selveto.ipdif.IPDBaseDataObject;
using IPDQuery = com.quavanex.selveto.ipdif.IPDQuery;
using PPRIPDException = com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException;
using WebServiceProfiler = com.quavanex.selveto.pprwebbrowser.util.WebServiceProfiler;
using com.ms.vjsharp.cor;

#endregion

/// <summary> Implementation of IPDQuery for COM jobs.
/// </summary>
[JavaFlags(32), JavaInterfaces("1;" +
"com/quavanex/selveto/ipdif/IPDQuery;")]
public class IPDQueryCOM:IPDBasicImplCOM, IPDQuery
{
	/// <summary>
	/// Trace channel for reset, table, attribute, catenation and result calls; setSubQuery and the
	/// lookups by id do not write to it.
	/// </summary>
	[JavaFlags(0)]
	public com.quavanex.catjsystem.CATTrace _qTrace;
	
	/// <summary>
	/// Display text for searchop codes, indexed by code and used only in trace lines; a code with
	/// empty text prints as an empty operator.
	/// </summary>
	[JavaFlags(0)]
	public System.String[] ops;
	
	/// <summary>
	/// Display text for searchcatenation codes, used only in trace lines; entries such as ") AND"
	/// show that a single code can close a group and also join the next condition.
	/// </summary>
	[JavaFlags(0)]
	public System.String[] cats;
	
	private ERGOPLANDOIMPLLib.IEP_Query _query;
	
	[JavaFlags(0)]
	public IPDQueryCOM(System.Int32 clientID, ERGOPLANDOIMPLLib.IEP_Query query):base(clientID)
	{
		_qTrace = com.quavanex.catjsystem.CATTrace.getTrace("IPDQueryTrace");
		this.ops = new System.String[11];
		ops[0] = "";
		ops[1] = "=";
		ops[2] = "!=";
		ops[3] = "<";
		ops[4] = "<=";
		ops[5] = ">";
		ops[6] = ">=";
		ops[7] = "";
		ops[8] = "";
		ops[9] = "=|CS";
		ops[10] = "!=|CS";
		this.cats = new System.String[11];
		cats[0] = "";
		cats[1] = "AND";
		cats[2] = "OR";
		cats[3] = "";
		cats[4] = "(";
		cats[5] = "AND (";
		cats[6] = "OR (";
		cats[7] = "";
		cats[8] = ")";
		cats[9] = ") AND";
		cats[10] = ") OR";
		_query = null;
		_query = query;
	}

	#region IPDQuery Members

	/// <summary>
	/// A null COM result casts to null and is returned as null; a non-null result is wrapped with
	/// this query's client id.
	/// </summary>
	public virtual IPDBaseDataObject getObjectById(System.String uuid, System.String tablename)
	{
        long durationSpan = WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEP_Query.GetObjectByUUID");
        bool succeeded = true;
        try
        {
            IPDBaseDataObject obj = null;
            object _object = _query.GetObjectByUUID(uuid, tablename);

            EPCONFIGFACTORYCACHELib.IEP_BaseDataObject objDataObject = (EPCONFIGFACTORYCACHELib.IEP_BaseDataObject)_object;

            if (objDataObject != null)
                obj = new IPDBaseDataObjectCOM(getClientID(), objDataObject);

            return obj;
        }
        catch (System.Runtime.InteropServices.COMException e)
        {
            succeeded = false;
            throw new PPRIPDException(e);
        }
        finally
        {
            WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), durationSpan, succeeded);
        }
    }

    /// <summary>
    /// Works like the lookup by UUID and table, but takes a single id and uses its own measurement
    /// name.
    /// </summary>
    public virtual IPDBaseDataObject getObjectById(System.String oid)
	{
        long durationSpan = WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEP_Query.GetObjectById");
        bool succeeded = true;
        try
        {
            IPDBaseDataObject obj = null;
            object _object = _query.GetObjectById(oid);

            EPCONFIGFACTORYCACHELib.IEP_BaseDataObject objDataObject = (EPCONFIGFACTORYCACHELib.IEP_BaseDataObject)_object;

            if (objDataObject != null)
                obj = new IPDBaseDataObjectCOM(getClientID(), objDataObject);

            return obj;
        }
        catch (System.Runtime.InteropServices.COMException e)
        {
            succeeded = false;
            throw new PPRIPDException(e);
        }
        finally
        {
            WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), durationSpan, succeeded);
        }
    }

	/// <summary>
	/// The flag is passed to COM as an int. The trace line is written before the COM call, so it
	/// appears even if the call fails.
	/// </summary>
	public virtual void  resetSearch(int conditiononly)
	{
        _qTrace.println("Query.resetSearch(" + conditiononly + ")");
        long durationSpan = WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEP_Query.ResetSearch");
        bool succeeded = true;
        try
        {
            _query.ResetSearch(conditiononly);
        }
        catch (System.Runtime.InteropServices.COMException e)
        {
            succeeded = false;
            throw new PPRIPDException(e);
        }
        finally
        {
            WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), durationSpan, succeeded);
        }
    }

	public virtual void  setSearchTable(System.String tablename)
	{
        _qTrace.println("Query.setSearchTable(\"" + tablename + "\")");
        long durationSpan = WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEP_Query.SetSearchTable");
        bool succeeded = true;
        try
        {
            _query.SetSearchTable(tablename);
        }
        catch (System.Runtime.InteropServices.COMException e)
        {
            succeeded = false;
            throw new PPRIPDException(e);
        }
        finally
        {
            WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), durationSpan, succeeded);
        }
    }

	public virtual void  setSearchAttribute(System.String attrname, int searchop, object searchcrit, int searchcatenation)
	{
        // Each name defaults to the code's decimal text and is replaced by the table entry when
        // the code is below the table length: searchop 3 traces as "<", 7 as empty text and 12 as
        // "12". Only the upper bound is checked, so a negative code throws
        // IndexOutOfRangeException before any COM call.
        System.String opName = java.lang.Integer.toString(searchop);
		System.String catenationName = java.lang.Integer.toString(searchcatenation);
		if (searchop < ops.Length)
			opName = ops[searchop];
		if (searchcatenation < cats.Length)
			catenationName = cats[searchcatenation];
		// searchcrit is traced in the form it was passed in, before the unwrapping below.
		_qTrace.println("Query.setSearchAttribute(\"" + attrname + "\",\"" + opName + "\",\"" + searchcrit + "\",\"" + catenationName + "\")");
        long durationSpan = WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEP_Query.SetSearchAttribute");
        bool succeeded = true;
        try
        {
            // A data object is replaced by the COM object it wraps, so COM receives its own type;
            // the cast requires the IPDBaseDataObjectCOM implementation and throws
            // InvalidCastException for any other.
            if (searchcrit is IPDBaseDataObject)
                searchcrit = ((IPDBaseDataObjectCOM)searchcrit).getBdo();
            _query.SetSearchAttribute(attrname, searchop, searchcrit, searchcatenation);
        }
        catch (System.Runtime.InteropServices.COMException e)
        {
            succeeded = false;
            throw new PPRIPDException(e);
        }
        finally
        {
            WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), durationSpan, succeeded);
        }
    }

	public virtual void  setSearchCatenation(int searchcatenation)
	{
        // Uses the same name lookup as setSearchAttribute: catenation 5 traces as "AND (" and 20
        // traces as "20".
        System.String catenationName = java.lang.Integer.toString(searchcatenation);
		if (searchcatenation < cats.Length)
			catenationName = cats[searchcatenation];
		_qTrace.println("Query.setSearchCatenation(\"" + catenationName + "\")");
        long durationSpan = WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEP_Query.SetSearchCatenation");
        bool succeeded = true;
        try
        {
            _query.SetSearchCatenation(searchcatenation);
        }
        catch (System.Runtime.InteropServices.COMException e)
        {
            succeeded = false;
            throw new PPRIPDException(e);
        }
        finally
        {
            WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), durationSpan, succeeded);
        }
    }

	/// <summary>
	/// Only the GetSearchResult call is profiled; wrapping the results into a Vector is not, and
	/// the trace reports how many results were found.
	/// </summary>
	public virtual java.util.Enumeration getSearchResult()
	{
        IPDBdoEnumCOM bdoEnum = new IPDBdoEnumCOM(getClientID());
        java.util.Vector vec = bdoEnum.toVector(getSearchResultInternal());
        _qTrace.println("Query.getSearchResult() --> " + vec.size());
        return vec.elements();
    }

	public virtual void  setSubQuery(System.String attrname, int searchop, IPDQuery query, int searchcatenation)
	{
        long durationSpan = WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEP_Query.SetSubQuery");
        bool succeeded = true;
        try
        {
            // The other query must be an IPDQueryCOM. Its COM query is read through the private
            // getQuery, which C# allows across instances of the same class, and is cast to
            // EPGenericQuery.
            _query.SetSubQuery(attrname, searchop, (ERGOPLANDOIMPLLib.EPGenericQuery)((IPDQueryCOM)query).getQuery(), searchcatenation);
        }
        catch (System.Runtime.InteropServices.COMException e)
        {
            succeeded = false;
            throw new PPRIPDException(e);
        }
        finally
        {
            WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), durationSpan, succeeded);
        }
    }

	private ERGOPLANDOIMPLLib.IEP_Query getQuery()
	{
		return _query;
	}
	
	private EPCONFIGFACTORYCACHELib.IEnumBaseDataObject getSearchResultInternal()
	{
        long durationSpan = WebServiceProfiler.getInstance().beginIPDMeasurement(getClientID(), "IEP_Query.GetSearchResult");
        bool succeeded = true;
        try
        {
            // The untyped COM result is cast to the enumerator type that getSearchResult converts.
            return (EPCONFIGFACTORYCACHELib.IEnumBaseDataObject)_query.GetSearchResult();
        }
        catch (System.Runtime.InteropServices.COMException e)
        {
            succeeded = false;
            throw new PPRIPDException(e);
        }
        finally
        {
            WebServiceProfiler.getInstance().endIPDMeasurement(getClientID(), durationSpan, succeeded);
        }
    }

	#endregion
}
}
