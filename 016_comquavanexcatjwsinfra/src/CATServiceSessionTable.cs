using System;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyenv;
using com.quavanex.catjsystem.catjsypersistency;
using com.quavanex.catjsystem.catjsypo;
using com.quavanex.catjsystem.catjsytransaction;
using com.ms.vjsharp;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
using com.ms.vjsharp.util;

namespace com.quavanex.catjwsinfra
{
  /// <summary> Service session management facility.
	/// </summary>
  public partial class CATServiceSessionTable
	{ 
		/// <summary> Gets an instance of the CATServiceSessionTable. It can be static instance or
		/// a unique instance depending of the way used by the implementation.
		/// <br> Pre: none
		/// <br> Post: the instance returned is ready for use.
		/// <br> Post: remember to call releaseInstance when the instance is no longer
		/// used.
		/// </summary>
		/// <returns> The single instance
		/// </returns>
    public static CATServiceSessionTable getInstance()
    {
      // Lazy creation without locking; concurrent first calls may build separate instances.
      if (_instance == null)
        _instance = new CATServiceSessionTable();

      return (_instance);
	  }

		/// <summary> Generates a new session.<br>
		/// <br><b>Role</b>: This method generates a new session with the designated info.
		/// </summary>
		/// <param name="iUser">The user, may be an instance of CyGUser or CATUser
		/// </param>
		/// <param name="iPo">The persistent object that is used to open session
		/// </param>
		/// <seealso cref="#generateNewSession(String)">
		/// </seealso>
    public virtual CATSession generateNewSession(CATIUser iUser, CATPO iPo)
    {
      String curEnvName = CATServiceUtilities.getInstance().getCurrentEnvironment().getName();

      // Sessions are always created with language "en".
      String lang = "en";
      //
      // Instanciation
      //
      CATSession session = new CATSession(iUser, lang, curEnvName, iPo);

      return (session);
	  }

    /// <summary> Generates a new session.<br>
		/// <br><b>Role</b>: This method generates a new session with the designated user.
		/// </summary>
		/// <param name="iUser">The user login name
		/// </param>
		/// <seealso cref="#generateNewSession(CATIUser,CATPO)">
		/// </seealso>
    public virtual CATSession generateNewSession(String iUser)
    {

      // Get the object operating system environment
      CATEnvironment env = CATServiceUtilities.getInstance().getCurrentEnvironment();

      String curEnvName = env.getName();

      String lang = "en";

      // Connection on server
      CATPO po = (CATPO)CATServerManager.getServer(env, "CATJsyPO");

      // Creation of the user
      CATIUser CATUser = po.getUserFromID(iUser);
      //
      // Instanciation of the session
      //
      CATSession session = new CATSession(CATUser, lang, curEnvName, po);

      return (session);
    }

    /// <summary> Release a transactional connection previously acquired with getConnection.
    /// </summary>
    /// <param name="iConnection">connection to release
    /// </param>
    public virtual void releaseConnection(CATConnection iConnection)
    {
    }

    /// <summary> Gets a <b>transactional</b> connection to the database where Session Table is stored. The connection is user independent.
    /// </summary>
    public virtual CATConnection getConnection()
    {
      CATConnection theConnection = CATPersistencyManager.getConnection("JSystem");

      // A null connection is returned as is, without check().
      if (theConnection != null)
        theConnection.check();

      return theConnection;
    }

    /// <summary> Builds the description of the CATSESSION table.</summary>
    private void checkTable()
    {
      CATColumn[] cols = new CATColumn[3];
      // Session id and stamp columns are 41 characters wide; the session itself goes in a blob.
      cols[0] = new CATColumnString("SESSIONID", 41);
      cols[1] = new CATColumnBlob("SESSION");
      cols[2] = new CATColumnString("STAMP", 41);
      _sessionTable = new CATTable("CATSESSION", cols);
    }

    [JavaFlags(32)]
    [JavaInterfaces("1;com/quavanex/catjsystem/catjsytransaction/CATTransactionListener;")]
    public class SessionTxListener : CATTransactionListener
    {
      private SessionToken _token;
      private CATTransactionId _txId;

      // Enclosing session table
      [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
      private CATServiceSessionTable _table;

      [JavaFlags(0)]
      public SessionTxListener(CATServiceSessionTable o, SessionToken iToken, CATTransactionId iTxId)
      {
        _table = o;
        _token = iToken;
        _txId = iTxId;
      }

      public virtual void beforeCompletion() { }

      public virtual void afterCompletion(int iTxStatus)
      {
        java.lang.StringBuffer id = new java.lang.StringBuffer();

        // The key is "<txId>_<sessionId>", or just the session id with no transaction; it must
        // match how sessions were put in _storedSessionTable.
        if (_txId != null)
          id.append(_txId.getId()).append("_");

        id.append(_token.getSessionId());

        CATSession session = (CATSession)_table._storedSessionTable.get(id.ToString());

        // The session is stored only for status 2; in every case the pending entry is removed so
        // it does not linger after the transaction.
        if (iTxStatus == 2)
          _table.storeCATSessionInBase(_token, session);

        _table._storedSessionTable.remove(id.ToString());
      }
    }
    [JavaFlags(32)]
    [JavaInterfaces("1;com/quavanex/catjsystem/CATIAlarmListener;")]
    public partial class CATSessionCleaner : CATIAlarmListener
    {
      private long _timeout;
      private long _checkInterval;

      // Enclosing session table
      [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
      private CATServiceSessionTable _table;

      [JavaFlags(0)]
      public CATSessionCleaner(CATServiceSessionTable o, long iTimeout)
      {
        _table = o;
        _timeout = iTimeout;
        // Checks every two minutes, independent of the session timeout passed in.
        _checkInterval = 120000;

        CATAlarmManager.getInstance().create(_checkInterval, this);
      }
    }

    private java.util.Hashtable _storedSessionTable;
    private CATTrace _trace;
    private CATTable _sessionTable;
    private static CATServiceSessionTable _instance;
  }//-- CATServiceSessionTable
}//-- package
