/*
 * Builds a replica's class models and instance data from SAX-style parse events. Schema documents
 * fill ClassDef and AttributeDef objects, and instance documents create Instance objects and
 * assign their attribute values. Each startDocument appends an Xml record to _xmls and pushes it
 * on _xmlstack. A schema pulled in through insertSchema therefore parses with its own namespace
 * table, context stack and token stack, while _importedGlobalNames stays shared by the whole
 * parser. startElement, characters and endElement dispatch on the top of the current record's
 * stackppr. Attribute types not yet known are queued and resolved when simple-type descriptors are
 * read or when the schema root closes.
 */
using System.ComponentModel;
using com.quavanex.catjsystem;
using com.quavanex.catjsystem.catjsyenv;
using com.quavanex.catjsystem.catjsymonitor;
using com.quavanex.catjsystem.catjsyxmlparser;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
using java.io;
using java.lang;
using java.util;
namespace com.quavanex.pprgenericws.pprreplica {
    
    
    /// <summary>
    /// Abstract base for a parser that is itself the replica being built. Subclasses supply the
    /// name, the model set and the schema location. Several paths cast this to Replica, so a
    /// subclass that is not a Replica fails with an invalid cast on those paths: the
    /// xsi:schemaLocation root handling, processXsdInclude and fillReplica.
    /// </summary>
    [JavaInterfaces("1;com/quavanex/catjsystem/catjsyxmlparser/ISaxParser;")]
    public abstract class ReplicaParser : com.quavanex.catjsystem.catjsyxmlparser.Schema, com.quavanex.catjsystem.catjsyxmlparser.ISaxParser {
        
        /// <summary>
        /// Namespace that prefixed attribute types in processAttribute must resolve to; any other
        /// prefix binding is rejected there. SOAP-style schemas also never follow an import or
        /// include in this namespace.
        /// </summary>
        [JavaFlags(28)]
        public const string DSATTRIBUTES = "http://pprschemas.com.quavanex/DSATTRIBUTE";
        
        /// <summary>
        /// Namespace an instance root may use when it names no schema through xsi:schemaLocation.
        /// It is also the only namespace addDeferTypeSetting accepts for a prefixed type name.
        /// SOAP-style schemas skip imports in it.
        /// </summary>
        [JavaFlags(28)]
        public const string NSPPRREPLICA = "http://pprschemas.com.quavanex/PPRREPLICA";
        
        /// <summary>
        /// SOAP encoding namespace. Case 33 of startElement resolves a restriction base's prefix to
        /// this URI to detect a SOAP array class, and SOAP-style schemas skip imports in it.
        /// </summary>
        [JavaFlags(28)]
        public const string NSSOAPENC = "http://schemas.xmlsoap.org/soap/encoding/";
        
        /// <summary>
        /// Namespace that the arrayType attribute must carry for case 6 of startElement to read it.
        /// SOAP-style schemas skip imports in it.
        /// </summary>
        [JavaFlags(28)]
        public const string NSWSDL = "http://schemas.xmlsoap.org/wsdl/";
        
        /// <summary>
        /// Monitor for this class; processXsdInclude checks isTracing(2) before writing its entry
        /// and exit traces.
        /// </summary>
        [JavaFlags(8)]
        public static CATIMonitor mon = CATMonitorInitializer.getMonitor(typeof(ReplicaParser));
        
        /// <summary>
        /// Directory list separated by File.pathSeparator that getAbsoluteFile searches in order.
        /// When it is null, getAbsoluteFile tries the CATInstallPath resource lookup instead.
        /// </summary>
        [JavaFlags(8)]
        public static string _schemaLocation;
        
        [JavaFlags(8)]
        public static bool bFastParser;
        
        [JavaFlags(8)]
        public static bool bXsdCache;
        
        [JavaFlags(8)]
        public static bool bValidateXml;
        
        /// <summary>
        /// Output slot of getAbsoluteFile. It is set to the bare .xsd name when that name was found
        /// under the install path's resources/xsd folder. startElement clears it before
        /// insertSchema and passes it to setRuntimeViewXsd afterwards, so the static carries the
        /// lookup result out of the nested parse.
        /// </summary>
        [JavaFlags(12)]
        public static string temporaryRuntimeViewXsd;
        
        /// <summary>
        /// Stack of documents currently being parsed. The top is the current document that every
        /// handler reads and writes. An enclosing document's record stays underneath while an
        /// included schema is parsed, and comes back when that schema's endDocument pops.
        /// </summary>
        [JavaFlags(0)]
        public ReplicaParser.XmlStack _xmlstack;
        
        /// <summary>
        /// Every document started by this parser, in start order; endDocument never removes one. A
        /// record's index is what getXmlIndex stores as a class's XsdNumber, and fillReplica
        /// renumbers classes against it.
        /// </summary>
        [JavaFlags(0)]
        public ReplicaParser.Xml[] _xmls;
        
        /// <summary>
        /// Maps a simple type's name (the text before the first tab) to its full descriptor string,
        /// such as "Len\tbase\tvalue". It is shared by all documents, so when a schema root closes,
        /// endElement can resolve queued attribute types against simple types defined in any schema
        /// parsed so far.
        /// </summary>
        [JavaFlags(0)]
        public Hashtable _importedGlobalNames;
        
        /// <summary>
        /// Context entry pushed on stackppr for each instance element. It collects raw values per
        /// attribute name while the element's children are parsed. endElement then validates those
        /// values and assigns them to the instance in one pass.
        /// </summary>
        [JavaFlags(33)]
        [InnerAttribute()]
        public class InstanceValues {
            
            /// <summary>
            /// Attribute name mapped to a Vector of raw values in document order: strings for plain
            /// values, or child Instance objects for compositions. One entry is added each time an
            /// attribute element closes.
            /// </summary>
            private Hashtable deferInstanceValues;
            
            private Instance instance;
            
            [EditorBrowsable(EditorBrowsableState.Never), JavaFlags(32770)]
            private ReplicaParser parser;
            
            public InstanceValues(ReplicaParser parser, Instance instance) {
                this.parser = parser;
                if ((parser == null)) {
                    ObjectImpl.getClass(parser);
                }
                this.deferInstanceValues = new Hashtable();
                this.instance = instance;
            }
            
            public virtual Instance getInstance() {
                return this.instance;
            }
            
            public virtual Hashtable getInstanceValues() {
                return this.deferInstanceValues;
            }
            
            [JavaFlags(4227073)]
            public override System.String ToString() {
                return ObjectImpl.jloToString(this);
            }
            
            [JavaFlags(4227077), JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
            public virtual object MemberwiseClone() {
                ObjectImpl.clone(this);
                return base.MemberwiseClone();
            }
        }
        
        /// <summary>
        /// Context entry pushed on stackppr for an attribute element inside an instance element.
        /// Text chunks from characters are concatenated into its value, or a composed child
        /// instance is stored as the value. On close, endElement appends that value to the
        /// enclosing InstanceValues.
        /// </summary>
        [JavaFlags(33)]
        [InnerAttribute()]
        public class AttributeValues {
            
            private string attributeName;
            
            private object attributeValue;
            
            [EditorBrowsable(EditorBrowsableState.Never), JavaFlags(32770)]
            private ReplicaParser parser;
            
            public AttributeValues(ReplicaParser parser, string attributeName) {
                this.parser = parser;
                if ((parser == null)) {
                    ObjectImpl.getClass(parser);
                }
                this.attributeName = attributeName;
            }
            
            public virtual string getAttributeName() {
                return this.attributeName;
            }
            
            /// <summary>
            /// Returns "" rather than null when no text or child was seen, so an empty attribute
            /// element still contributes one value: an empty string.
            /// </summary>
            public virtual object getAttributeValue() {
                return ((attributeValue != null) 
                            ? attributeValue
                            : "");
            }
            
            public virtual void setAttributeValue(object attributeValue) {
                this.attributeValue = attributeValue;
            }
            
            [JavaFlags(4227073)]
            public override System.String ToString() {
                return ObjectImpl.jloToString(this);
            }
            
            [JavaFlags(4227077), JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
            public virtual object MemberwiseClone() {
                ObjectImpl.clone(this);
                return base.MemberwiseClone();
            }
        }
        
        /// <summary>
        /// Per-document record. The id, file, version, date and provider survive term and are what
        /// writeObject saves. The other fields are working state that init creates and term
        /// discards.
        /// </summary>
        [InnerAttribute()]
        [JavaFlags(33)]
        public class Xml {
            
            private string id;
            
            private string file;
            
            private string version;
            
            private Date date;
            
            private string provider;
            
            private Hashtable namespaces;
            
            /// <summary>
            /// Context stack for this document. Its top tells startElement and processAttribute
            /// what a new element belongs to: the parser itself as the root, the model set, a
            /// class's AttributeDefList, an AttributeDef, a ClassDef, or the instance-side value
            /// holders.
            /// </summary>
            private ReplicaParser.LightStack stackppr;
            
            /// <summary>
            /// Integer schema tokens of the open schema elements. getSchemaToken uses the top as
            /// the parent to validate a child, and characters uses it to route appinfo text. It is
            /// empty again when the schema root closes.
            /// </summary>
            private ReplicaParser.LightStack stackinst;
            
            private bool bSchema;
            
            private bool bAppinfo;
            
            /// <summary>
            /// Short type name mapped to a Vector of AttributeDef objects still waiting for their
            /// real type. resolveDeferTypeSetting fills and removes entries, and any entry left
            /// when the schema root closes stops the parse.
            /// </summary>
            private Hashtable deferAttributeType;
            
            /// <summary>
            /// Descriptor of the simple type currently being read: its name, then a tab and the
            /// base, then optionally a tab and a value. Each change is also registered in the
            /// parser's _importedGlobalNames.
            /// </summary>
            private string globalName;
            
            /// <summary>
            /// Blocks of {Instance, attribute name, Vector of id strings} for shared relationships.
            /// They are resolved only when the instance root closes, because a referenced instance
            /// may appear later in the document.
            /// </summary>
            private Vector deferInstancePointers;
            
            /// <summary>
            /// Class name mapped to the ClassDef created for it. Later complex-type elements look a
            /// class up here by name to set its abstract flag and attach its attributes.
            /// </summary>
            private Hashtable tabclass;
            
            /// <summary>
            /// Instance-document id attribute values mapped to the Instance created for them. It is
            /// created lazily on the first id, used to resolve shared relationship pointers, and
            /// set back to null at the end of the root element.
            /// </summary>
            private Hashtable pointedInstances;
            
            private bool bSoap;
            
            [EditorBrowsable(EditorBrowsableState.Never), JavaFlags(32770)]
            private ReplicaParser parser;
            
            /// <summary>
            /// Called by startDocument right after the record is created, before it is pushed.
            /// pointedInstances is not set here; it is created on demand by the instance handlers.
            /// </summary>
            public virtual void init() {
                this.namespaces = new Hashtable();
                this.stackppr = new ReplicaParser.LightStack();
                this.stackinst = new ReplicaParser.LightStack();
                this.bSchema = false;
                this.bAppinfo = false;
                this.deferAttributeType = new Hashtable();
                this.globalName = null;
                this.deferInstancePointers = new Vector();
                this.tabclass = new Hashtable();
            }
            
            /// <summary>
            /// Drops the working state when the document ends, keeping only the identifying fields
            /// that writeObject and the file-name checks use. After term, any handler that reached
            /// this record's stacks would see null.
            /// </summary>
            public virtual void term() {
                this.namespaces = null;
                this.stackppr = null;
                this.stackinst = null;
                this.bSchema = false;
                this.bAppinfo = false;
                this.deferAttributeType = null;
                this.globalName = null;
                this.deferInstancePointers = null;
                this.tabclass = null;
            }
            
            public virtual string getId() {
                return this.id;
            }
            
            /// <summary>
            /// A null id is ignored and leaves both fields unchanged. A non-null id also derives
            /// the file name, for example "Parts" gives "Parts.xsd", and overwrites any file set
            /// earlier. For this reason readObject and processXsdInclude call setFile after setId
            /// whenever the stored or real location differs.
            /// </summary>
            public virtual void setId(string id) {
                if ((id != null)) {
                    this.id = id;
                    this.file = new StringBuffer().append(id).append(".xsd").ToString();
                }
            }
            
            public virtual string getFile() {
                return this.file;
            }
            
            public virtual void setFile(string file) {
                this.file = file;
            }
            
            public virtual string getVersion() {
                return this.version;
            }
            
            public virtual void setVersion(string version) {
                this.version = version;
            }
            
            public virtual Hashtable getNamespaces() {
                return this.namespaces;
            }
            
            public virtual ReplicaParser.LightStack getStackppr() {
                return this.stackppr;
            }
            
            public virtual ReplicaParser.LightStack getStackinst() {
                return this.stackinst;
            }
            
            public virtual bool isSchema() {
                return this.bSchema;
            }
            
            public virtual void setSchema(bool bSchema) {
                this.bSchema = bSchema;
            }
            
            public virtual bool isAppInfo() {
                return this.bAppinfo;
            }
            
            public virtual void setAppInfo(bool bAppinfo) {
                this.bAppinfo = bAppinfo;
            }
            
            public virtual void setDate(Date date) {
                this.date = date;
            }
            
            public virtual Date getDate() {
                return this.date;
            }
            
            public virtual void setProvider(string provider) {
                this.provider = provider;
            }
            
            public virtual string getProvider() {
                return this.provider;
            }
            
            /// <summary>
            /// The key registered in _importedGlobalNames is the text before the first tab. For
            /// example, "Len\txs:int\t40" is stored under "Len", and a later descriptor with the
            /// same name replaces the earlier one. Passing null only clears the field and leaves
            /// the shared table alone.
            /// </summary>
            public virtual void setGlobalName(string globalName) {
                this.globalName = globalName;
                if ((globalName != null)) {
                    int i;
                    i = globalName.IndexOf('\t');
                    string s;
                    s = globalName;
                    if ((i >= 0)) {
                        s = s.Substring(0, i);
                    }
                    this.parser._importedGlobalNames.put(s, globalName);
                }
            }
            
            public virtual string getGlobalName() {
                return this.globalName;
            }
            
            public virtual Hashtable getDeferAttributeType() {
                return this.deferAttributeType;
            }
            
            public virtual Vector getDeferInstancePointers() {
                return this.deferInstancePointers;
            }
            
            public virtual Hashtable getTabClass() {
                return this.tabclass;
            }
            
            public virtual Hashtable getPointedInstances() {
                return this.pointedInstances;
            }
            
            public virtual void setPointedInstances(Hashtable pointedInstances) {
                this.pointedInstances = pointedInstances;
            }
            
            /// <summary>
            /// Equality rests only on the file name. Two records with null files are equal; a null
            /// file never equals a non-null one, whichever side is null.
            /// </summary>
            public virtual bool isEqual(object obj) {
                if ((obj == this)) {
                    return true;
                }
                else {
                    if (((obj == null) 
                                || !(obj is Xml))) {
                        return false;
                    }
                }
                ReplicaParser.Xml other;
                other = ((ReplicaParser.Xml)(obj));
                if (((this.file == null) 
                            && (other.file != null))) {
                    return false;
                }
                if (((this.file != null) 
                            && !this.file.Equals(other.file))) {
                    return false;
                }
                return true;
            }
            
            /// <summary>
            /// Marks the record as a SOAP-style schema. startElement calls this when the schema
            /// root carries no id, and many branches then read class and attribute structure from
            /// element types instead of from fixed-value attributes.
            /// </summary>
            public virtual void setSoapXsd() {
                this.bSoap = true;
            }
            
            public virtual bool isSoapXsd() {
                return this.bSoap;
            }
            
            public Xml(ReplicaParser parser) {
                this.parser = parser;
                if ((parser == null)) {
                    ObjectImpl.getClass(parser);
                }
            }
            
            [JavaFlags(4227073)]
            public override System.String ToString() {
                return ObjectImpl.jloToString(this);
            }
            
            [JavaFlags(4227077), JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
            public virtual object MemberwiseClone() {
                ObjectImpl.clone(this);
                return base.MemberwiseClone();
            }
        }
        
        /// <summary>
        /// LightStack of Xml records; getCurrentXml is the single accessor every handler uses to
        /// reach the current document. Calling it with no document started indexes at -1 and
        /// throws.
        /// </summary>
        [InnerAttribute()]
        [JavaFlags(33)]
        public class XmlStack : ReplicaParser.LightStack {
            
            [EditorBrowsable(EditorBrowsableState.Never), JavaFlags(32770)]
            private ReplicaParser parser;
            
            public virtual ReplicaParser.Xml getCurrentXml() {
                return ((ReplicaParser.Xml)(base.peek()));
            }
            
            public XmlStack(ReplicaParser parser) {
                this.parser = parser;
                if ((parser == null)) {
                    ObjectImpl.getClass(parser);
                }
            }
        }
        
        /// <summary>
        /// Pairs a timestamp with a replica stored as signed bytes.
        /// </summary>
        [InnerAttribute()]
        [JavaFlags(33)]
        public class CacheXsd {
            
            public long _timestamp;
            
            public sbyte[] _binReplica;
            
            [EditorBrowsable(EditorBrowsableState.Never), JavaFlags(32770)]
            private ReplicaParser parser;
            
            public CacheXsd(ReplicaParser parser, long timestamp, sbyte[] binReplica) {
                this.parser = parser;
                if ((parser == null)) {
                    ObjectImpl.getClass(parser);
                }
                this._timestamp = timestamp;
                this._binReplica = binReplica;
            }
            
            [JavaFlags(4227073)]
            public override System.String ToString() {
                return ObjectImpl.jloToString(this);
            }
            
            [JavaFlags(4227077), JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
            public virtual object MemberwiseClone() {
                ObjectImpl.clone(this);
                return base.MemberwiseClone();
            }
        }
        
        /// <summary>
        /// Array-backed stack without bounds checks. _cursor holds the index of the top element,
        /// and -1 means empty. Capacity starts at 10 and doubles whenever a push would overflow.
        /// </summary>
        [JavaFlags(40)]
        public class LightStack {
            
            private int _cursor;
            
            private object[] _elts;
    
            [JavaFlags(0)]
            public LightStack() {
                this._cursor = -1;
                this._elts = new object[10];
            }
            
            /// <summary>
            /// No empty check: on an empty stack this reads index -1 and throws
            /// IndexOutOfRangeException.
            /// </summary>
            public virtual object peek() {
                return this._elts[this._cursor];
            }

            /// <summary>
            /// The vacated slot is set to null so the stack does not keep a reference to the popped
            /// object. Popping an empty stack throws like peek.
            /// </summary>
            public virtual object pop() {
                object old;
                old = this._elts[this._cursor];
                this._elts[this._cursor--] = null;
                return old;
            }
            
            /// <summary>
            /// Grows before storing. With capacity 10 and _cursor at 9, the array is copied into
            /// one of length 20, and the new element goes to index 10.
            /// </summary>
            public virtual void push(object o) {
                if ((this._cursor >= (this._elts.Length - 1))) {
                    object[] old;
                    old = this._elts;
                    this._elts = new object[(old.Length * 2)];
                    old.CopyTo(this._elts, 0);
                }
                this._elts[++this._cursor] = o;
            }
            
            public virtual bool isEmpty() {
                return (this._cursor == -1);
            }
            
            public virtual int size() {
                return (this._cursor + 1);
            }
            
            /// <summary>
            /// Index 0 is the bottom. The index is not checked against _cursor, so slots above the
            /// top read as null. endElement and startElement use size()-2 to read the entry just
            /// under the top.
            /// </summary>
            public virtual object elementAt(int i) {
                return this._elts[i];
            }
            
            [JavaFlags(4227073)]
            public override string ToString() {
                return ObjectImpl.jloToString(this);
            }
            
            [JavaFlags(4227077), JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
            public virtual object MemberwiseClone() {
                ObjectImpl.clone(this);
                return base.MemberwiseClone();
            }
        }
        
        private static Hashtable _cacheXsd;

        public abstract string getName();

        public abstract void setName(string name);

        public abstract ModelSet getModels();

        public abstract override string getSchemaLocation();

        [JavaThrownExceptions("1;com/quavanex/catjsystem/catjsyxmlparser/ParserException;")]
        public override void startDocument() {
            ReplicaParser.Xml xml;
            xml = new ReplicaParser.Xml(this);
            ReplicaParser.Xml[] oldXmls;
            oldXmls = this._xmls;
            this._xmls = new ReplicaParser.Xml[(oldXmls.Length + 1)];
            if ((oldXmls.Length > 0)) {
                System.Array.Copy(oldXmls, 0, this._xmls, 0, oldXmls.Length);
            }
            this._xmls[oldXmls.Length] = xml;
            xml.init();
            this._xmlstack.push(xml);
        }
        
        [JavaThrownExceptions("1;com/quavanex/catjsystem/catjsyxmlparser/ParserException;")]
        public override void endDocument() {
            ReplicaParser.Xml xml;
            xml = this._xmlstack.getCurrentXml();
            xml.term();
            this._xmlstack.pop();
        }
        
        [JavaThrownExceptions("1;com/quavanex/catjsystem/catjsyxmlparser/ParserException;")]
        public override void startPrefixMapping(string prefix, string uri) {
            this._xmlstack.getCurrentXml().getNamespaces().put(prefix, uri);
        }
        
        [JavaThrownExceptions("1;com/quavanex/catjsystem/catjsyxmlparser/ParserException;")]
        public override void endPrefixMapping(string prefix) {
            this._xmlstack.getCurrentXml().getNamespaces().remove(prefix);
        }
        
        /// <summary>
        /// Handles one element start in two modes. In schema mode, the element's token and the top
        /// of stackppr choose how the model is extended, and the token is pushed on stackinst.
        /// Otherwise the element is either a schema root that enters schema mode, or part of an
        /// instance document, where stackppr goes through replica, InstanceValues and
        /// AttributeValues levels.
        /// </summary>
        [JavaThrownExceptions("1;com/quavanex/catjsystem/catjsyxmlparser/ParserException;")]
        public override void startElement(string uri, string localName, string qName, ParserAttributes attributes) {
            ReplicaParser cr;
            cr = this;
            Xml xml;
            xml = this._xmlstack.getCurrentXml();
            LightStack ppr;
            ppr = xml.getStackppr();
            if (xml.isSchema()) {
                // Outside appinfo, every element inside a schema must be in the XML Schema
                // namespace; inside appinfo, any namespace is allowed.
                if ((!xml.isAppInfo() 
                            && !uri.Equals("http://www.w3.org/2001/XMLSchema"))) {
                    throw new ParserException("expected xsd tag");
                }
                int token;
                // getSchemaToken throws unless the element is allowed under the token on top of
                // stackinst, so structural errors stop the parse before any branch below runs.
                token = cr.getSchemaToken(localName);
                object currppr_element;
                currppr_element = ppr.peek();
                switch (token) {
                    case 0:
                    case 1:
                    case 2:
                    {
                        break;
                    }
                    case 3:
                    {
                        if ((currppr_element is AttributeDef)) {
                            AttributeDef att;
                            att = ((AttributeDef)(currppr_element));
                            att.setAttributeType(AttributeType.Relationship);
                            att.setAggregationType(AggregationType.Composition);
                        }
                        else {
                            throw new ParserException("invalid element");
                        }
                        break;
                    }
                    case 4:
                    {
                        break;
                    }
                    case 5:
                    {
                        // While this flag is set, characters routes text to provider, version or
                        // date, and unknown element names are accepted as token 0. endElement
                        // clears it when an element named "appinfo" closes.
                        xml.setAppInfo(true);
                        break;
                    }
                    case 6:
                    {
                        // SOAP-style schemas read the relationship from the first arrayType
                        // attribute in the NSWSDL namespace. For example, "soapenc:base64[]" loses
                        // the "[]" and becomes "base64Binary", which has no colon, so it is mapped
                        // as "xs:base64Binary". "tns:Part[]" keeps its colon and becomes a
                        // composition targeting "Part". The break ends the scan after the first
                        // match.
                        if ((xml.isSoapXsd() 
                                    && (currppr_element is AttributeDef))) {
                            AttributeDef att2;
                            att2 = ((AttributeDef)(currppr_element));
                            for (int iAttr = 0; (iAttr < attributes.getLength());iAttr++) {
                                if ((attributes.getLocalName(iAttr).Equals("arrayType") 
                                            && attributes.getURI(iAttr).Equals(NSWSDL))) {
                                    string arrayType;
                                    arrayType = attributes.getValue(iAttr);
                                    if (arrayType.EndsWith("[]")) {
                                        arrayType = arrayType.Substring(0, (arrayType.Length - 2));
                                    }
                                    if (arrayType.Equals("soapenc:base64")) {
                                        arrayType = "base64Binary";
                                    }
                                    if ((arrayType.IndexOf(':') == -1)) {
                                        att2.setAttributeType(AttributeType.getAttributeTypeFromXsd(new StringBuffer().append("xs:").append(arrayType).ToString()));
                                    }
                                    else {
                                        att2.setAttributeType(AttributeType.Relationship);
                                        att2.setAggregationType(AggregationType.Composition);
                                        att2.setTargetNames(new string[] {
                                                    arrayType.Substring((arrayType.IndexOf(':') + 1))});
                                    }
                                    break;
                                }
                            }
                        }
                        else {
                            // Other schemas describe class and attribute properties through
                            // attribute declarations; processAttribute applies each one using the
                            // decoded name, type, use and fixed values.
                            cr.processAttribute(cr.getXmlAttributeValue("name", attributes), cr.getXmlAttributeValue("type", attributes), cr.getXmlAttributeValue("use", attributes), cr.getXmlAttributeValue("fixed", attributes));
                        }
                        break;
                    }
                    case 7:
                    case 8:
                    case 9:
                    {
                        break;
                    }
                    case 10:
                    {
                        // In SOAP-style schemas each such element is a class. The model set is
                        // pushed once, on top of the root, and each class's attribute list is
                        // pushed above it. The class is tagged with this document's index in _xmls
                        // and recorded in tabclass, and endElement later turns the list into a
                        // Model.
                        if (xml.isSoapXsd()) {
                            if ((currppr_element == this)) {
                                ppr.push(this.getModels());
                            }
                            string name;
                            name = cr.getXmlAttributeValue("name", attributes);
                            ClassDef soapNewClass;
                            soapNewClass = new ClassDef(name);
                            soapNewClass.setXsdNumber(cr.getXmlIndex());
                            xml.getTabClass().put(name, soapNewClass);
                            ppr.push(soapNewClass.getAttributes());
                        }
                        else {
                            // In other schemas, this element is read only directly under the root.
                            // A name already in tabclass is a class created earlier under the
                            // model set; its abstract flag is set from a case-insensitive "true",
                            // and its attribute list becomes the context. Any other name starts a
                            // simple-type descriptor instead, with no push.
                            if ((currppr_element == this)) {
                                string name2;
                                name2 = cr.getXmlAttributeValue("name", attributes);
                                ClassDef current;
                                current = (ClassDef)xml.getTabClass().get(name2);
                                if ((current != null)) {
                                    string abstractClass;
                                    abstractClass = cr.getXmlAttributeValue("abstract", attributes);
                                    if ((abstractClass != null)) {
                                        current.setAbstract(abstractClass.Equals("true", System.StringComparison.OrdinalIgnoreCase));
                                    }
                                    ppr.push(current.getAttributes());
                                }
                                else {
                                    xml.setGlobalName(name2);
                                }
                            }
                        }
                        break;
                    }
                    case 11:
                    {
                        break;
                    }
                    case 12:
                    {
                        string name3;
                        name3 = cr.getXmlAttributeValue("name", attributes);
                        // A root-level element must carry the schema's id as its name, and opens
                        // the model set as the context for the class elements nested in it.
                        if ((currppr_element == this)) {
                            if (((name3 == null) 
                                        || !name3.Equals(xml.getId()))) {
                                throw new ParserException(new StringBuffer().append("invalid element name ").append(name3).ToString());
                            }
                            ppr.push(this.getModels());
                        }
                        else {
                            // Under the model set, each element defines a class. The new ClassDef
                            // is numbered with this document's index and recorded in tabclass, and
                            // its attribute list becomes the context for the class's attributes.
                            if ((currppr_element == this.getModels())) {
                                ClassDef classNewClass;
                                classNewClass = new ClassDef(name3);
                                classNewClass.setXsdNumber(cr.getXmlIndex());
                                xml.getTabClass().put(name3, classNewClass);
                                ppr.push(classNewClass.getAttributes());
                            }
                            else {
                                if ((currppr_element is AttributeDefList)) {
                                    // SOAP-style attribute: the type defaults to "string", and
                                    // "soapenc:base64" becomes "base64Binary". minOccurs must be
                                    // exactly "1" for mandatory, and maxOccurs exactly "unbounded"
                                    // for multivalued.
                                    if (xml.isSoapXsd()) {
                                        string soapType;
                                        soapType = cr.getXmlAttributeValue("type", attributes);
                                        if ((soapType == null)) {
                                            soapType = "string";
                                        }
                                        if (soapType.Equals("soapenc:base64")) {
                                            soapType = "base64Binary";
                                        }
                                        AttributeType soapAttributeType;
                                        soapAttributeType = AttributeType.getAttributeTypeFromXsd(new StringBuffer().append("xs:").append(soapType).ToString());
                                        AttributeDef soapNewAtt;
                                        if ((soapAttributeType != null)) {
                                            soapNewAtt = new AttributeDef(name3, soapAttributeType);
                                            soapNewAtt.setMandatory("1".Equals(cr.getXmlAttributeValue("minOccurs", attributes)));
                                            soapNewAtt.setMultiValuation("unbounded".Equals(cr.getXmlAttributeValue("maxOccurs", attributes)));
                                        }
                                        else {
                                            soapNewAtt = new AttributeDef(name3, AttributeType.Relationship);
                                            soapNewAtt.setAggregationType(AggregationType.Composition);
                                            if (soapType.EndsWith("[]")) {
                                                soapType = soapType.Substring(0, (soapType.Length - 2));
                                            }
                                            if ((soapType.IndexOf(':') != -1)) {
                                                soapType = soapType.Substring((soapType.IndexOf(':') + 1));
                                            }
                                            soapNewAtt.setTargetNames(new string[] {
                                                        soapType});
                                        }
                                        ((AttributeDefList)currppr_element).add(soapNewAtt);
                                        ppr.push(soapNewAtt);
                                    }
                                    else {
                                        AttributeDefList atts;
                                        atts = (AttributeDefList)currppr_element;
                                        string classname;
                                        classname = atts.getClassDef().getClassName();
                                        // An element named after the class plus "Meta" (for a
                                        // class "Part", "PartMeta") pushes the ClassDef itself.
                                        // Attribute declarations nested in it then go to
                                        // processAttribute's class branch rather than creating a
                                        // member attribute.
                                        if (name3.Equals(new StringBuffer().append(classname).append("Meta").ToString())) {
                                            ppr.push(atts.getClassDef());
                                        }
                                        else {
                                            string type;
                                            type = cr.getXmlAttributeValue("type", attributes);
                                            // A missing type means "xs:string". An unmapped type
                                            // still creates the attribute, with String as a
                                            // placeholder, and queues it under its type name so
                                            // that resolveDeferTypeSetting can replace the type
                                            // later. If the type is never resolved, the schema
                                            // root fails on close.
                                            if ((type == null)) {
                                                type = "xs:string";
                                            }
                                            AttributeType attributeType;
                                            attributeType = AttributeType.getAttributeTypeFromXsd(type);
                                            AttributeDef newAtt;
                                            newAtt = new AttributeDef(name3, ((attributeType != null) 
                                                            ? attributeType
                                                            : AttributeType.String));
                                            atts.add(newAtt);
                                            if ((attributeType == null)) {
                                                cr.addDeferTypeSetting(type, newAtt);
                                            }
                                            newAtt.setMandatory("1".Equals(cr.getXmlAttributeValue("minOccurs", attributes)));
                                            newAtt.setMultiValuation("unbounded".Equals(cr.getXmlAttributeValue("maxOccurs", attributes)));
                                            ppr.push(newAtt);
                                        }
                                    }
                                }
                                else {
                                    // An element nested under an attribute turns that attribute
                                    // into a composition. The "ignored" marker keeps stackppr
                                    // balanced with the pop when this element closes, and nested
                                    // elements that test for a specific context do not match it.
                                    if ((currppr_element is AttributeDef)) {
                                        AttributeDef att;
                                        att = ((AttributeDef)(currppr_element));
                                        att.setAttributeType(AttributeType.Relationship);
                                        att.setAggregationType(AggregationType.Composition);
                                        ppr.push("ignored");
                                    }
                                    else {
                                        throw new ParserException("invalid element");
                                    }
                                }
                            }
                        }
                        break;
                    }
                    case 13:
                    {
                        break;
                    }
                    case 14:
                    {
                        // The base attribute sets a class's superclass when the context is a
                        // class's attribute list. When the context is an attribute, it sets that
                        // attribute's type: a Relationship base becomes a shared aggregation, and
                        // an unmapped base is queued for later resolution.
                        string base_;
                        base_ = cr.getXmlAttributeValue("base", attributes);
                        if ((currppr_element is AttributeDefList)) {
                            AttributeDefList atts2;
                            atts2 = (AttributeDefList)currppr_element;
                            ClassDef classDef;
                            classDef = atts2.getClassDef();
                            classDef.setSuperName(base_);
                        }
                        else {
                            if ((currppr_element is AttributeDef)) {
                                AttributeDef att;
                                att = (AttributeDef)currppr_element;
                                AttributeType type;
                                type = AttributeType.getAttributeTypeFromXsd(base_);
                                if ((type != null)) {
                                    att.setAttributeType(type);
                                    if (type == AttributeType.Relationship) {
                                        att.setAggregationType(AggregationType.Shared);
                                    }
                                }
                                else {
                                    cr.addDeferTypeSetting(base_, att);
                                }
                            }
                        }
                        break;
                    }
                    case 15:
                    case 16:
                    case 17:
                    case 18:
                    {
                        // Only SOAP-style schemas follow these elements, and only when both
                        // namespace and schemaLocation are present. The four namespaces the parser
                        // handles itself are skipped, and processXsdInclude does not parse a file
                        // twice.
                        if (xml.isSoapXsd()) {
                            string namespace_;
                            namespace_ = cr.getXmlAttributeValue("namespace", attributes);
                            string schemaLocation;
                            schemaLocation = cr.getXmlAttributeValue("schemaLocation", attributes);
                            if (((namespace_ != null) 
                                        && (schemaLocation != null))) {
                                if (namespace_.Equals(DSATTRIBUTES)) {
                                    break;
                                }
                                if (namespace_.Equals(NSPPRREPLICA)) {
                                    break;
                                }
                                if (namespace_.Equals(NSSOAPENC)) {
                                    break;
                                }
                                if (namespace_.Equals(NSWSDL)) {
                                    break;
                                }
                                this.processXsdInclude(schemaLocation);
                            }
                        }
                        break;
                    }
                    case 19:
                    {
                        // The schemaLocation is followed in every schema style; processXsdInclude
                        // skips locations already recorded in _xmls.
                        string location;
                        location = cr.getXmlAttributeValue("schemaLocation", attributes);
                        this.processXsdInclude(location);
                        break;
                    }
                    case 20:
                    case 21:
                    case 22:
                    case 23:
                    case 24:
                    case 25:
                    {
                        break;
                    }
                    case 26:
                    {
                        // Inside a simple type at root level, the element's value is appended to
                        // the descriptor, and the attributes waiting for that type are resolved at
                        // once. For example, "Len\txs:int" with value "40" becomes
                        // "Len\txs:int\t40", and if "xs:int" maps to a type, queued "Len"
                        // attributes get it together with length 40.
                        string name4;
                        name4 = xml.getGlobalName();
                        if (((currppr_element == this) 
                                    && (name4 != null))) {
                            name4 = new StringBuffer().append(name4).append("\t").append(cr.getXmlAttributeValue("value", attributes)).ToString();
                            cr.resolveDeferTypeSetting(name4);
                            xml.setGlobalName(name4);
                        }
                        break;
                    }
                    case 27:
                    case 28:
                    case 29:
                    case 30:
                    case 31:
                    case 32:
                    {
                        break;
                    }
                    case 33:
                    {
                        // In SOAP-style schemas, a restriction whose prefixed base resolves to
                        // NSSOAPENC with local name "Array" gives the class a multivalued String
                        // attribute named "item". That attribute is pushed, and endElement pops it
                        // before closing the class.
                        if (xml.isSoapXsd()) {
                            string qualifiedBase;
                            qualifiedBase = cr.getXmlAttributeValue("base", attributes);
                            if ((qualifiedBase != null)) {
                                int i;
                                i = qualifiedBase.IndexOf(':');
                                if ((i != -1)) {
                                    string prefix;
                                    prefix = qualifiedBase.Substring(0, i);
                                    string baseLocalName;
                                    baseLocalName = qualifiedBase.Substring((i + 1));
                                    string uri2;
                                    uri2 = (string)this._xmlstack.getCurrentXml().getNamespaces().get(prefix);
                                    if ((uri2.Equals(NSSOAPENC) 
                                                && baseLocalName.Equals("Array"))) {
                                        AttributeDefList atts;
                                        atts = (AttributeDefList)currppr_element;
                                        AttributeDef newAtt;
                                        newAtt = new AttributeDef("item", AttributeType.String);
                                        newAtt.setMultiValuation(true);
                                        atts.add(newAtt);
                                        ppr.push(newAtt);
                                    }
                                }
                            }
                        }
                        else {
                            // In other schemas, at root level, the base is appended to the
                            // simple-type descriptor, so "Len" becomes "Len\txs:string" when the
                            // base is "xs:string".
                            if ((currppr_element == this)) {
                                string name5;
                                name5 = xml.getGlobalName();
                                if ((name5 != null)) {
                                    name5 = new StringBuffer().append(name5).append("\t").append(cr.getXmlAttributeValue("base", attributes)).ToString();
                                    xml.setGlobalName(name5);
                                }
                            }
                        }
                        break;
                    }
                    case 35:
                    case 36:
                    case 37:
                    {
                        break;
                    }
                    case 38:
                    {
                        // At root level this element starts a new simple-type descriptor holding
                        // only its name; later elements append the base and a value.
                        if ((currppr_element == this)) {
                            string name6;
                            name6 = cr.getXmlAttributeValue("name", attributes);
                            xml.setGlobalName(name6);
                        }
                        break;
                    }
                    case 39:
                    {
                        break;
                    }
                    case 40:
                    {
                        break;
                    }
                    case 41:
                    {
                        break;
                    }
                    case 42:
                    {
                        break;
                    }
                }
                // Every accepted schema element pushes its token, and endElement pops exactly one.
                // When the stack empties, the schema root has closed.
                xml.getStackinst().push(new Integer(token));
            }
            else {
                // Outside schema mode, an XML Schema namespace element is accepted only if its
                // name is SCHEMAWORDS[34]. It switches the document to schema mode and seeds
                // stackinst with 34, the parent token that its direct children are checked
                // against.
                if (uri.Equals("http://www.w3.org/2001/XMLSchema")) {
                    if (localName.Equals(Schema.SCHEMAWORDS[34])) {
                        xml.setSchema(true);
                        xml.getStackinst().push(new Integer(34));
                        string xsdid;
                        xsdid = cr.getXmlAttributeValue("id", attributes);
                        xml.setId(xsdid);
                        // A schema without an id is handled as SOAP style for the rest of this
                        // document.
                        if ((xsdid == null)) {
                            xml.setSoapXsd();
                        }
                        // With an empty context stack, the parser becomes the root context. Only
                        // when this is the first document and the replica still has the default
                        // name "NewReplica" does the schema id supply the name.
                        if (ppr.isEmpty()) {
                            ppr.push(this);
                            if ((this._xmls.Length == 1 
                                        && this.getName().Equals("NewReplica"))) {
                                this.setName(Util.decodeName(xsdid));
                            }
                        }
                        else {
                            // When the document already has context on its stack, the schema must
                            // carry the replica's current name as its id.
                            if (((xsdid == null) 
                                        || !xsdid.Equals(this.getName()))) {
                                throw new ParserException(new StringBuffer().append("invalid schema id ").append(xsdid).ToString());
                            }
                        }
                    }
                    else {
                        throw new ParserException(new StringBuffer().append("unknown tag ").append(localName).ToString());
                    }
                }
                else {
                    if (ppr.isEmpty()) {
                        // Once models exist, any root tag is accepted as the replica root. Without
                        // models, a tag with no namespace and no attributes names the replica
                        // directly, and one with no namespace but with attributes is rejected.
                        if ((this.getModels().getCount() != 0)) {
                            ppr.push(this);
                        }
                        else {
                            if (((uri.Length == 0) 
                                        && (attributes.getLength() == 0))) {
                                this.setName(Util.decodeName(localName));
                                ppr.push(this);
                            }
                            else {
                                if ((uri.Length == 0)) {
                                    throw new ParserException(new StringBuffer().append("invalid tag ").append(localName).ToString());
                                }
                                string schema;
                                schema = null;
                                string schemaLocation2;
                                // xsi:schemaLocation holds namespace and location tokens separated
                                // by whitespace; the token after the first one equal to the root's
                                // namespace is taken as the schema to load.
                                schemaLocation2 = cr.getXmlAttributeValue("xsi:schemaLocation", attributes);
                                if ((schemaLocation2 != null)) {
                                    StringTokenizer tokenizer;
                                    tokenizer = new StringTokenizer(schemaLocation2);
                                    while (tokenizer.hasMoreTokens()) {
                                        if (tokenizer.nextToken().Equals(uri)) {
                                            schema = tokenizer.nextToken();
                                            break;
                                        }
                                    }
                                }
                                if ((schema != null)) {
                                    // Cleared before the nested parse, so setRuntimeViewXsd
                                    // receives only a name that getAbsoluteFile found during this
                                    // insert, or null otherwise.
                                    temporaryRuntimeViewXsd = null;
                                    if ((this.insertSchema(getAbsoluteFile(schema).getPath(), (Replica)this) == false)) {
                                        throw new ParserException(new StringBuffer().append("invalid schema file ").append(schema).ToString());
                                    }
                                    ((Replica)(this)).setRuntimeViewXsd(temporaryRuntimeViewXsd);
                                    // Clears the file name of the record at index 1, which is the
                                    // schema record this insert just appended when the instance
                                    // document is the first record. With no file name, that record
                                    // never matches in processXsdInclude or holdsXmlOf.
                                    this._xmls[1].setFile(null);
                                    this.setName(Util.decodeName(localName));
                                    ppr.push(this);
                                }
                                else {
                                    // Without a schema reference, only the NSPPRREPLICA namespace
                                    // is accepted, and the tag names the replica.
                                    if (uri.Equals(NSPPRREPLICA)) {
                                        this.setName(Util.decodeName(localName));
                                        ppr.push(this);
                                    }
                                    else {
                                        throw new ParserException(new StringBuffer().append("invalid tag ").append(localName).ToString());
                                    }
                                }
                            }
                        }
                    }
                    else {
                        object parent;
                        parent = ppr.peek();
                        // A child of the root is a top-level instance of the model named by the
                        // decoded tag.
                        if ((parent is Replica)) {
                            Instance newInstance;
                            newInstance = this.getModels().getItem(Util.decodeName(localName)).createInstance(true);
                            ppr.push(new ReplicaParser.InstanceValues(this, newInstance));
                            string id;
                            id = cr.getXmlAttributeValue("id", attributes);
                            // An id attribute makes the instance a target for shared
                            // relationships. The map is created on first use, and a repeated id
                            // replaces the earlier instance.
                            if ((id != null)) {
                                if ((xml.getPointedInstances() == null)) {
                                    xml.setPointedInstances(new Hashtable());
                                }
                                xml.getPointedInstances().put(id, newInstance);
                            }
                            string state;
                            state = cr.getXmlAttributeValue("state", attributes);
                            if ((state != null)) {
                                sbyte b;
                                // The state is parsed as an int and then narrowed to sbyte, so "3"
                                // gives 3 while "200" wraps to -56. Non-numeric text throws from
                                // parseInt.
                                b = (sbyte)Integer.parseInt(state);
                                newInstance.setState(b);
                            }
                            string instanceid;
                            instanceid = cr.getXmlAttributeValue("idString", attributes);
                            if ((instanceid != null)) {
                                newInstance.setID(instanceid);
                            }
                            string binaryid;
                            binaryid = cr.getXmlAttributeValue("idBinary", attributes);
                            // The base64-decoded binary id is applied after idString, so it
                            // replaces the string id when both are given.
                            if ((binaryid != null)) {
                                newInstance.setID(Util.base64(binaryid));
                            }
                        }
                        else {
                            // A child of an instance element names one of that instance's
                            // attributes. Values then gather in the AttributeValues entry until it
                            // closes.
                            if ((parent is ReplicaParser.InstanceValues)) {
                                string attributeName;
                                attributeName = Util.decodeName(localName);
                                ppr.push(new ReplicaParser.AttributeValues(this, attributeName));
                            }
                            else {
                                if ((parent is ReplicaParser.AttributeValues)) {
                                    object grandparent;
                                    // The entry under the AttributeValues is the InstanceValues of
                                    // the owning instance, and its class definition decides
                                    // whether a child element is allowed here.
                                    grandparent = ppr.elementAt((ppr.size() - 2));
                                    ReplicaParser.InstanceValues instanceValues;
                                    instanceValues = ((ReplicaParser.InstanceValues)(grandparent));
                                    Instance currentInstance;
                                    currentInstance = instanceValues.getInstance();
                                    ReplicaParser.AttributeValues att;
                                    att = ((ReplicaParser.AttributeValues)(parent));
                                    string attname;
                                    attname = att.getAttributeName();
                                    AttributeDef attributedef;
                                    attributedef = currentInstance.getInstanceSet().getModel().getClassDef().getAttributes().getItem(attname);
                                    // Only a composition relationship may hold an element child.
                                    // The child is created in its model and then removed from the
                                    // model's instance set, so it exists only as this attribute's
                                    // value.
                                    if (((attributedef.getAttributeType() == AttributeType.Relationship) 
                                                && (attributedef.getAggregationType() == AggregationType.Composition))) {
                                        Model childModel;
                                        childModel = this.getModels().getItem(Util.decodeName(localName));
                                        Instance childInstance;
                                        childInstance = childModel.createInstance(true);
                                        childModel.getInstances().removeInternal(childInstance);
                                        string id2;
                                        id2 = cr.getXmlAttributeValue("id", attributes);
                                        if ((id2 != null)) {
                                            if ((xml.getPointedInstances() == null)) {
                                                xml.setPointedInstances(new Hashtable());
                                            }
                                            xml.getPointedInstances().put(id2, childInstance);
                                        }
                                        string instanceid2;
                                        instanceid2 = cr.getXmlAttributeValue("idString", attributes);
                                        if ((instanceid2 != null)) {
                                            childInstance.setID(instanceid2);
                                        }
                                        string binaryid2;
                                        binaryid2 = cr.getXmlAttributeValue("idBinary", attributes);
                                        if ((binaryid2 != null)) {
                                            childInstance.setID(Util.base64(binaryid2));
                                        }
                                        // The child becomes this attribute element's single value.
                                        // A second child in the same attribute element replaces
                                        // it, so several values need repeated attribute elements.
                                        // characters then skips the layout whitespace around the
                                        // child.
                                        att.setAttributeValue(childInstance);
                                        ppr.push(new ReplicaParser.InstanceValues(this, childInstance));
                                    }
                                    else {
                                        throw new ParserException(new StringBuffer().append("unexpected tag ").append(localName).ToString());
                                    }
                                }
                                else {
                                    throw new ParserException(new StringBuffer().append("unexpected tag ").append(localName).ToString());
                                }
                            }
                        }
                    }
                }
            }
        }
        
        /// <summary>
        /// Matches the qualified name exactly, prefix included, so "xsi:schemaLocation" is found
        /// only under that prefix. Returns the first match after Util.decodeName, or null when the
        /// attribute is absent.
        /// </summary>
        private string getXmlAttributeValue(string name, ParserAttributes attributes) {
            
            for (int i = 0; (i < attributes.getLength());i++) {
                if (attributes.getQName(i).Equals(name)) {
                    return Util.decodeName(attributes.getValue(i));
                }
            }
            return null;
        }
        
        [JavaThrownExceptions("1;com/quavanex/catjsystem/catjsyxmlparser/ParserException;")]
        private void addDeferTypeSetting(string type, AttributeDef att) {
            string shortType;
            shortType = type;
            int index;
            index = type.IndexOf(':');
            if ((index != -1)) {
                string uri;
                uri = (string)this._xmlstack.getCurrentXml().getNamespaces().get(type.Substring(0, index));
                if (!uri.Equals(NSPPRREPLICA)) {
                    throw new ParserException(new StringBuffer().append("cannot resolve type ").append(type).ToString());
                }
                shortType = type.Substring((index + 1));
            }
            ReplicaParser.Xml xml;
            xml = this._xmlstack.getCurrentXml();
            Vector v;
            v = (Vector)xml.getDeferAttributeType().get(shortType);
            if ((v == null)) {
                v = new Vector();
                xml.getDeferAttributeType().put(shortType, v);
            }
            v.addElement(att);
        }
        
        /// <summary>
        /// Sets the type of the attributes waiting (addDeferTypeSetting) for the simple type described by
        /// iGlobal: "name\tbase[\tvalue]", the base or a mapped type (MapAttributeType) giving the
        /// attribute type, a numeric value giving the length. Resolved entries leave the waiting list.
        /// </summary>
        private void resolveDeferTypeSetting(string iGlobal) {
            if (iGlobal == null) return;
            string[] fields = iGlobal.Split('\t');
            if (fields.Length < 2) return;
            Hashtable waiting = this._xmlstack.getCurrentXml().getDeferAttributeType();
            Vector v = (Vector)waiting.get(fields[0]);
            if (v == null) return;
            // The last field is tried first, so a value appended by MapAttributeType or an
            // enumeration takes priority over the base. When neither the last nor the second field
            // maps to a type, the attributes stay queued for a later descriptor or for the
            // end-of-schema check.
            string last = fields[fields.Length - 1];
            AttributeType type = AttributeType.getAttributeTypeFromXsd(last);
            if (type == null) type = AttributeType.getAttributeTypeFromXsd(fields[1]);
            if (type == null) return;
            int length;
            // A length is applied only when there are at least three fields and the last one
            // parses as an int. With two fields, the last field is the base itself and no length
            // is set.
            bool hasLength = fields.Length > 2 && int.TryParse(last, out length);
            for (int i = 0; i < v.size(); i++) {
                AttributeDef att = (AttributeDef)v.elementAt(i);
                att.setAttributeType(type);
                if (type == AttributeType.Relationship) att.setAggregationType(AggregationType.Shared);
                if (hasLength) att.setLength(int.Parse(last));
            }
            // Resolved entries leave the queue so that the end-of-schema check does not report
            // them; an entry whose type stayed unknown returned earlier and remains queued.
            waiting.remove(fields[0]);
        }
        
        [JavaThrownExceptions("1;com/quavanex/catjsystem/catjsyxmlparser/ParserException;")]
        private void processAttribute(string name, string type, string use, string fixed_) {
            ReplicaParser cr;
            cr = this;
            ClassDef classdef;
            classdef = null;
            AttributeDef att;
            att = null;
            bool isReplica;
            isReplica = false;
            ReplicaParser.Xml xml;
            xml = this._xmlstack.getCurrentXml();
            object o;
            o = xml.getStackppr().peek();
            if ((o is ClassDef)) {
                classdef = ((ClassDef)(o));
            }
            else {
                if ((o is AttributeDef)) {
                    att = ((AttributeDef)(o));
                }
                else {
                    if ((o == this)) {
                        isReplica = true;
                    }
                }
            }
            // ScopeNames, TargetNames and TargetRefs split the fixed value on commas and decode
            // each part, so "A,B" gives ["A","B"]. The tokenizer drops empty pieces, so "A,,B"
            // yields two names.
            if ((name.Equals("ScopeNames") 
                        && (classdef != null))) {
                string[] scopeNames;
                StringTokenizer tokenizer;
                tokenizer = new StringTokenizer(fixed_, ",");
                scopeNames = new string[tokenizer.countTokens()];
                for (int i = 0; (i < scopeNames.Length);i++) {
                    scopeNames[i] = Util.decodeName(tokenizer.nextToken());
                }
                classdef.setScopeNames(scopeNames);
                return ;
            }
            if ((name.Equals("TargetNames") 
                        && (att != null))) {
                string[] targetNames;
                StringTokenizer tokenizer2;
                tokenizer2 = new StringTokenizer(fixed_, ",");
                targetNames = new string[tokenizer2.countTokens()];
                for (int i2 = 0; (i2 < targetNames.Length);i2++) {
                    targetNames[i2] = Util.decodeName(tokenizer2.nextToken());
                }
                att.setTargetNames(targetNames);
                return ;
            }
            if ((name.Equals("TargetRefs") 
                        && (att != null))) {
                string[] targetRefs;
                StringTokenizer tokenizer3;
                tokenizer3 = new StringTokenizer(fixed_, ",");
                targetRefs = new string[tokenizer3.countTokens()];
                for (int i3 = 0; (i3 < targetRefs.Length);i3++) {
                    targetRefs[i3] = Util.decodeName(tokenizer3.nextToken());
                }
                att.setTargetRefs(targetRefs);
                return ;
            }
            // A class context takes priority. At root level the comment is dropped, and the call
            // still returns so the type checks below are skipped.
            if (name.Equals("CAA_Comment")) {
                if ((classdef != null)) {
                    classdef.setCAAComment(fixed_);
                }
                else {
                    if ((att != null)) {
                        att.setCAAComment(fixed_);
                    }
                }
                return ;
            }
            // With neither a class nor an attribute, only a root-level MapAttributeType inside a
            // simple type has an effect. It appends the fixed value to the descriptor and resolves
            // at once; for example, "Len\txs:string" with fixed "X" becomes "Len\txs:string\tX".
            // Other declarations are ignored.
            if (((classdef == null) 
                        && (att == null))) {
                if ((isReplica 
                            && ((xml.getGlobalName() != null) 
                            && name.Equals("MapAttributeType")))) {
                    string current = new StringBuffer().append(xml.getGlobalName()).append("\t").append(fixed_).ToString();
                    cr.resolveDeferTypeSetting(current);
                    xml.setGlobalName(current);
                }
            }
            else {
                string shortType;
                shortType = type;
                int index;
                // A prefixed type must be bound to DSATTRIBUTES. An unbound prefix looks up null,
                // which a C# string switch sends to the default branch, so it throws as well.
                index = type.IndexOf(':');
                if ((index != -1)) {
                    string prefix;
                    prefix = type.Substring(0, index);
                    shortType = type.Substring((index + 1));
                    string uri;
                    uri = (string)xml.getNamespaces().get(prefix);
                    switch (uri) {
                        case DSATTRIBUTES:
                        {
                            break;
                        }
                        default:
                        {
                            throw new ParserException(new StringBuffer().append("invalid attribute type ").append(type).ToString());
                        }
                    }
                }
                // Only one of classdef and att can be non-null, because of the if/else chain
                // above, so the fixed value goes to exactly one target.
                if (shortType.Equals("Uuid")) {
                    if ((classdef != null)) {
                        classdef.setUuid(fixed_);
                    }
                    if ((att != null)) {
                        att.setUuid(fixed_);
                    }
                    return ;
                }
                if (shortType.Equals("Visibility")) {
                    com.quavanex.pprgenericws.pprreplica.dsattributes.Visibility v;
                    // An unrecognised visibility stops the parse instead of being ignored.
                    v = com.quavanex.pprgenericws.pprreplica.dsattributes.Visibility.getVisibilityFromXsd(fixed_);
                    if ((v != null)) {
                        if ((classdef != null)) {
                            classdef.setSoftwareVisibility(v);
                        }
                        if ((att != null)) {
                            att.setSoftwareVisibility(v);
                        }
                    }
                    else {
                        throw new ParserException(new StringBuffer().append("invalid Visibility attribute ").append(fixed_).ToString());
                    }
                    return ;
                }
                if (shortType.Equals("AccessMode")) {
                    com.quavanex.pprgenericws.pprreplica.dsattributes.AccessMode a;
                    a = com.quavanex.pprgenericws.pprreplica.dsattributes.AccessMode.getAccessModeFromXsd(fixed_);
                    // AccessMode is accepted only on an attribute. On a class, the same error is
                    // raised whether or not the value is valid.
                    if (((a != null) 
                                && (att != null))) {
                        att.setAccessMode(a);
                    }
                    else {
                        throw new ParserException(new StringBuffer().append("invalid AccessMode attribute ").append(fixed_).ToString());
                    }
                    return ;
                }
                // The flag is true only for the exact, case-sensitive value "Yes". Combinations
                // not listed here, such as Unique on a class, are ignored.
                if ((shortType.Equals("Persistent") 
                            && (classdef != null))) {
                    classdef.setPersistency(fixed_.Equals("Yes"));
                    return ;
                }
                if ((shortType.Equals("CAA_Derivable") 
                            && (classdef != null))) {
                    classdef.setCAADerivability(fixed_);
                    return ;
                }
                if ((shortType.Equals("Extensible") 
                            && (classdef != null))) {
                    classdef.setExtensibility(fixed_.Equals("Yes"));
                    return ;
                }
                if ((shortType.Equals("Unique") 
                            && (att != null))) {
                    att.setUnicity(fixed_.Equals("Yes"));
                    return ;
                }
            }
        }
        
        [JavaThrownExceptions("1;com/quavanex/catjsystem/catjsyxmlparser/ParserException;")]
        public override void endElement(string uri, string localName, string qName) {
            ReplicaParser cr;
            cr = this;
            ReplicaParser.Xml xml;
            xml = this._xmlstack.getCurrentXml();
            LightStack ppr;
            ppr = xml.getStackppr();
            if (xml.isSchema()) {
                LightStack inst;
                inst = xml.getStackinst();
                inst.pop();
                switch (localName) {
                    case "appinfo":
                    {
                        xml.setAppInfo(false);
                        break;
                    }
                }
                // The token stack empties only when the schema root closes. At that point,
                // descriptors from every schema parsed so far are applied to this document's
                // queue. Each type still unresolved is printed to standard error, and then the
                // parse fails.
                if ((inst.isEmpty() != false)) {
                    xml.setSchema(false);
                    Enumeration globalNames;
                    globalNames = this._importedGlobalNames.keys();
                    while (globalNames.hasMoreElements()) {
                        object key;
                        key = globalNames.nextElement();
                        cr.resolveDeferTypeSetting((string)this._importedGlobalNames.get(key));
                    }
                    Enumeration keys;
                    keys = xml.getDeferAttributeType().keys();
                    if ((keys.hasMoreElements() 
                                != false)) {
                        while (keys.hasMoreElements()) {
                            string t;
                            t = (string)keys.nextElement();
                            Vector v;
                            v = (Vector)xml.getDeferAttributeType().get(t);
                            Enumeration en;
                            en = v.elements();
                            while (en.hasMoreElements()) {
                                AttributeDef attd;
                                attd = (AttributeDef)en.nextElement();
                                java.lang.System.err.println(new StringBuffer().append("AttributeDef ").append(attd.getAttributeName()).append(" has an unresolved type ").append(t).ToString());
                            }
                        }
                        throw new ParserException("Missing AttributeType definition");
                    }
                }
                // Closing an element named SCHEMAWORDS[12] pops one entry; every path of case 12
                // in startElement that does not throw pushes exactly one.
                if (localName.Equals(Schema.SCHEMAWORDS[12])) {
                    ppr.pop();
                }
                else {
                    if (localName.Equals(Schema.SCHEMAWORDS[10])) {
                        // For a SOAP class, a pushed "item" attribute from case 33 is removed
                        // first, so the top is the class's attribute list. Its ClassDef is then
                        // wrapped in a Model and added to the model set before the list is popped.
                        if (xml.isSoapXsd()) {
                            if ((ppr.peek() is AttributeDef)) {
                                ppr.pop();
                            }
                            ClassDef newClass;
                            newClass = ((AttributeDefList)(ppr.peek())).getClassDef();
                            this.getModels().add(new Model(newClass));
                            ppr.pop();
                        }
                        else {
                            // In other schemas, only a definition whose parent token is 34 is
                            // closed here. The size check keeps the root context when no attribute
                            // list was pushed, as happens when the element only named a simple
                            // type.
                            if (((Integer)inst.peek()).intValue() == 34 
                                        && (ppr.size() > 1)) {
                                if ((ppr.peek() is AttributeDefList)) {
                                    ClassDef newClass2;
                                    newClass2 = ((AttributeDefList)(ppr.peek())).getClassDef();
                                    this.getModels().add(new Model(newClass2));
                                }
                                ppr.pop();
                            }
                        }
                    }
                }
                // The current descriptor is cleared after every schema element closes. The full
                // string already stored in _importedGlobalNames by setGlobalName remains for the
                // end-of-schema resolution.
                xml.setGlobalName(null);
            }
            else {
                object currentitem;
                currentitem = ppr.peek();
                // Each closed attribute element adds one value to the owner's list, so two
                // elements for the same attribute produce a two-value Vector.
                if ((currentitem is ReplicaParser.AttributeValues)) {
                    ReplicaParser.AttributeValues att2;
                    att2 = ((ReplicaParser.AttributeValues)(currentitem));
                    string attname;
                    attname = att2.getAttributeName();
                    object attvalue;
                    attvalue = att2.getAttributeValue();
                    ReplicaParser.InstanceValues parent;
                    parent = (ReplicaParser.InstanceValues)ppr.elementAt((ppr.size() - 2));
                    Hashtable values;
                    values = parent.getInstanceValues();
                    Vector vector;
                    vector = (Vector)values.get(attname);
                    if ((vector == null)) {
                        vector = new Vector();
                        values.put(attname, vector);
                    }
                    vector.addElement(attvalue);
                }
                else {
                    // Checks run only over attribute names that appeared as elements, since the
                    // loop walks the collected keys. A non-multivalued attribute with two or more
                    // values stops the parse.
                    if ((currentitem is ReplicaParser.InstanceValues)) {
                        ReplicaParser.InstanceValues instance;
                        instance = (ReplicaParser.InstanceValues)currentitem;
                        Instance currentInstance;
                        currentInstance = instance.getInstance();
                        Hashtable values2;
                        values2 = instance.getInstanceValues();
                        Enumeration attributeNames;
                        attributeNames = values2.keys();
                        while (((attributeNames.hasMoreElements() 
                                    != false) 
                                    == true)) {
                            string name;
                            name = (string)attributeNames.nextElement();
                            AttributeDef attd2;
                            attd2 = currentInstance.getClassDef().getAttributes().getItem(name);
                            AttributeType type2;
                            type2 = attd2.getAttributeType();
                            Vector values3;
                            values3 = (Vector)values2.get(name);
                            if ((attd2.isMandatory() != false)) {
                                if (((values3 == null) 
                                            || (values3.size() <= 0))) {
                                    throw new ParserException(new StringBuffer().append("AttributeDef ").append(name).append(" must be valuated").ToString());
                                }
                            }
                            if (((attd2.isMultiValuated() != false) 
                                        == false)) {
                                if (((values3 != null) 
                                            && (values3.size() > 1))) {
                                    throw new ParserException(new StringBuffer().append("AttributeDef ").append(name).append(" is not multivaluated").ToString());
                                }
                            }
                            if ((values3 != null)) {
                                // A shared relationship holds id strings, so it waits in
                                // deferInstancePointers until the root closes. A composition
                                // already holds the child Instance objects and is assigned
                                // directly.
                                if ((type2 == AttributeType.Relationship)) {
                                    if ((attd2.getAggregationType() == AggregationType.Shared)) {
                                        xml.getDeferInstancePointers().addElement(new object[] {
                                                    currentInstance,
                                                    name,
                                                    values3});
                                    }
                                    else {
                                        if ((attd2.isMultiValuated() != false)) {
                                            Instance[] insts;
                                            insts = new Instance[values3.size()];
                                            values3.copyInto(insts);
                                            currentInstance.setValue(name, insts, true);
                                        }
                                        else {
                                            currentInstance.setValue(name, (Instance)values3.elementAt(0), true);
                                        }
                                    }
                                }
                                else {
                                    // Plain values are converted from their collected strings by
                                    // the attribute's type, as an array for multivalued attributes
                                    // or from the first string otherwise.
                                    if ((attd2.isMultiValuated() != false)) {
                                        string[] strings;
                                        strings = new string[values3.size()];
                                        values3.copyInto(strings);
                                        currentInstance.setValue(name, type2.getObjectFromStrings(strings), true);
                                    }
                                    else {
                                        currentInstance.setValue(name, type2.getObjectFromString((string)values3.elementAt(0)), true);
                                    }
                                }
                            }
                        }
                    }
                    else {
                        // When the root closes, every deferred pointer is resolved by looking up
                        // the decoded id in pointedInstances. An id never declared gives a null
                        // entry. The map is then dropped so the ids do not outlive this document.
                        if ((currentitem == this)) {
                            if ((xml.getPointedInstances() == null)) {
                                xml.setPointedInstances(new Hashtable());
                            }
                            Enumeration deferredPointers;
                            deferredPointers = xml.getDeferInstancePointers().elements();
                            while ((deferredPointers.hasMoreElements() 
                                        != false)) {
                                object[] block;
                                block = ((object[])(deferredPointers.nextElement()));
                                Instance currentInstance2;
                                currentInstance2 = (Instance)block[0];
                                string name2;
                                name2 = (string)block[1];
                                Vector values4;
                                values4 = ((Vector)(block[2]));
                                if ((currentInstance2.getClassDef().getAttributes().getItem(name2).isMultiValuated() != false)) {
                                    Instance[] insts2;
                                    insts2 = new Instance[values4.size()];
                                    for (int i = 0; (i < insts2.Length);i++) {
                                        insts2[i] = (Instance)xml.getPointedInstances().get(Util.decodeName((string)values4.elementAt(i)));
                                    }
                                    currentInstance2.setValue(name2, insts2, true);
                                }
                                else {
                                    currentInstance2.setValue(name2, xml.getPointedInstances().get(Util.decodeName((string)values4.elementAt(0))), true);
                                }
                            }
                            xml.setPointedInstances(null);
                        }
                    }
                }
                ppr.pop();
            }
        }
        
        [JavaThrownExceptions("1;com/quavanex/catjsystem/catjsyxmlparser/ParserException;")]
        public override void characters(char[] ch, int start, int length) {
            bool trimmed;
            trimmed = false;
            for (int i = start; (i < (start + length));i++) {
                if ((ch[i] >= ' ')) {
                    trimmed = true;
                    break;
                }
            }
            if ((trimmed != false)) {
                string stringContent;
                stringContent = new string(ch, start, length);
                ReplicaParser.Xml xml;
                xml = this._xmlstack.getCurrentXml();
                // Inside appinfo, the token on top of stackinst decides whether the text is the
                // provider, the version or a date parsed by AttributeType.Date. Other tokens drop
                // the text, and the return keeps appinfo text out of instance values.
                if (xml.isAppInfo()) {
                    switch (((Integer)xml.getStackinst().peek()).intValue()) {
                        case 43:
                        {
                            xml.setProvider(stringContent);
                            break;
                        }
                        case 44:
                        {
                            xml.setVersion(stringContent);
                            break;
                        }
                        case 45:
                        {
                            Date date;
                            date = (Date)AttributeType.Date.getObjectFromString(stringContent);
                            xml.setDate(date);
                            break;
                        }
                    }
                    return ;
                }
                object parent;
                parent = xml.getStackppr().peek();
                // Text counts as a value only in instance mode and directly inside an attribute
                // element; text anywhere else is discarded.
                if (((xml.isSchema() != false) 
                            || !(parent is ReplicaParser.AttributeValues))) {
                    return ;
                }
                ReplicaParser.AttributeValues att;
                att = (ReplicaParser.AttributeValues)parent;
                object value;
                value = att.getAttributeValue();
                // Layout whitespace around a composed child instance is not part of the value.
                if (((value is Instance) 
                            && (stringContent.Trim().Length == 0))) {
                    return ;
                }
                // Chunks are appended in arrival order, so text split by the parser, such as "ab"
                // arriving as "a" and then "b", is rebuilt as "ab".
                if ((value == null)) {
                    value = stringContent;
                }
                else {
                    value = string.Concat((string)value, stringContent);
                }
                att.setAttributeValue(value);
            }
        }
        
        [JavaThrownExceptions("1;com/quavanex/catjsystem/catjsyxmlparser/ParserException;")]
        private int getSchemaToken(string name) {
            object o;
            o = Schema.schemaTree.get(name);
            int[] suited;
            suited = ((int[])(o));
            ReplicaParser.Xml xml;
            xml = this._xmlstack.getCurrentXml();
            int currxsd_element;
            currxsd_element = ((Integer)xml.getStackinst().peek()).intValue();
            // An unknown name is tolerated only inside appinfo or under token 11, where it returns
            // token 0, which startElement ignores.
            if ((suited == null)) {
                if (((xml.isAppInfo() != false) 
                            || (currxsd_element == 11))) {
                    return 0;
                }
                throw new ParserException(new StringBuffer().append("Unexpected tag ").append(name).ToString());
            }
            int token;
            token = suited[0];
            for (int i = 1; (i < suited.Length);i++) {
                if ((suited[i] == currxsd_element)) {
                    return token;
                }
            }
            throw new ParserException(new StringBuffer().append(name).append(" cannot be child of ").append(Schema.SCHEMAWORDS[currxsd_element]).ToString());
        }
        
        /// <summary>
        /// Finds the current record in _xmls by reference. Class definitions store this index as
        /// their XsdNumber; -1 means the current record is not in _xmls.
        /// </summary>
        private int getXmlIndex() {
            ReplicaParser.Xml xml;
            xml = this._xmlstack.getCurrentXml();
            for (int i = 0; (i < this._xmls.Length);i++) {
                if ((this._xmls[i] == xml)) {
                    return i;
                }
            }
            return -1;
        }
        
        [JavaFlags(0), JavaThrownExceptions("1;com/quavanex/catjsystem/catjsyxmlparser/ParserException;")]
        public virtual void processXsdInclude(string location) {
            if (ReplicaParser.mon.isTracing(2)) {
                ReplicaParser.mon.traceEntry("ReplicaParser processXsdInclude", new object[] {
                            location});
            }

            bool found;
            found = false;
            for (int i = 0; (i < this._xmls.Length);i++) {
                string file;
                file = this._xmls[i].getFile();
                if (((file != null) 
                            && file.Equals(location))) {
                    found = true;
                    break;
                }
            }
            if ((found == false)) {
                int currlen;
                currlen = this._xmls.Length;
                if ((this.insertSchema(getAbsoluteFile(location).getPath(), (Replica)this) == false)) {
                    throw new ParserException(new StringBuffer().append("invalid schema file ").append(location).ToString());
                }
                if ((this._xmls.Length > currlen)) {
                    this._xmls[currlen].setFile(location);
                }
            }

            if (ReplicaParser.mon.isTracing(2)) {
                ReplicaParser.mon.traceExit("ReplicaParser processXsdInclude", null);
            }
        }

        [JavaThrownExceptions("1;java/io/IOException;")]
        public virtual void writeObject(com.quavanex.catjsystem.binarystream.ObjectOutputStream stream) {
            stream.writeInt(this._xmls.Length);
            for (int i = 0; (i < this._xmls.Length);i++) {
                stream.writeObject(this._xmls[i].getId());
                stream.writeObject(this._xmls[i].getFile());
                stream.writeObject(this._xmls[i].getProvider());
                stream.writeObject(this._xmls[i].getVersion());
                stream.writeObject(this._xmls[i].getDate());
            }
            stream.writeObject(this._importedGlobalNames);
        }
        
        [JavaThrownExceptions("1;java/io/IOException;")]
        public virtual void readObject(com.quavanex.catjsystem.binarystream.ObjectInputStream stream) {
            int size;
            size = stream.readInt();
            this._xmls = new ReplicaParser.Xml[size];
            for (int i = 0; i < this._xmls.Length; i++) {
                this._xmls[i] = new ReplicaParser.Xml(this);
                this._xmls[i].setId((string)stream.readObject());
                this._xmls[i].setFile((string)stream.readObject());
                this._xmls[i].setProvider((string)stream.readObject());
                this._xmls[i].setVersion((string)stream.readObject());
                this._xmls[i].setDate((Date)stream.readObject());
            }
            this._importedGlobalNames = (Hashtable)stream.readObject();
        }
        
        [JavaFlags(8)]
        public static File getAbsoluteFile(string iFileName) {
            if ((ReplicaParser._schemaLocation == null)) {
                if ((((iFileName.IndexOf('\\') == -1) 
                            && (iFileName.IndexOf('/') == -1)) 
                            && iFileName.ToLower().EndsWith(".xsd"))) {
                    CATSession session;
                    session = CATSession.getCurrentSession();
                    if ((session != null)) {
                        CATEnvironment env;
                        env = session.getEnv();
                        if ((env != null)) {
                            string catInstallPath;
                            catInstallPath = env.getValue("CATInstallPath", null);
                            if ((catInstallPath != null)) {
                                StringBuffer buf;
                                buf = new StringBuffer();
                                buf.append("resources").append(File.separatorChar).append("xsd").append(File.separatorChar);
                                buf.append(iFileName);
                                File file;
                                file = CATUtilities.searchFile(catInstallPath, buf.ToString());
                                if (((file != null) 
                                            && file.exists())) {
                                    ReplicaParser.temporaryRuntimeViewXsd = iFileName;
                                    return file;
                                }
                            }
                        }
                    }
                }
                return new File(iFileName);
            }
            StringTokenizer st;
            st = new StringTokenizer(ReplicaParser._schemaLocation, File.pathSeparator);
            while (st.hasMoreTokens()) {
                File f;
                f = new File(string.Concat(st.nextToken(), File.separator, iFileName));
                if (f.exists()) {
                    return f;
                }
            }
            return new File(iFileName);
        }
        
        [JavaFlags(8)]
        public static void fillReplica(Replica replica, Replica cache) {
            ModelSet models;
            models = replica.getModels();
            ModelSet cachemodels;
            cachemodels = cache.getModels();
            for (int i = 0; i < cachemodels.getCount(); i++) {
                Model model;
                model = cachemodels.getItem(i);
                ClassDef clazz;
                clazz = model.getClassDef();
                int filenum;
                filenum = clazz.getXsdNumber();
                if (ReplicaParser.holdsXmlOf(replica, cache, filenum)) {
                    continue;
                }
                // The new number is the position the class's file takes once unmatched cache
                // records are appended in order. For example, replica has 3 records and cache
                // holds [A, B, C] with only A matched; a class from C (index 2) counts one
                // unmatched earlier record, B, and gets 3+1=4. B is appended at index 3 and C at
                // index 4.
                clazz.setXsdNumber((replica._xmls.Length + ReplicaParser.countUnmatchedXmls(replica, cache, filenum)));
                models.append(cachemodels.getItem(i));
            }
            Vector tmpXmlV;
            tmpXmlV = new Vector();
            // Cache records are appended in their original order, which is the order the
            // renumbering above assumes.
            for (int i3 = 0; i3 < cache._xmls.Length; i3++) {
                if (ReplicaParser.holdsXmlOf(replica, cache, i3)) {
                    continue;
                }
                tmpXmlV.addElement(cache._xmls[i3]);
            }
            if ((tmpXmlV.isEmpty() == false)) {
                ReplicaParser.Xml[] tmpXmlA;
                tmpXmlA = new ReplicaParser.Xml[(replica._xmls.Length + tmpXmlV.size())];
                System.Array.Copy(replica._xmls, 0, tmpXmlA, 0, replica._xmls.Length);
                for (int i4 = 0; i4 < tmpXmlV.size(); i4++) {
                    tmpXmlA[(replica._xmls.Length + i4)] = (ReplicaParser.Xml)tmpXmlV.elementAt(i4);
                }
                replica._xmls = tmpXmlA;
            }
        }

        /// <summary>
        /// Counts the cache records below limit whose file replica does not hold. A record with a
        /// null file always counts as unmatched.
        /// </summary>
        private static int countUnmatchedXmls(Replica replica, Replica cache, int limit) {
            int count;
            count = 0;
            for (int i = 0; i < limit; i++) {
                if (!ReplicaParser.holdsXmlOf(replica, cache, i)) {
                    count++;
                }
            }
            return count;
        }

        // Whether the replica holds a schema file of the same name as the cache's file at that index.
        private static bool holdsXmlOf(Replica replica, Replica cache, int index) {
            string cachefile;
            cachefile = cache._xmls[index].getFile();
            if ((cachefile != null)) {
                for (int j = 0; j < replica._xmls.Length; j++) {
                    string curfile;
                    curfile = replica._xmls[j].getFile();
                    if (((curfile != null) 
                                && curfile.Equals(cachefile))) {
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Declares the parser namespace aware. The handlers depend on uri and localName being
        /// filled, and on prefix mappings for resolving type prefixes.
        /// </summary>
        public override bool isNamespaceAware() {
            return true;
        }
        
        /// <summary>
        /// _xmls starts empty so that the first startDocument copies nothing and places its record
        /// at index 0.
        /// </summary>
        public ReplicaParser() {
            this._xmlstack = new ReplicaParser.XmlStack(this);
            this._xmls = new ReplicaParser.Xml[0];
            this._importedGlobalNames = new Hashtable();
        }
        
        [JavaFlags(4227073)]
        public override System.String ToString() {
            return ObjectImpl.jloToString(this);
        }
        
        [JavaFlags(4227077), JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
        public override object MemberwiseClone() {
            ObjectImpl.clone(this);
            return base.MemberwiseClone();
        }
    }
}
