/*
 * Reads single sign-on credential XML into SSOCredential objects and keeps a per-user store of
 * them. SSOCredentialParser walks the credential tree recursively, carrying the current user,
 * application type and instance in fields. Each credential is tied to a descriptor taken from a
 * per-application SSOCredentialSetParser, which is cached by descriptor path. SSORepository
 * reloads credentials on each call, through loadCredentials, into nested hashtables keyed by user,
 * application, instance and credential name. Its write paths load as SSO_ADMIN, change the tables
 * and pass them to writeCredentials.
 */
using System;
using java.util;
using java.io;
using com.quavanex.plmsecssobase;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsymonitor;
using com.quavanex.plmsecssoserver.plmsessosrvinterfaces;

namespace com.quavanex.plmsecssoserver.plmsecssosrvimpl
{
  public partial class SSOCredentialParser
  {
    /// <summary>
    /// Base path searched for descriptor files; the constructor replaces this empty default with
    /// its argument.
    /// </summary>
    private string _installPath                  = "";
    /// <summary>
    /// Cache of descriptor parsers keyed by descriptor path, so each .credentialSet file is read
    /// once per parser instance after it is found.
    /// </summary>
    private Hashtable _credentialSetParser;
    /// <summary>
    /// These current-values fields hold what the nearest enclosing tags set during the recursive
    /// walk; a Credential node takes whatever they held when it was reached.
    /// </summary>
    private string _currentApplicationType;
    private string _currentDescriptorFile;
    private string _currentApplicationID;
    private string _currentUsername;
    /// <summary>
    /// Every Credential node visited is appended here, across all applications and instances.
    /// </summary>
    private Vector _credentials;
    /// <summary>
    /// Default instance names keyed by user name, a dot, then application type, for example
    /// "user1.Mail" maps to the instance marked default.
    /// </summary>
    private Hashtable _defaultPerApplication;
    
    /// <summary>
    /// A caller passing this name as the user is not filtered out at User nodes, so every user's
    /// entries are read.
    /// </summary>
    public const string SSO_ADMIN          = "SSOAdmin";
    public const string CREDENTIAL_LIST    = "SSOCredentialList";
    public const string USER               = "User";
    public const string APPLICATION        = "Application";
    public const string NAME               = "name";
    public const string FILE               = "file";
    public const string APPLICATION_INSTANCE = "ApplicationInstance";
    public const string CREDENTIAL         = "Credential";
    public const string DEFAULT            = "default";
    
    public SSOCredentialParser(string iInstallPath)
    {
      _credentialSetParser = new Hashtable();
      _currentApplicationType = null;
      _currentDescriptorFile = null;
      _currentApplicationID = null;
      _currentUsername = null;
      _credentials = new Vector();
      _defaultPerApplication = new Hashtable();
      _installPath = iInstallPath;
    }
    public virtual SSOCredential[] loadCredentialsFromXMLString(string iCredentials, string iUser)
    {
      // Wraps the XML text in a reader so the reader-based loadCredentials overload can be reused.
      StringReader readerCredentials = new StringReader(iCredentials);
      return loadCredentials(readerCredentials, iUser);
    }
    public virtual string getDefaultInstanceNameForApplication(string iUser, string iApplication)
    {
      // Returns null when no instance was marked default for this pair or set through the setter.
      return (string)_defaultPerApplication.get(iUser + "." + iApplication);
    }
    public virtual void setDefaultInstanceNameForApplication(string iUser, string iApplication, string iInstanceName)
    {
      // Same key form as the walk uses, so a value set here replaces one read from the XML.
      _defaultPerApplication.put(iUser + "." + iApplication, iInstanceName);
    }
    private void getChildForNode(CATXMLNode node, string iUser)
    {
      string tag = node.getTag();
      if (tag.Equals(USER))
      {
        // An absent name attribute reads as an empty string, never null.
        _currentUsername = node.getAttr(NAME, "");
        // When this User node is for someone other than iUser, and iUser is not SSO_ADMIN, the
        // method returns before visiting children, so that user's applications and credentials are
        // skipped entirely.
        if (!_currentUsername.Equals(iUser) && iUser!=SSO_ADMIN)
        {
          return;
        }
      }
      else if (tag.Equals(APPLICATION))
      {
        _currentApplicationType = node.getAttr(NAME, "");
        // Builds a relative path from the application type; with "/" as separator, type "Mail"
        // gives /resources/credentials/Mail.credentialSet.
        _currentDescriptorFile = File.separator + "resources" + File.separator + "credentials" + File.separator +_currentApplicationType + ".credentialSet";        
      }
      else if (tag.Equals(APPLICATION_INSTANCE))
      {
        _currentApplicationID = node.getAttr(NAME, "");
        // Only the exact text "true" marks the instance as default; a missing attribute reads as
        // "false".
        string def = node.getAttr(DEFAULT, "false");
        if (def.Equals("true"))
        _defaultPerApplication.put(_currentUsername + "." + _currentApplicationType, _currentApplicationID);
      }
      else if (tag.Equals(CREDENTIAL))
      {
        SSOCredential credential = new SSOCredential();
        string name = node.getAttr(NAME, "");
        credential.setCredentialName(name);
        credential.setCredentialApplicationID(_currentApplicationID);
        credential.setCredentialApplicationType(_currentApplicationType);
        credential.setOwner(_currentUsername);
        credential.setCredentialValue(node.getContent());
        // Looks up the cached descriptor parser for the current application before searching the
        // disk.
        SSOCredentialSetParser credentialSetParser = (SSOCredentialSetParser)_credentialSetParser.get(_currentDescriptorFile);
        if (credentialSetParser == null)
        {
          credentialSetParser = new SSOCredentialSetParser();
          // When the file is not found, the new empty parser is not cached, so each later
          // credential of that application searches again and prints the warning again.
          File file = CATUtilities.searchFile(_installPath, _currentDescriptorFile);
          if (file != null)
          {
            credentialSetParser.loadCredentials(file);
            _credentialSetParser.put(_currentDescriptorFile, credentialSetParser);
          }
          else
          java.lang.System.@out.println("Warning : " + _currentDescriptorFile + " not found in the runtime !!!!");
        }
        // With an empty parser, or a name missing from the descriptor file, this yields null and
        // the credential is stored with no descriptor.
        SSOCredentialDescriptor descriptor = credentialSetParser.getDescriptor(name);
        credential.setDescriptor(descriptor);
        _credentials.addElement(credential);
      }
      // Children are visited after the node itself, so User, Application and ApplicationInstance
      // values are set before their nested Credential nodes are read.
      Enumeration children = node.getChildren();
      while (children.hasMoreElements())
      {
        CATXMLNode child = (CATXMLNode)children.nextElement();
        getChildForNode(child, iUser);
      }
    }
  }

  public partial class SSOCredentialSetParser
  {
    /// <summary>
    /// Tag and attribute names read from a .credentialSet descriptor file.
    /// </summary>
    public const string CREDENTIAL_SET     = "SSOCredentialSet";
    public const string CREDENTIAL_DESCRIPTOR = "SSOCredentialDescriptor";
    public const string APPLICATION_TYPE   = "applicationType";
    public const string TYPE               = "type";
    public const string NAME               = "name";
    public const string HIDDEN             = "hidden";
    public const string VALIDATOR          = "validator";
    public const string PASSWORD           = "password";
    public const string DEFAULT_VALUE      = "defaultValue";
    
    private SSOCredential _currentCredential;
    private string _currentApplicationType;
    private Hashtable _descriptors;
    
    public virtual void loadCredentialDescriptorFromXMLString(string iCredentialDescriptor)
    {
      StringReader readerCredentialDescriptor = new StringReader(iCredentialDescriptor);
      // Fills _descriptors through the reader-based loadCredentials overload.
      loadCredentials(readerCredentialDescriptor);
    }
    public virtual SSOCredentialDescriptor getDescriptor(string iCredentialName)
    {
      // Returns null for a credential name that no descriptor declared.
      return (SSOCredentialDescriptor)_descriptors.get(iCredentialName);
    }
    public virtual SSOCredentialDescriptor[] getAllDescriptors()
    {
      // Array order follows Hashtable key enumeration, not the order descriptors appeared in the
      // file.
      int size      = _descriptors.size();
      SSOCredentialDescriptor[] result = new SSOCredentialDescriptor[size];
      Enumeration keys      = _descriptors.keys();
      int i = 0;
      while(keys.hasMoreElements())
      {
        result[i++] = (SSOCredentialDescriptor)_descriptors.get(keys.nextElement());
      }
      return result;
    }
    private void getChildForNode(CATXMLNode node)
    {
      string tag = node.getTag();
      if (tag.Equals(CREDENTIAL_SET))
      {
        // Recorded from the root set tag; descriptor nodes below it do not read this field.
        _currentApplicationType = node.getAttr(APPLICATION_TYPE, "");         
      }
      else if (tag.Equals(CREDENTIAL_DESCRIPTOR))
      {
        SSOCredentialDescriptor descriptor = new SSOCredentialDescriptor();
        string name = node.getAttr(NAME, "");
        descriptor.setName(name);
        string type = node.getAttr(TYPE, "");
        descriptor.setType(type);
        // A null default here lets the setter be skipped when no validator attribute is present.
        string validator = node.getAttr(VALIDATOR, null);
        if (validator != null)
        descriptor.setValidator(validator);
        // Only the exact text "true" turns on the password or hidden state; any other value, or
        // none, sets false.
        string password = node.getAttr(PASSWORD, "false");
        if (password.Equals("true"))
        descriptor.setPasswordState(true);
        else
        descriptor.setPasswordState(false);
        string hidden = node.getAttr(HIDDEN, "false");
        if (hidden.Equals("true"))
        descriptor.setHiddenState(true);
        else
        descriptor.setHiddenState(false);
        string defaultValue = node.getAttr(DEFAULT_VALUE, "");
        descriptor.setDefaultValue(defaultValue);
        // A later descriptor with the same name replaces the earlier one.
        _descriptors.put(name, descriptor);
      }
      Enumeration children = node.getChildren();
      while (children.hasMoreElements())
      {
        CATXMLNode child = (CATXMLNode)children.nextElement();
        getChildForNode(child);
      }
    }
    /// <summary>
    /// Creates an empty descriptor table so getDescriptor and getAllDescriptors work before
    /// anything is loaded.
    /// </summary>
    public SSOCredentialSetParser()
    {
      _currentCredential = null;
      _currentApplicationType = null;
      _descriptors = new Hashtable();
    }
  }

  public partial class SSOLogServlet : CATServlet
  {
    public SSOLogServlet()
    {
    }
  }

  public partial class SSOLogWriterImpl : ISSOLogContentWriter {
    public SSOLogWriterImpl()
    {
    }
    private static CATIMonitor mon = CATMonitorMgr.Get("SSOLogWriter");
    private File getFile()
    {
      return new File(getFilename());
    }
    private string getFilename()
    {
      // The file name is appended directly to the java.io.tmpdir value with no separator added.
      return java.lang.System.getProperty("java.io.tmpdir") + "SSOLog.trace";
    }
  }

    public partial class SSORepository : SSOIServerRepository
    {
        public SSORepository()
        {
            // Creates an empty table in the constructor; the public methods shown read their data
            // through loadCredentials instead.
            _credentialPerUser = new Hashtable();
        }
        private static CATIMonitor mon = CATMonitorMgr.Get("SSORepository");
        /// <summary>
        /// Set as a side effect of loadCredentials; the default-instance methods read it right
        /// after loading, so they must be called in that order.
        /// </summary>
        private SSOCredentialParser _currentParser;

        private Hashtable _credentialPerUser;
        
        /// <summary>
        /// Returns 0 without touching any state; save and rollback below do the same.
        /// </summary>
        public virtual int init(string iServerName)
        {
            return 0;
        }
        // -------------------------------------------------------------------
        
        // Public services
        
        // -------------------------------------------------------------------
        
        public virtual int save()
        {
            return 0;
        }
        
        public virtual int rollback()
        {
            return 0;
        }

        public virtual string getDefaultInstanceName(string iUser, string iApplicationName)
        {
            // The load result is ignored; the call matters only for refreshing _currentParser
            // before the lookup.
            this.loadCredentials("Server", iUser);
            return _currentParser.getDefaultInstanceNameForApplication(iUser,iApplicationName);
        }
        public virtual void setDefaultInstanceName(string iUser, string iApplicationName, string iInstanceName)
        {
            // Loads as SSO_ADMIN so the table holds every user and can be written back whole after
            // the default is changed.
            Hashtable ht = loadCredentials("Server", SSOCredentialParser.SSO_ADMIN);
            _currentParser.setDefaultInstanceNameForApplication(iUser,iApplicationName,iInstanceName);
            writeCredentials(ht);
        }
        
        public virtual SSOCredential[] getUserCredentials(string iUser, string iApplication, string iInstanceName)
        {
          
           if (mon.isTracing(CATIMonitor_Fields.M_kGeneralTrace))
              mon.traceText("Asking for Classic Credentials");
            // A null instance name is treated like an empty one, meaning use the default instance.
            if (iInstanceName == null)
            iInstanceName = "";
            Hashtable credentialPerName=null;
            bool useDefaultInstance= iInstanceName.Equals("");
  
            // Loaded for one user, the result is read as application to instance to
            // credential-name tables, one level below the SSO_ADMIN shape.
            Hashtable credentialPerApplication = loadCredentials("server", iUser);
            // If no default was recorded, iInstanceName becomes null and the method returns an
            // empty array.
            if (useDefaultInstance) iInstanceName=_currentParser.getDefaultInstanceNameForApplication(iUser,iApplication);
            
            if (iInstanceName != null )
            {
                if (credentialPerApplication != null)
                {
                    Hashtable credentialPerInstance = (Hashtable)credentialPerApplication.get(iApplication);
                    if (credentialPerInstance != null)
                    credentialPerName =(Hashtable)credentialPerInstance.get(iInstanceName);
                    else credentialPerName = new Hashtable();
                
                }
                else credentialPerName = new Hashtable();   
                
                // An unknown application, or an instance not stored under it, gives an empty array
                // rather than null.
                if (credentialPerName == null) return new SSOCredential[0];
                else
                {
                    int size = credentialPerName.size();
                    if(size < 1) return new SSOCredential[0];
                    SSOCredential[] result = new SSOCredential[size];
                    Enumeration credentialNames = credentialPerName.keys();
                    // Order follows key enumeration, so callers should not rely on credential
                    // order.
                    for (int i = 0; credentialNames.hasMoreElements() ; i++)
                    result[i] = (SSOCredential) credentialPerName.get(credentialNames.nextElement());
                        
                    return result;
                }
            }
            else
            return new SSOCredential[0];
        }
            
        public virtual int setUserCredentials(string iUser, string iApplication, string iInstanceName, SSOCredential[] iValues)
        {
            if (mon.isTracing(CATIMonitor_Fields.M_kGeneralTrace))
            {   
                // A null iValues means the instance is to be deleted; only the trace text differs
                // here.
                if (iValues != null)
                {
                    mon.traceText("Entering setAllCredentials(" + iApplication + "," + iInstanceName);
                    mon.traceText("where values = "); 
                    for (int j=0;j<iValues.Length;j++)
                      mon.traceText(iValues[j].ToString());
                }
                else
                    mon.traceText("Entering Repository to delete instance");
            }


            // Loaded as SSO_ADMIN, the top level is keyed by user; missing user, application and
            // instance levels are created on the way down.
            Hashtable credentialPerUser = loadCredentials("Server", SSOCredentialParser.SSO_ADMIN);
            if (credentialPerUser == null)
            {
                credentialPerUser = new Hashtable();
            }
            Hashtable credentialPerApplication = (Hashtable)credentialPerUser.get(iUser);
            if (credentialPerApplication == null)
            {
                   credentialPerApplication = new Hashtable();
                credentialPerUser.put(iUser, credentialPerApplication);
            }
            Hashtable credentialPerInstance= (Hashtable)credentialPerApplication.get(iApplication);
              if ( credentialPerInstance==null)
              {
                 credentialPerInstance=new Hashtable();
                 credentialPerApplication.put(iApplication,credentialPerInstance);
               }              

            Hashtable credentialPerName = (Hashtable)credentialPerInstance.get(iInstanceName);
            if (credentialPerName == null)
            {
                credentialPerName = new Hashtable();
                      credentialPerInstance.put(iInstanceName, credentialPerName);
            }
            
            // Credentials are merged by name: a same-named entry is replaced, and stored
            // credentials absent from iValues stay.
            if (iValues != null)
            {
                for(int i = 0 ; i < iValues.Length ; i ++)
                    credentialPerName.put(iValues[i].getCredentialName(), iValues[i]);
                }
              else
                  credentialPerInstance.remove(iInstanceName);
              
            // The whole user table is written back, so changes for all users are persisted
            // together.
            writeCredentials(credentialPerUser);
            return 0;        
        }
        public virtual string[] getUserApplicationInstances(string iUser, string iApplicationName)
        {
            if (mon.isTracing(CATIMonitor_Fields.M_kGeneralTrace))
                mon.traceText("Getting registered Instances for Application : " + iApplicationName);
            // Used as a set of instance names; values are placeholders.
            Hashtable instanceNames = new Hashtable();
            Hashtable credentialPerApplication = this.loadCredentials("Server", iUser);
            // When nothing is loaded for the user the result is an empty array; an unknown
            // application gives an empty array too.
            if (credentialPerApplication !=null )
            {
                Hashtable credentialPerInstance = (Hashtable)credentialPerApplication.get(iApplicationName);
                if(credentialPerInstance != null)
                {
                    Enumeration it = credentialPerInstance.keys();
                    while(it.hasMoreElements())
                        instanceNames.put(it.nextElement(), "");
                }
                int i=0;
                int j = instanceNames.size();
                string[] result = new string[j];
                Enumeration names = instanceNames.keys();
                while (names.hasMoreElements()){
                result[i] = (string)names.nextElement();
                if (mon.isTracing(CATIMonitor_Fields.M_kGeneralTrace))
                mon.traceText("" + result[i]);
                i++;}
                return result;
            }
            else
             return new string[0];   
        }
        private File getFile()
        {
            return new File(getFilename());
        }
        private string getFilename()
        {
            // Relative location of the repository file under the install path.
            String userRepository = File.separator + "resources" + File.separator + "credentials" + File.separator + "SSOServer.credentials";
            CATSession session = CATSession.getCurrentSession();
            string installPath = session.getEnv().getValue("CATInstallPath", "");
            // Only the first entry of CATInstallPath is used; when the variable is empty there is
            // no token and nextToken throws NoSuchElementException.
            StringTokenizer st = new StringTokenizer(installPath, File.pathSeparator);
            string aPath = st.nextToken();

            userRepository = aPath+userRepository ;
            return userRepository;
        }
        public virtual string[] getAllRegisteredApplication()
        {
            // The applications that credentials are stored for, of every user.
            Hashtable applications = new Hashtable();
            // Each value in the SSO_ADMIN table is a user's application table; application names
            // from all users are gathered, with duplicates merged by the Hashtable.
            Hashtable credentialPerUser = loadCredentials("Server", SSOCredentialParser.SSO_ADMIN);
            for (Enumeration users = (credentialPerUser == null ? new Hashtable() : credentialPerUser).elements(); users.hasMoreElements(); )
                for (Enumeration names = ((Hashtable)users.nextElement()).keys(); names.hasMoreElements(); )
                    applications.put(names.nextElement(), "");
            string[] result = new string[applications.size()];
            int i = 0;
            for (Enumeration names = applications.keys(); names.hasMoreElements(); )
                result[i++] = (string)names.nextElement();
            return result;
        }
        public virtual SSOCredentialDescriptor[] getApplicationDescriptors(string iApplicationName)
        {
            return new SSOCredentialDescriptor[0];
        }
        public virtual void unsetUserCredentials(string iUser, string iApplicationName, string iInstanceName)
        {
            // Passing null values makes setUserCredentials delete the instance.
            setUserCredentials(iUser, iApplicationName, iInstanceName, null);
        }
        public virtual int isAuthorised(string iUser, string iApplication)
        {
            // Returns 0 when the user has any entry for the application, 1 when not or when
            // nothing loaded.
            Hashtable credentialPerApplication = this.loadCredentials("", iUser);
            if (null != credentialPerApplication) {
                object application = credentialPerApplication.get(iApplication);
                return (null == application ? 1 : 0);
            } else {
                return 1;
            }
        }
        public virtual int check(string iUser, string iCredentialClient, string iInfo)
        {
            return 0;
        }
        public virtual int getApplicationInfo(string iUser, string iApplication, string iSystem, string infoName, java.lang.StringBuffer oValue, string iSecurityManagerCredential)
        {
            // A null instance name selects the user's default instance for the application.
            SSOCredential[] credentials = getUserCredentials(iUser, iApplication, null);
            for (int i = 0; i < credentials.Length; i++) {
                // Only the first credential with a matching name is appended; the return value is
                // 0 whether a match was found or not.
                if (credentials[i].getCredentialName().Equals(infoName)) {
                    oValue.append(credentials[i].getCredentialValue());
                    break;
                }
            }
            return 0;
        }
        public virtual string[] getAllSSOUsers()
        {
            // User names are the top-level keys of the SSO_ADMIN table, copied through a Vector
            // into the array.
            Hashtable credentialPerUser = loadCredentials("Server", SSOCredentialParser.SSO_ADMIN);
            if (credentialPerUser != null) {
                Enumeration users = credentialPerUser.keys();
                Vector allUsers = new Vector();
                while (users.hasMoreElements()) {
                    allUsers.addElement(users.nextElement());
                }
                string[] result = new string[allUsers.size()];
                for (int i=0;i<allUsers.size();i++) {
                    result[i] =(string) allUsers.elementAt(i);
                }
                return result;
            } else {
                // When nothing loads, the result holds one empty string rather than being empty.
                string[] result = new string[1];
                result[0] = "";
                return result; 
            }
        }
    }
}
