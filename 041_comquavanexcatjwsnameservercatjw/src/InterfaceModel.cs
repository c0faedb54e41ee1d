/*
 * Supplies the dialog framework with a three-column key table of UDDI portType tModels.
 * refreshContent runs one registry query, builds a Hashtable from tModel key to
 * PortTypeTModelInfo, and hands it to the parent UDDIInquiry under CACHED_DATA_KEY_INTERFACES
 * before calling the base refresh. Each later accessor (key count, keys, cell text, link, type,
 * link target) reads that table back from the parent instead of holding its own copy. Column 0
 * shows the interface name, column 1 a WSDL link label, and column 2 an unpublish label.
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

public sealed class InterfaceModel : CATKeyTableModel
{
    /// <summary>
    /// Cached data key to store/retrieve the query results.
    /// </summary>
    public const System.String CACHED_DATA_KEY_INTERFACES = "PortTypeTModels";


    UDDIInquiry _parent;
    /// <summary>
    /// Milliseconds taken by the last successful proxy call. It stays -1 until a query succeeds and
    /// keeps its earlier value when a query throws.
    /// </summary>
    long _queryDuration;

    public InterfaceModel(UDDIInquiry parent)
    {
    _queryDuration = -1;
    this._parent = parent;
    }

    
    
    public long getQueryDuration()
{
    return _queryDuration;
}

public override void refreshContent()
    {
        // Querying first means the parent's cache already holds the new table when the base
        // refresh runs.
        queryInterfaces();
        base.refreshContent();
    }

    private int queryInterfaces()
    {
        int count = 0;
        Hashtable interfaces = null;
    
        try
        {
            long startingTime = Calendar.getInstance().getTime().getTime();
            Vector portTypeList = UDDI.getConnection().getInquiryProxy().getPortTypeTModelInfos();
            long endTime = Calendar.getInstance().getTime().getTime();
            _queryDuration = endTime - startingTime;
            count = portTypeList.size();
            // Entries with a null tModel key are dropped, so the table can be smaller than count,
            // and a repeated key keeps its last entry.
            interfaces = new Hashtable(count);
            for (int i=0; i<count; i++)
            {
                PortTypeTModelInfo p = (PortTypeTModelInfo)portTypeList.elementAt(i);
                String key = p.getTModelKey();
                if (key != null)
                    interfaces.put(key, p);
            }
        }
        catch (System.Exception e)
        {
            // After a failure, interfaces is still null, or partly filled if the loop threw, and
            // that value is cached below anyway; readers then show a single No data row.
            TraceUtils.traceError(com.quavanex.catjwsinfra.uddi.Utils.getTrace(), "UDDI query failed");
            TraceUtils.traceException(com.quavanex.catjwsinfra.uddi.Utils.getTrace(), com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e));     
        }

        // Caches data in the dialog box
        _parent.cacheData(CACHED_DATA_KEY_INTERFACES, interfaces);

        // This is the Vector size, not the number of entries cached.
        return count;
    }

    public override int getColumnCount()
    {
        return 3;
    }

    // Columns width
    public override int getColumnWidth(int iColumn)
    {
        switch (iColumn)
        {
        case 0: // Interface name
            return 50;
        case 1: // WSDL value 
            return 32;
        case 2: // Unpublish button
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
        default: 
            return 1;
        }
    }

    // Columns headers texts
    public override String getColumnTitle(int iColumn)
    {
        switch (iColumn)
        {
        case 0: // Name
            return (UDDI.getMessageCatalog() == null)?"":UDDI.getMessageCatalog().get("UDDIInquiry", "Interface.Name");
        case 1: // Empty column title
        case 2:
        default: 
            return "";
        }
    }
    
    /// <summary>
    /// An empty or missing table still reports one row so the No data cell appears; getKeys writes
    /// no key for it, and getCell returns the NoData text for that row.
    /// </summary>
    public override int getKeyCount()
    {
        Hashtable interfaces = (Hashtable)_parent.restoreFromCache(CACHED_DATA_KEY_INTERFACES);
        if (interfaces != null)
        {
            int count = interfaces.size();
            return (count == 0)?count+1:count; // At least display a cell with "No data"
        }
        return 1; // Display a cell with "No data"
    }
    public override void getKeys(int offset, String[] oKeys)
    {
        Hashtable interfaces = (Hashtable)_parent.restoreFromCache(CACHED_DATA_KEY_INTERFACES);
        if (interfaces != null)
        {
            // The loop walks the whole enumeration in the Hashtable's own order, skipping the
            // first offset keys and copying at most oKeys.Length keys after them. For example,
            // five keys, offset 3 and an array of 4 fill two slots, with the 4th and 5th keys
            // enumerated.
            int current = 0, index = 0;
            Enumeration keys = interfaces.keys();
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
    /// Column 2 returns the unpublish label for any non-null key, even one absent from the table.
    /// Columns 0 and 1 fall through to the NoData text when the entry, its name or its WSDL URL is
    /// missing, and a null catalog turns every label into an empty string.
    /// </summary>
    public override String getCell(String iKey, int iColumn) 
    {
        CATMessageCatalog catalog = UDDI.getMessageCatalog();

        Hashtable interfaces = (Hashtable)_parent.restoreFromCache(CACHED_DATA_KEY_INTERFACES);
        if (interfaces != null)
        {
            if (iKey != null)
            {
                PortTypeTModelInfo i = (PortTypeTModelInfo)interfaces.get(iKey);
            
                switch (iColumn)
                {
                case 0: // Interface names
                    if ((i != null) && (i.getTModelName() != null))
                        return i.getTModelName();
                    break;
                case 1: // WSDL value
                    if ((i != null) && (i.getWsdlItfOverviewUrl() != null))
                        return (catalog == null)?"":catalog.get("UDDIInquiry", "Interface.WSDL");
                    break;
                case 2: // Unpublish button
                    return (catalog == null)?"":catalog.get("UDDIInquiry", "Interface.Unpublish");
                default:
                    break;
                }
            }
        }
    
        return (catalog == null)?"":catalog.get("UDDIInquiry", "NoData");
    }

    /// <summary>
    /// Only column 1 has a link: the entry's WSDL overview URL, or an empty string when the key is
    /// unknown or the URL is null.
    /// </summary>
    public override String getLink(String iKey, int iColumn)
    {
        Hashtable interfaces = (Hashtable)_parent.restoreFromCache(CACHED_DATA_KEY_INTERFACES);
        if ((interfaces != null) && (iKey != null) && (iColumn == 1))
        {
            PortTypeTModelInfo i = (PortTypeTModelInfo)interfaces.get(iKey);
            if (i != null)  return (i.getWsdlItfOverviewUrl() == null)?"":i.getWsdlItfOverviewUrl();
        }    
        return "";
    }
    
    public override int getType(String iKey, int iColumn)
    {
        Hashtable interfaces = (Hashtable)_parent.restoreFromCache(CACHED_DATA_KEY_INTERFACES);
        if ((interfaces != null) && (iKey != null) && (iColumn == 1))
        {
            PortTypeTModelInfo i = (PortTypeTModelInfo)interfaces.get(iKey);
            // Returns 4 only when the URL exists, so a column 1 cell without a WSDL URL shares
            // type 0 with every other cell.
            if (i != null)  return (i.getWsdlItfOverviewUrl() == null)?0:4;
        }    
        return 0;
    }
    
    public override int getLinkTarget(String iKey, int iColumn)
    {
        Hashtable interfaces = (Hashtable)_parent.restoreFromCache(CACHED_DATA_KEY_INTERFACES);
    
        // Returns 3 for column 1 whenever the table and key are present, without checking that the
        // entry has a URL.
        if ((interfaces != null) && (iKey != null) && (iColumn == 1))
            return 3;
        
        return 0;
    }
}
}
