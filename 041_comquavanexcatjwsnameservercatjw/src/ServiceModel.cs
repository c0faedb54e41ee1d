/*
 * Supplies the dialog framework with a four-column key table of UDDI business services, optionally
 * narrowed to services bound to one portType tModel. setFilter resolves an interface name to that
 * tModel key, and it takes effect on the next refreshContent. refreshContent fetches the services
 * and caches a Hashtable from service key to BusinessServiceInfo in the parent UDDIInquiry. Only
 * when no filter is set, it also caches a map from portType tModel key to interface name. Row
 * accessors read the cached services back, while the interface-name column queries the registry
 * again for each cell.
 */
using System;
using java.util;
using com.quavanex.catjsystem;
using com.quavanex.catjdialog;
using com.quavanex.catjwsinfra;
using com.quavanex.catjwsinfra.uddi;
using com.quavanex.catjwsinfra.uddi.model;

namespace com.quavanex.catjwsnameserver.catjwsuddiui
{

public sealed class ServiceModel : CATKeyTableModel
{
    /// <summary>
    /// Cached data key to store/retrieve the query results.
    /// </summary>
    public const System.String CACHED_DATA_KEY_IMPLEMENTATIONS = "BusinessServices";
    /// <summary>
    /// Cached data key to store/retrieve the interface names used by the 
    /// implementations (this is computed only when no filter is set).
    /// </summary>
    public const System.String CACHED_DATA_KEY_INTERFACES_NAMES = "PortTypeTModelNames";

    UDDIInquiry _parent;
    /// <summary>
    /// Null means no filter: the next query lists all services and rebuilds the interface-name
    /// cache.
    /// </summary>
    String _portTypeTModelKeyFilter;

    /// <summary>
    /// Milliseconds taken by the last successful services query; it stays -1 until one succeeds.
    /// </summary>
    long _queryDuration;


    public ServiceModel(UDDIInquiry parent)
    {

    _portTypeTModelKeyFilter = null;
    _queryDuration = -1;
    this._parent = parent;
    }
   
  
    
    public long getQueryDuration()
{
    return _queryDuration;
}

public void setFilter(System.String interfaceName)
    {
    // Retrieves the portType tModel key given the interface name
    if (interfaceName != null)
    {
        try
        {
        // If this returns null, the filter becomes null and the next refresh lists every service.
        // If it throws, the field keeps whatever value it held before.
        _portTypeTModelKeyFilter = UDDI.getConnection().getInquiryProxy().getPortTypeTModelKey(interfaceName);
        }
        catch (System.Exception e)
        {
        TraceUtils.traceError(com.quavanex.catjwsinfra.uddi.Utils.getTrace(), "UDDI query failed");
        TraceUtils.traceException(com.quavanex.catjwsinfra.uddi.Utils.getTrace(), com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e));    
        }
    
        if (_portTypeTModelKeyFilter != null)
        TraceUtils.traceInfo(com.quavanex.catjwsinfra.uddi.Utils.getTrace(), "Filtering by portType tModel key: " + _portTypeTModelKeyFilter);
        else
        TraceUtils.traceError(com.quavanex.catjwsinfra.uddi.Utils.getTrace(), "Unable to retrieve portType tModel key for interface name: " + interfaceName);
    }
    else
    {
        TraceUtils.traceInfo(com.quavanex.catjwsinfra.uddi.Utils.getTrace(), "No filter selected");
        _portTypeTModelKeyFilter = null;
    }

    }
    
    public override void refreshContent()
    {
        queryImplementations();
        base.refreshContent();
    }
    
    /// <summary>
    /// Builds the tModel key to interface name map from the cached services, making one registry
    /// lookup for each service whose binding has a portType key. Hashtable.contains tests values,
    /// so a name already stored under another key is not added again. A failure on one service is
    /// traced and the loop moves on, and a null services cache leads to null being cached here as
    /// well.
    /// </summary>
    private void updateInterfaceList()
    {
    // Get the stored interfaces implementations
    Hashtable implementations = (Hashtable)_parent.restoreFromCache(CACHED_DATA_KEY_IMPLEMENTATIONS);

    Hashtable interfaces = null;
    if (implementations != null)
    {
        interfaces = new Hashtable();
        Enumeration businessServices = implementations.elements();
        while (businessServices.hasMoreElements())
        {
        // Retrieves the portType tModel key
        BusinessServiceInfo businessService = (BusinessServiceInfo)businessServices.nextElement();
        try
        {
            // Uses the binding template carried in the cached BusinessServiceInfo. A null template
            // or a failed lookup ends in the catch below, which skips only this service.
            BindingTemplateInfo bindingTemplate = businessService.getBindingTemplateInfo();
            String portTypeTModelKey = bindingTemplate.getPortTypeTModelKey();
            if (portTypeTModelKey != null)
            {
            // Get the portType name
            Connection c = UDDI.getConnection();
            PortTypeTModelInfo portTypeTModel = c.getInquiryProxy().getPortTypeTModelInfo(portTypeTModelKey);
            String name = (portTypeTModel == null)?null:portTypeTModel.getTModelName();
            
            // Then adds it in the hash table
            if ((name!=null) && (!interfaces.contains(name)))
                interfaces.put(portTypeTModelKey, name);
            }
        }
        catch (System.Exception e)
        {
            TraceUtils.traceError(com.quavanex.catjwsinfra.uddi.Utils.getTrace(), "UDDI query failed");
            TraceUtils.traceException(com.quavanex.catjwsinfra.uddi.Utils.getTrace(), com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e));     
        }
        }
    }

    // Caches data in the dialog box
    _parent.cacheData(CACHED_DATA_KEY_INTERFACES_NAMES, interfaces);
    }

    private int queryImplementations()
    {
        int count = 0;
    Hashtable implementations = null;

    try
    {
        Connection c = UDDI.getConnection();
        // Either branch replaces this empty Vector. Only the proxy call is timed; building the
        // table is excluded.
        Vector businessServices = new Vector();
        long startingTime = Calendar.getInstance().getTime().getTime();
        if (_portTypeTModelKeyFilter == null)
        {
        businessServices = c.getInquiryProxy().getBusinessServices();
        }
        else
        {
        businessServices = c.getInquiryProxy().getBusinessServices(_portTypeTModelKeyFilter);
        }
        long endTime = Calendar.getInstance().getTime().getTime();
        _queryDuration = endTime - startingTime;
        count = businessServices.size();
        // Services with a null key are left out, and a repeated key keeps its last entry. The
        // returned count is the Vector size, not the table size.
        implementations = new Hashtable(count);
        for (int i=0; i<count; i++)
        {
        BusinessServiceInfo b = (BusinessServiceInfo)businessServices.elementAt(i);
        String key = b.getServiceKey();
        if (key != null)
            implementations.put(key, b);
        }
    }
    catch (System.Exception e)
    {
        // After a failure the table is null or partly filled and is cached anyway, so getKeyCount
        // then reports one No data row.
        TraceUtils.traceError(com.quavanex.catjwsinfra.uddi.Utils.getTrace(), "UDDI query failed");
        TraceUtils.traceException(com.quavanex.catjwsinfra.uddi.Utils.getTrace(), com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e));     
    }

        // Caching must come before updateInterfaceList, which reads the services back through this
        // key. While a filter is set, the interface-name cache is not rewritten.
        _parent.cacheData(CACHED_DATA_KEY_IMPLEMENTATIONS, implementations);

    // If no filter is set, queries the interfaces referenced by the implementations
    if (_portTypeTModelKeyFilter == null)
        updateInterfaceList();

        return count;
    }

    public override int getColumnCount()
    {
        return 4;
    }
    
    // Columns width
    public override int getColumnWidth(int iColumn)
    {
        switch (iColumn)
        {
        case 0: // Implementation name
            return 50;
        case 1: // Interface name
            return 50;
        case 2: // WSDL value 
            return 32;
        case 3: // Unpublish button       
            return 10;
        default: 
            return base.getColumnWidth(iColumn);
        }
    }

    // Columns text alignment
    public override int getColumnAlignment(int iColumn)
    {
        switch (iColumn)
        {
        case 0: // Align left
            return 0;
        case 1: // Align center
        case 2:
        case 3:
        default: 
            return 1;
        }
    }

    // Columns headers texts
    public override String getColumnTitle(int iColumn)
    {
        CATMessageCatalog catalog = UDDI.getMessageCatalog();
    
        switch (iColumn)
        {
        case 0: // Name
            return (catalog == null)?"":catalog.get("UDDIInquiry", "Implementation.Name");
        case 1: // Interface name
            return (catalog == null)?"":catalog.get("UDDIInquiry", "Implementation.InterfaceName");
        case 2: // Empty columns title
        case 3:
        default: 
            return "";
        }
    }
    
    /// <summary>
    /// One row is reported even for an empty or missing table so that the No data cell shows.
    /// </summary>
    public override int getKeyCount()
    {
        Hashtable implementations = (Hashtable)_parent.restoreFromCache(CACHED_DATA_KEY_IMPLEMENTATIONS);
        if (implementations != null)
        {
            int count = implementations.size();
            return (count == 0)?count+1:count; // At least display a cell with "No data"
        }
        return 1; // Display a cell with "No data"
    }
    /// <summary>
    /// Skips the first offset enumerated keys and then copies at most oKeys.Length keys, in
    /// Hashtable order. For example, three services, offset 1 and an array of 5 fill two slots.
    /// </summary>
    public override void getKeys(int offset, String[] oKeys)
    {
        Hashtable implementations = (Hashtable)_parent.restoreFromCache(CACHED_DATA_KEY_IMPLEMENTATIONS);
        if (implementations != null)
        {
            int current = 0, index = 0;
            Enumeration keys = implementations.keys();
            while (keys.hasMoreElements())
            {
                String key = (String)keys.nextElement();

                if ((current >= offset) && (index < oKeys.Length))
                    oKeys[index++] = key;

                current += 1;
            }
        }
    }

    /// <summary>
    /// Columns 0 and 2 come from the cached entry, and column 3 is the unpublish label for any
    /// non-null key. Anything missing falls back to the NoData text, which is empty when there is
    /// no catalog.
    /// </summary>
    public override String getCell(String iKey, int iColumn) 
    {
        CATMessageCatalog catalog = UDDI.getMessageCatalog();

        Hashtable implementations = (Hashtable)_parent.restoreFromCache(CACHED_DATA_KEY_IMPLEMENTATIONS);
        if (implementations != null)
        {
            if (iKey != null)
            {
                BusinessServiceInfo i = (BusinessServiceInfo)implementations.get(iKey);
           
                switch (iColumn)
                {
                case 0: // Implementation names
                    if ((i != null) && (i.getServiceName() != null))
                        return i.getServiceName();
                    break;
                case 1: // Interface names
                    if ((i != null) && (i.getServiceName() != null))
                    {
                    // Look for the portType tModel key of the binding template
                    try
                    {
                        // Unlike the other columns, this one goes to the registry on each call. It
                        // fetches the binding template by service key and then the portType
                        // tModel, so each drawn cell in this column costs two lookups. Any
                        // exception is traced and the cell shows NoData.
                        Connection c = UDDI.getConnection();
                        Inquiry inquiry = c.getInquiryProxy();
                        BindingTemplateInfo bI = inquiry.getBindingTemplate(i.getServiceKey());
                        String portTypeTModelKey = bI.getPortTypeTModelKey();
                        if (portTypeTModelKey != null)
                        {
                        // Now get the portType name
                        PortTypeTModelInfo portTypeTModel = c.getInquiryProxy().getPortTypeTModelInfo(portTypeTModelKey);
                        // A tModel whose name is null makes the cell return null here rather than
                        // the NoData text.
                        if (portTypeTModel != null)
                            return portTypeTModel.getTModelName();
                        }
                    }
                    catch (System.Exception e)
                    {
                        TraceUtils.traceError(com.quavanex.catjwsinfra.uddi.Utils.getTrace(), "UDDI query failed");
                        TraceUtils.traceException(com.quavanex.catjwsinfra.uddi.Utils.getTrace(), com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e));     
                    }
                    }
                    else
                    com.quavanex.catjwsinfra.uddi.Utils.getTrace().println("Unable to retrieve interface name / portType tModel key is null");
                    // Reached when the entry or its service name is missing, or when no interface
                    // name was found; the cell then shows NoData.
                    break;
                case 2: // WSDL value
                    if ((i != null) && (i.getWsdlImplOverviewUrl() != null))
                        return (catalog == null)?"":catalog.get("UDDIInquiry", "Implementation.WSDL");
                    break;
                case 3: // Unpublish button
                    return (catalog == null)?"":catalog.get("UDDIInquiry", "Implementation.Unpublish");
                default:
                    break;
                }
            }
        }
    
        return (catalog == null)?"":catalog.get("UDDIInquiry", "NoData");
    }
    
    /// <summary>
    /// Only column 2 has a link: the WSDL implementation overview URL, or an empty string.
    /// </summary>
    public override String getLink(String iKey, int iColumn)
    {
        Hashtable implementations = (Hashtable)_parent.restoreFromCache(CACHED_DATA_KEY_IMPLEMENTATIONS);
        if ((implementations != null) && (iKey != null) && (iColumn == 2))
        {
            BusinessServiceInfo i = (BusinessServiceInfo)implementations.get(iKey);
            if (i != null)  return (i.getWsdlImplOverviewUrl() == null)?"":i.getWsdlImplOverviewUrl();
        }    
        return "";
    }
    
    public override int getType(String iKey, int iColumn)
    {
        Hashtable implementations = (Hashtable)_parent.restoreFromCache(CACHED_DATA_KEY_IMPLEMENTATIONS);
        if ((implementations != null) && (iKey != null) && (iColumn == 2))
        {
            BusinessServiceInfo i = (BusinessServiceInfo)implementations.get(iKey);
            // Returns 4 only when the URL exists; every other cell is type 0.
            if (i != null) return (i.getWsdlImplOverviewUrl() == null)?0:4;
        }    
        return 0;
    }
    
    public override int getLinkTarget(String iKey, int iColumn)
    {
        Hashtable implementations = (Hashtable)_parent.restoreFromCache(CACHED_DATA_KEY_IMPLEMENTATIONS);
    
        // Returns 3 for column 2 whenever the table and key are present, regardless of whether the
        // entry has a URL.
        if ((implementations != null) && (iKey != null) && (iColumn == 2))
            return 3;
        
        return 0;
    }
}
}
