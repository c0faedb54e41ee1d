// The reading and writing of the credential, credential set and SSO log files: the members of the
// classes of SSOCredentialParser.cs that their callers in that file use (loadCredentials, writeCredentials,
// saveLogData), and 018 (CATServlet.request).
using java.util;
using java.io;
using com.quavanex.plmsecssobase;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsymonitor;

namespace com.quavanex.plmsecssoserver.plmsecssosrvimpl
{
  public partial class SSOCredentialParser
  {
    /// <summary>The credentials of the user (of every user for SSO_ADMIN) in the credentials XML.</summary>
    public virtual SSOCredential[] loadCredentials(Reader iReader, string iUser)
    {
      _credentials = new Vector();
      CATXMLNode root = CATXMLNode.createNode(iReader);
      if (root != null)
        getChildForNode(root, iUser);
      SSOCredential[] result = new SSOCredential[_credentials.size()];
      _credentials.copyInto(result);
      return result;
    }
  }

  public partial class SSOCredentialSetParser
  {
    /// <summary>Reads the descriptors of a credential set file.</summary>
    public virtual void loadCredentials(File iFile)
    {
      Reader reader = new FileReader(iFile);
      try { loadCredentials(reader); } finally { reader.close(); }
    }

    public virtual void loadCredentials(Reader iReader)
    {
      CATXMLNode root = CATXMLNode.createNode(iReader);
      if (root != null)
        getChildForNode(root);
    }
  }

  public partial class SSOLogServlet
  {
    /// <summary>Saves the text posted to it as one entry of the SSO log.</summary>
    public override void request(string pathInfo, CATSession session, CATServletRequest request)
    {
      ByteArrayOutputStream data = new ByteArrayOutputStream();
      InputStream input = request.getInput();
      sbyte[] buffer = new sbyte[4096];
      int n;
      while (input != null && (n = input.read(buffer, 0, buffer.Length)) > 0)
        data.write(buffer, 0, n);
      string installPath = session == null ? "" : session.getEnv().getValue("CATInstallPath", "");
      com.quavanex.plmsecssoserver.plmsessosrvinterfaces.ISSOLogContentWriter writer = new SSORepositoryFactory(installPath).getSSOLogWriter();
      (writer == null ? new SSOLogWriterImpl() : writer).saveLogData(com.ms.vjsharp.lang.StringImpl.createString(data.toByteArray(), "UTF-8"));
    }
  }

  public partial class SSOLogWriterImpl
  {
    /// <summary>Appends the text to the SSO log file.</summary>
    public virtual void saveLogData(string iData)
    {
      if (mon.isTracing(CATIMonitor_Fields.M_kGeneralTrace))
        mon.traceText("Saving SSO log data in " + getFilename());
      lock (typeof(SSOLogWriterImpl))
      {
        Writer writer = new FileWriter(getFile().getPath(), true);
        try { writer.write(iData + "\n"); } finally { writer.close(); }
      }
    }
  }

  public partial class SSORepository
  {
    /// <summary>
    /// Reads the credentials file for the user and makes it the current parser (which keeps the
    /// default instances). For SSO_ADMIN the table is user, application, instance, credential name;
    /// for one user it is application, instance, credential name. Null when there is no file.
    /// </summary>
    private Hashtable loadCredentials(string iRepository, string iUser)
    {
      CATSession session = CATSession.getCurrentSession();
      _currentParser = new SSOCredentialParser(session.getEnv().getValue("CATInstallPath", ""));
      File file = getFile();
      if (!file.exists())
        return null;
      SSOCredential[] credentials;
      Reader reader = new FileReader(file);
      try { credentials = _currentParser.loadCredentials(reader, iUser); } finally { reader.close(); }
      Hashtable result = new Hashtable();
      for (int i = 0; i < credentials.Length; i++)
      {
        SSOCredential c = credentials[i];
        Hashtable perApplication = result;
        if (iUser == SSOCredentialParser.SSO_ADMIN)
          perApplication = table(result, c.getOwner());
        table(table(perApplication, c.getCredentialApplicationType()), c.getCredentialApplicationID()).put(c.getCredentialName(), c);
      }
      return result;
    }

    private static Hashtable table(Hashtable iParent, string iKey)
    {
      Hashtable child = (Hashtable)iParent.get(iKey);
      if (child == null)
        iParent.put(iKey, child = new Hashtable());
      return child;
    }

    /// <summary>
    /// Writes every user's credentials (table keyed by user, application, instance, credential
    /// name) to the credentials file, marking the default instances the current parser holds.
    /// </summary>
    private void writeCredentials(Hashtable iCredentialPerUser)
    {
      CATXMLNode root = new CATXMLNode(SSOCredentialParser.CREDENTIAL_LIST);
      for (Enumeration users = (iCredentialPerUser == null ? new Hashtable() : iCredentialPerUser).keys(); users.hasMoreElements(); )
      {
        string user = (string)users.nextElement();
        CATXMLNode userNode = child(root, SSOCredentialParser.USER, user);
        Hashtable perApplication = (Hashtable)iCredentialPerUser.get(user);
        for (Enumeration applications = perApplication.keys(); applications.hasMoreElements(); )
        {
          string application = (string)applications.nextElement();
          CATXMLNode applicationNode = child(userNode, SSOCredentialParser.APPLICATION, application);
          string defaultInstance = _currentParser.getDefaultInstanceNameForApplication(user, application);
          Hashtable perInstance = (Hashtable)perApplication.get(application);
          for (Enumeration instances = perInstance.keys(); instances.hasMoreElements(); )
          {
            string instance = (string)instances.nextElement();
            CATXMLNode instanceNode = child(applicationNode, SSOCredentialParser.APPLICATION_INSTANCE, instance);
            instanceNode.setAttr(SSOCredentialParser.DEFAULT, instance.Equals(defaultInstance) ? "true" : "false");
            Hashtable perName = (Hashtable)perInstance.get(instance);
            for (Enumeration names = perName.keys(); names.hasMoreElements(); )
            {
              SSOCredential credential = (SSOCredential)perName.get(names.nextElement());
              CATXMLNode credentialNode = child(instanceNode, SSOCredentialParser.CREDENTIAL, credential.getCredentialName());
              credentialNode.addContent(credential.getCredentialValue() == null ? "" : credential.getCredentialValue());
            }
          }
        }
      }
      File file = getFile();
      if (file.getParentFile() != null)
        file.getParentFile().mkdirs();
      Writer writer = new FileWriter(file);
      try { root.streamNode(writer, "  "); } finally { writer.close(); }
    }

    private static CATXMLNode child(CATXMLNode iParent, string iTag, string iName)
    {
      CATXMLNode node = new CATXMLNode(iTag);
      node.setAttr(SSOCredentialParser.NAME, iName);
      iParent.addNode(node);
      return node;
    }
  }
}
