/*
 * Hosts the UDDI dialog's publish and inquiry sub-dialogs and provides static session helpers that
 * the table models call. When a tab change selects either of those pages, both sub-dialogs refresh
 * their labels. getConnection keeps one Connection per CATSession in a session property and
 * creates it on first use. getEnvironment and getMessageCatalog return the session's objects, and
 * each helper traces an error and returns null when the session or the requested object is
 * missing.
 */
using System;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyenv;
using com.quavanex.catjdialog;
using com.quavanex.catjwsinfra;
using com.quavanex.catjwsinfra.uddi;

namespace com.quavanex.catjwsnameserver.catjwsuddiui
{

    public class UDDI : CATUserDialog
    {
        /// <summary>
        /// Name of the session property where the connection is stored
        /// </summary>
        public const System.String CONNECTION_PROPERTY ="CATJWSUddiConnection";

        public UDDI() : base()
        {}

        public UDDI(CATDialog iParent, String iName)
            : base(iParent, iName, "UDDI")
        {}


        public CATUserDialog _userDialogPublish;


        public CATUserDialog _userDialogInquiry;


        public virtual void onTabActivated(CATDialog iDialog, CATNotification iNotification, System.Object iData)
        {
            // The casts assume the notifying dialog is a CATTabPage and that the two fields hold
            // UDDIPublish and UDDIInquiry instances. Both pages are relabelled whichever of the
            // two is selected.
            System.String currTabPage = ((CATTabPage)iDialog).getSelection();
            if ("UserDialogPublish".Equals(currTabPage) || "UserDialogInquiry".Equals(currTabPage))
            {
                ((UDDIPublish)_userDialogPublish).updateLabels();
                ((UDDIInquiry)_userDialogInquiry).updateLabels();
            }
        }

        public static Connection getConnection()
        {
            CATSession session = CATSession.getCurrentSession();
            Connection connection = null;
            
            if (session != null)
            {
                // Later calls in the same session reuse this stored connection instead of opening
                // a new one.
                connection = (Connection)session.getProperty(CONNECTION_PROPERTY);
                if (connection == null)
                {
                    try
                    {
                        connection = new Connection(session);
                        if (connection != null)
                            session.setProperty(CONNECTION_PROPERTY, connection);
                    }
                    catch (UDDIConnectionException e)
                    {
                        // Nothing is stored on failure, so the next call tries to connect again,
                        // while this call returns null.
                        TraceUtils.traceException(com.quavanex.catjwsinfra.uddi.Utils.getTrace(), e);
                        TraceUtils.traceError(com.quavanex.catjwsinfra.uddi.Utils.getTrace(), "UDDI registry connection creation failed");
                    }
                }
            }
            else
            TraceUtils.traceError(com.quavanex.catjwsinfra.uddi.Utils.getTrace(), "CATSession is null");    

            return connection;
        }

        public static CATEnvironment getEnvironment()
        {
            CATSession session = CATSession.getCurrentSession();
            CATEnvironment environment = null;
    
            if (session != null)
            {
                environment = session.getEnv();
                if (environment == null)
                    TraceUtils.traceError(com.quavanex.catjwsinfra.uddi.Utils.getTrace(), "CATEnvironment is null");
            }
            else
            TraceUtils.traceError(com.quavanex.catjwsinfra.uddi.Utils.getTrace(), "CATSession is null");    

            return environment;
        }

        public static CATMessageCatalog getMessageCatalog()
        {
            CATSession session = CATSession.getCurrentSession();
            CATMessageCatalog messageCatalog = null;

            if (session != null)
            {
                // The table models turn a null catalog into empty label text rather than failing.
                messageCatalog = session.getMessageCatalog();
                if (messageCatalog == null)
                    TraceUtils.traceError(com.quavanex.catjwsinfra.uddi.Utils.getTrace(), "CATMessageCatalog is null");
            }
            else
            TraceUtils.traceError(com.quavanex.catjwsinfra.uddi.Utils.getTrace(), "CATSession is null");    

            return messageCatalog;
        }
    }
}
