using System;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsypersistency;

namespace com.quavanex.catjwsinfra
{
  public partial class CATServiceSessionTable
  {
    /// <summary> Sessions unused for this long (30 minutes) are removed from the table. </summary>
    private const long SESSION_TIMEOUT = 1800000;

    private CATServiceSessionTable()
    {
      _storedSessionTable = new java.util.Hashtable();
      _trace = CATTrace.getTrace(typeof(CATServiceSessionTable));
      checkTable();
      new CATSessionCleaner(this, SESSION_TIMEOUT);
    }

    /// <summary> Writes the session of the token in the CATSESSION table (SESSIONID, SESSION,
    /// STAMP = time of the write), replacing a row with the same id.
    /// </summary>
    public virtual void storeCATSessionInBase(SessionToken iToken, CATSession iSession)
    {
      CATConnection connection = getConnection();
      String id = iToken.getSessionId();
      connection.delete(_sessionTable, new String[] { "SESSIONID" }, new Object[] { id });
      connection.insert(_sessionTable, new Object[] { id, iSession, "" + java.lang.System.currentTimeMillis() });
      releaseConnection(connection);
      if (_trace.isActivated())
        _trace.println("Session " + id + " stored");
    }

    public partial class CATSessionCleaner
    {
      /// <summary> Removes the sessions stored longer ago than the timeout, then waits for the next check. </summary>
      public virtual void alarm()
      {
        try
        {
          CATConnection connection = _table.getConnection();
          long now = java.lang.System.currentTimeMillis();
          java.util.Vector rows = connection.select(_table._sessionTable, null, null);
          for (int i = 0; i < rows.size(); i++)
          {
            Object[] row = (Object[])rows.elementAt(i);
            if (now - long.Parse((String)row[2]) > _timeout)
              connection.delete(_table._sessionTable, new String[] { "SESSIONID" }, new Object[] { row[0] });
          }
          _table.releaseConnection(connection);
        }
        catch (System.Exception e)
        {
          if (_table._trace.isActivated())
            _table._trace.printStackTrace(com.ms.vjsharp.lang.ThrowableWrapper.wrapThrowable(e));
        }
        CATAlarmManager.getInstance().create(_checkInterval, this);
      }
    }
  }
}
