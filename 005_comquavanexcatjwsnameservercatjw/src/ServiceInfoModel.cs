using System;
using System.Collections;
// using com.quavanex.catjsystem.catjsysso.exceptions; (no file holds this namespace and nothing of it is used)
using com.quavanex.catjdialog;
using com.quavanex.catjsystem;
using com.quavanex.catjwsinfra;
// using com.quavanex.catjwsinfra.utility; (no file holds this namespace and nothing of it is used)
using com.quavanex.catjwsinfra.directory;

namespace com.quavanex.catjwsnameserver.catjwsservicedirectoryui
{
    /// <summary>
    /// Models a table of the services registered in the Service Directory.
    /// Note that this class does not interpret the data - all values are
    /// treated as opaque Strings.
    /// </summary>
    public sealed class ServiceInfoModel : CATKeyTableModel
    {
        private ServiceDirectoryInquiry _parent;
        private String _interfaceDescIdFilter; //interface description identifier to oly retrieve associated services
        private long _queryDuration;

        /// <summary>
        /// Creates a new model for the given inquiry dialog.
        /// </summary>
        public ServiceInfoModel(ServiceDirectoryInquiry parent)  
        {
            _interfaceDescIdFilter = null;
            _queryDuration = -1;
            _parent = parent;
        }

        public long getQueryDuration()  
        {
            return _queryDuration;
        }

        public void setFilter(String interfaceDescId)  
        {
            _interfaceDescIdFilter = interfaceDescId;
        }

        private int queryImplementations()  
        {
            int count = 0;
            java.util.Hashtable serviceList = null;
            
            try
            {
                long t1 = java.util.Calendar.getInstance().getTime().getTime();
                CATSession session = CATSession.getCurrentSession();
                ServiceInfo[] services = InternalServiceManager.queryServices(session, new CategorizationInfo[0]);
                long t2 = java.util.Calendar.getInstance().getTime().getTime();
                _queryDuration = t2 - t1;
                
                count = (services != null)?services.Length:0;
                serviceList = new java.util.Hashtable();
                for (int n = 0;n < count;n++)
                {
                    ServiceInfo concreteService = services[n];
                    System.String key = concreteService.getServiceId();
                    if (key != null)
                        serviceList.put(key, concreteService);
                }
            }
            catch (System.Exception throwable)
            {
                TraceUtils.traceError(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, "Service Directory query failed");
                TraceUtils.traceException(ServiceDirectoryController.SERVICE_DIRECTORY_TRACE, com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(throwable));
            }
            _parent.cacheData(ServiceDirectoryInquiry.CACHED_DATA_KEY_IMPLEMENTATIONS, serviceList);
            return count;
        }
        
        public override void  refreshContent()
        {
            queryImplementations();
            base.refreshContent();
        }

        
        /// <summary>
        /// Returns the number of columns
        /// </summary>
        /// <returns> the number of columns
        /// </returns>
        public override int getColumnCount()  
        {
            return 3;
        }
        
        /// <summary>
        /// Returns the width of the indicated column
        /// </summary>
        /// <param name="iColumn"> the column index
        /// </param>
        /// <returns> the width of the indicated column
        /// </returns>
        public override int getColumnWidth(int iColumn)  
        {
            switch (iColumn)
            {
                
                case 0:  return 50;
                
                case 1:  return 50;
                
                case 2:  return 32;
                
                case 3:  return 10;
                
                default:  return base.getColumnWidth(iColumn);
                
            }
        }
        
        public override int getColumnAlignment(int iColumn)  
        {
            return 0;
        }
        
        /// <summary>
        /// Returns the title of the indicated column
        /// </summary>
        /// <param name="iColumn"> the column index
        /// </param>
        /// <returns> the title of the indicated column
        /// </returns>
        public override System.String getColumnTitle(int iColumn)  
        {
            CATMessageCatalog catalog = ServiceDirectoryController.getMessageCatalog();
            switch (iColumn)
            {
                
                case 0:  return (catalog == null)?"":catalog.get("ServiceDirectoryInquiry", "Implementation.Name");
                
                case 1:  return (catalog == null)?"":catalog.get("ServiceDirectoryInquiry", "Implementation.InterfaceName");

                default:  return "";
                
            }
        }
        
        /// <summary>
        /// Returns the number of keys in the model.
        /// </summary>
        public override int getKeyCount()  
        {
            java.util.Hashtable serviceList = (java.util.Hashtable)_parent.restoreFromCache(ServiceDirectoryInquiry.CACHED_DATA_KEY_IMPLEMENTATIONS);
            if (serviceList != null)
            {
                if (_interfaceDescIdFilter == null)
                {
                    int count = serviceList.size();
                    return (count == 0)?count+1:count;
                }
                else
                {
                    int count = 0;
                    java.util.Enumeration services = serviceList.elements();
                    while (services.hasMoreElements())
                    {
                        ServiceInfo info = (ServiceInfo) services.nextElement();
                        if (info.getInterface() != null && info.getInterface().getInterfaceId().Equals((System.Object) _interfaceDescIdFilter))
                            count++;
                    }
                    return (count == 0)?1:count;
                }
            }
            return 1;
        }
        
        /// <summary>
        /// Returns the keys in the given list.  The order of elements
        /// (keys) in the output array must be the same as that in the
        /// model.
        /// </summary>
        public override void  getKeys(int offset, String[] oKeys)
        {            
            java.util.Hashtable serviceList = (java.util.Hashtable)_parent.restoreFromCache(ServiceDirectoryInquiry.CACHED_DATA_KEY_IMPLEMENTATIONS);
            if (serviceList != null)
            {
                if (_interfaceDescIdFilter == null)
                {
                    int n = 0;
                    int p = 0;
                    java.util.Enumeration keys = serviceList.keys();
                    while (keys.hasMoreElements())
                    {
                        System.String key = (System.String) keys.nextElement();
                        if (n >= offset && p < oKeys.Length)
                            oKeys[p++] = key;
                        n++;
                    }
                    System.Array.Sort(oKeys, 0, p);
                }
                else
                {
                    int n = 0;
                    int p = 0;
                    java.util.Enumeration values = serviceList.elements();
                    while (values.hasMoreElements())
                    {
                        ServiceInfo info = (ServiceInfo) values.nextElement();
                        if (info.getInterface() != null && info.getInterface().getInterfaceId().Equals((System.Object) _interfaceDescIdFilter))
                        {
                            System.String key = info.getServiceId();
                            if (n >= offset && p < oKeys.Length)
                                oKeys[p++] = key;
                            n++;
                        }
                    }
                    System.Array.Sort(oKeys, 0, p);
                }
            }
        }
        
        /// <summary>
        /// Returns the formatted value at the given key and column.  This
        /// value is suitable for display and should be consistent with the
        /// alignment of the column header for best results.
        /// </summary>
        public override System.String getCell(System.String iKey, int iColumn)  
        {
            CATMessageCatalog catalog = ServiceDirectoryController.getMessageCatalog();
            java.util.Hashtable serviceList = (java.util.Hashtable)_parent.restoreFromCache(ServiceDirectoryInquiry.CACHED_DATA_KEY_IMPLEMENTATIONS);
            if (serviceList != null && iKey != null)
            {
                ServiceInfo info = (ServiceInfo)serviceList.get(iKey);
                if (info != null)
                {
                    switch (iColumn)
                    {
                        case 0: 
                            return info.getServiceId();
                        case 1:
                            InterfaceInfo description = info.getInterface();
                            if (description != null)
                                return description.getInterfaceId();
                            break;
                        case 2:
                            if (info.getAccessPoint() != null)
                            {
                                return info.getAccessPoint();
                            }
                            break;
                    }
                }
            }
            return (catalog == null)?"":catalog.get("ServiceDirectoryInquiry", "NoData");
        }
    }
}
