/*
 * Splits a select statement into its select, from and where parts by finding the keywords in a
 * lowercased copy, then derives attribute lists, type lists and simple where-clause conditions
 * from those parts, caching each list after its first computation. The connector-based constructor
 * also loads each FROM table's type hierarchy into the type cache and then files the selected
 * attributes into a table-to-attributes map, checked against the cached class definitions.
 * getSelectedAttributes later turns that map into a class with attributes in a caller's replica,
 * walking the table's ancestors. preprocessConditions separately rewrites the where clause, moving
 * quoted literals into numbered placeholders.
 */
using System;
using Vector = java.util.Vector;
using Hashtable = java.util.Hashtable;
using Enumeration = java.util.Enumeration;
using StringTokenizer = java.util.StringTokenizer;
using StringBuffer = System.Text.StringBuilder;
using com.quavanex.pprgenericws;
using com.quavanex.catjsystem.catjsyreplica;
using com.quavanex.selveto.pprwebbrowser.ipd;
using com.quavanex.selveto.pprwebbrowser.exception;
using com.quavanex.selveto.ipdif;

namespace com.quavanex.selveto.ipdutilities 
{
    /// <summary>
    /// Keyword positions are found once, at construction, in the lowercased text; every extraction
    /// method cuts the original-case text at those positions.
    /// </summary>
    public class IPDSelectParser : Constants, DqlToken
    {
        public const String WILDCARD = "*";
        private String _expression;
        private String _explow;
        /// <summary>
        /// Index of "select " in the lowercased text, or -1; the from and where fields below follow
        /// the same rule for "from " and "where ".
        /// </summary>
        private int _selPos;
        private int _froPos;
        private int _wherePos;
        /// <summary>
        /// Maps a table name, or WILDCARD for unqualified or "*"-qualified items, to a Vector of
        /// attribute names with no duplicates per table; filled by fillValidSelection and read by
        /// addValidAttributesOfTable.
        /// </summary>
        private Hashtable _validSelection;
        private IPDTypeCache _typeCache;
        /// <summary>
        /// The type and attribute fields below are computed on first request and then reused; they
        /// stay valid because the expression never changes after construction.
        /// </summary>
        private String[] _typeArray;
        private Vector _typeVector;
        private Hashtable _typeHashtable;
        private String[] _attrArray;
        private Vector _attrVector;

        /// <summary>
        /// The obsolete constructors only parse the text: they leave _typeCache unset and
        /// _validSelection null.
        /// </summary>
        [Obsolete] 
        public IPDSelectParser(String iSelectStatement) {
            _validSelection = null;
            initExpression(iSelectStatement);
        }
        [Obsolete] 
        public IPDSelectParser(SelectExpression iSelectExpression) {
            _validSelection = null;
            initExpression(iSelectExpression.getValue());
        }
        [Obsolete]
        public IPDSelectParser(SelectClause iSelectClause) {
            _validSelection = null;
            initExpression(iSelectClause.getValue());
        }
        /// <summary>
        /// Order matters: getValidTables loads the FROM tables' class definitions into the type
        /// cache before fillValidSelection checks each select item against them; the connector is
        /// not stored.
        /// </summary>
        public IPDSelectParser(IPDConnector connector, IPDTypeCache tc,
                               SelectExpression expr) {
            _validSelection = null;
            initExpression(expr.getValue());
            _validSelection = new Hashtable();
            _typeCache = tc;
            getValidTables();
            fillValidSelection();
        }
        private void initExplow() { _explow = _expression.ToLower();   }
        /// <summary>
        /// Each keyword needs a trailing space, so a keyword at the very end of the text is not
        /// found; only the first occurrence of each counts.
        /// </summary>
        private void calcPositions() {
            _selPos = _explow.IndexOf("select ", StringComparison.Ordinal);
            _froPos = _explow.IndexOf("from ", StringComparison.Ordinal);
            _wherePos = _explow.IndexOf("where ", StringComparison.Ordinal);
        }
        private void initExpression(String iExpression) {
            _expression = iExpression;
            initExplow();
            calcPositions();
        }
        /// <summary>
        /// Accepts empty text or keywords in select, from, where order; e.g. "select a from t where
        /// x=1" gives positions 0, 9 and 16, so both lengths are positive. Non-empty text without
        /// "select " is rejected.
        /// </summary>
        public virtual bool isExpressionValid() {
            int lenSEL = _froPos - _selPos;
            int lenFRO = _wherePos - _froPos;
            if (_expression.Length == 0) return true;
            else if (_selPos >= 0 && _froPos < 0 && _wherePos < 0) return true;
            else if (_selPos >= 0 && _froPos >= 0 && _wherePos < 0 && lenSEL > 0) return true;
            else if (_selPos >= 0 && _froPos >= 0 && _wherePos >= 0 && lenSEL > 0 && lenFRO > 0) return true;
            return false;
        }
        /// <summary>
        /// The result keeps its leading "select " and runs up to the from keyword, including the
        /// space before it.
        /// </summary>
        public virtual String extractSelectClause() {
            if (_selPos < 0 || !isExpressionValid())                          return "";
            if (_froPos >= 0)                                                 return _expression.Substring(_selPos, _froPos - _selPos);
            if (_wherePos >= 0)                                               return _expression.Substring(_selPos, _froPos - _selPos);
            else                                                              return _expression.Substring(_selPos, _expression.Length - _selPos);
        }
        /// <summary>
        /// Keeps the leading "from " keyword, which getTableString strips.
        /// </summary>
        public virtual String extractFromClause() {
            if (_froPos < 0 || !isExpressionValid())                          return "";
            if (_wherePos >= 0)                                               return _expression.Substring(_froPos, _wherePos - _froPos);
            else                                                              return _expression.Substring(_froPos, _expression.Length - _froPos);
        }
        /// <summary>
        /// Runs from "where " to the end of the text, so the keyword and any quoted literals are
        /// included.
        /// </summary>
        public virtual String extractWhereClause() {
            if (_wherePos < 0 || !isExpressionValid())                        return "";
            else return _expression.Substring(_wherePos, _expression.Length - _wherePos);
        }
        /// <summary>
        /// Only flat conjunctions are handled: any parenthesis or " or " yields an empty map. E.g.
        /// "where a = 5 AND b = 'x'" splits at " and " (case-insensitive) into "a = 5" and "b =
        /// 'x'", giving a→"5" and b→"'x'"; conditions without '=' are skipped and a repeated key
        /// keeps its last value.
        /// </summary>
        public virtual Hashtable extractSimpleProperties() {
            Hashtable map = new Hashtable();
            String whereClause = extractWhereClause();
            if (whereClause.IndexOf("(", StringComparison.Ordinal) >= 0 || whereClause.IndexOf(")", StringComparison.Ordinal) >= 0 ||
                whereClause.ToLower().IndexOf(" OR ".ToLower(), StringComparison.Ordinal) >= 0) return map;
            int pos = whereClause.ToLower().IndexOf("where", StringComparison.Ordinal);
            if (pos < 0) return map;
            // Skips "where" and the character after it; the keyword sits at index 0 of the where
            // clause.
            String tmp = whereClause.Substring(pos + 6, whereClause.Length - pos - 6);
            int a = tmp.ToLower().IndexOf(" AND ".ToLower(), StringComparison.Ordinal);
            if (a < 0) a = tmp.Length; // only one condition exists
            while (a >= 0) {
                String cond = tmp.Substring(0, a);
                int lpos = cond.IndexOf("=", StringComparison.Ordinal);
                // The stored value drops the leading '=', so "a = 5" maps "a" to "5".
                if (lpos >= 0) map.put(cond.Substring(0, lpos).Trim(), cond.Substring(lpos + 1, cond.Length - lpos - 1).Trim());
                // Moves past the matched " and " (5 characters); after the last condition, where a
                // equals the length, tmp becomes empty.
                tmp = a < tmp.Length ? tmp.Substring(a + 5) : "";
                a = tmp.ToLower().IndexOf(" AND ".ToLower(), StringComparison.Ordinal);
                // With tmp empty, a stays -1 and the loop ends.
                if (a < 0 && tmp.Length > 0) a = tmp.Length; // end of all conditions
            }
            return map;
        }
        /// <summary>
        /// True only when the whole attribute list is "*", so "select *, name" returns false.
        /// </summary>
        public virtual bool isSelectAllClause() {
            if (extractAttributesString().Equals(WILDCARD)) return true;
            return false;
        }
        public virtual String[] extractAttributesArray() {
            if (_attrArray == null) {
                Vector attrVector = extractAttributesVector();
                _attrArray = new String[attrVector.size()];
                for (int i = 0; i < attrVector.size(); ++i)
                    _attrArray[i] = (String) attrVector.elementAt(i);
            }
            return _attrArray;
        }
        /// <summary>
        /// Splits on commas and trims each item; StringTokenizer skips empty items, so "a,,b"
        /// yields two entries.
        /// </summary>
        public virtual Vector extractAttributesVector() {
            if (_attrVector == null) {
                String expr = extractAttributesString();
                StringTokenizer st = new StringTokenizer(expr, ",");
                _attrVector = new Vector(st.countTokens());
                while (st.hasMoreElements()) _attrVector.addElement(st.nextElement().ToString().Trim());
            }
            return _attrVector;
        }
        /// <summary>
        /// With a FROM clause the types are the comma-separated table names; otherwise they are the
        /// prefixes of qualified attributes, e.g. "doc.name, title" yields only "doc". Items with
        /// no dot or a leading dot add nothing, and repeated names are kept.
        /// </summary>
        public virtual Vector extractTypesVector() {
            if (_typeVector == null) {
                _typeVector = new Vector();
                if (haveFromClause()) {
                    String iSelClause = getTableString();
                    StringTokenizer st = new StringTokenizer(iSelClause, ",");
                    while (st.hasMoreTokens()) _typeVector.addElement(st.nextToken().Trim());
                } else {
                    Vector attrVector = extractAttributesVector();
                    for (int i = 0; i < attrVector.size(); ++i) {
                        String s = (String) attrVector.elementAt(i);
                        int p = s.IndexOf('.');
                        if (p > 0) _typeVector.addElement(s.Substring(0, p));
                    }
                }
            }
            return _typeVector;
        }
        /// <summary>
        /// Key and value are both the type name, so the table works as a set and duplicates from
        /// the vector collapse into one entry.
        /// </summary>
        public virtual Hashtable extractTypesHashtable() {
            if (_typeHashtable == null) {
                _typeHashtable = new Hashtable();
                Vector iVector = extractTypesVector();
                for (int i = 0; i < iVector.size(); ++i)
                    _typeHashtable.put(iVector.elementAt(i), iVector.elementAt(i));
            }
            return _typeHashtable;
        }
        public virtual String[] extractTypesArray() {
            if (_typeArray == null) {
                Vector iVector = extractTypesVector();
                _typeArray = new String[iVector.size()];
                for (int i = 0; i < iVector.size(); ++i)
                    _typeArray[i] = (String) iVector.elementAt(i);
            }
            return _typeArray;
        }
        /// <summary>
        /// Creates the class in ioContainer, then adds the selected attributes of the table and of
        /// each ancestor from the type cache, stopping at a null or empty parent. All of them are
        /// created under the table's own class name, so inherited attributes end up in one
        /// definition. An empty table name returns null.
        /// </summary>
        public virtual ClassDef getSelectedAttributes(IPDReplica ioContainer, String table) {
            ClassDef classdef = null;
            if (table.Length > 0) {
                classdef = ioContainer.createClassDef(table);
                addValidAttributesOfTable(ioContainer, table, classdef);
                for (String parent = _typeCache.getParent(table); parent != null && parent.Length > 0; parent = _typeCache.getParent(parent))
                    addValidAttributesOfTable(ioContainer, parent, classdef);
            }
            return classdef;
        }
        /// <summary>
        /// A type not yet in the parent table has its hierarchy loaded first. With a FROM clause
        /// the type and then its ancestors are tried: if "report" has parent "doc" and only "doc"
        /// is listed, "doc" is returned; "" means no ancestor is listed.
        /// </summary>
        public virtual String getMatchingType(String realType) {
            if (_typeCache.getParent(realType) == null) _typeCache.addTypeHierarchy(realType);
            if (!haveFromClause()) return realType;
            else {
                Hashtable types = extractTypesHashtable();
                for (String type = realType; type.Length != 0; type = _typeCache.getParent(type))
                    if (types.containsKey(type)) return type;
            }
            return "";
        }
        /// <summary>
        /// E.g. "select a, b from t" has the select clause "select a, b ", and this returns "a, b".
        /// </summary>
        private String extractAttributesString() {
            String sel = extractSelectClause();
            if (_selPos < 0 || sel.Length == 0) return "";
            // Skips "select" plus one space, 6 characters; the select clause starts at _selPos.
            String attr = _expression.Substring(_selPos + 6, sel.Length - 6);
            return attr.Trim();
        }
        private String getTableString() {
            String f = extractFromClause();
            if (f.Length == 0) return f;
            // Drops the 5-character "from " prefix, e.g. "from t1, t2 " becomes "t1, t2".
            return f.Substring(5).Trim();
        }
        private bool haveFromClause() { return extractFromClause().Length > 0; }
        /// <summary>
        /// Each item is checked and filed by handleSelectItem; a malformed item throws and aborts
        /// construction.
        /// </summary>
        private void fillValidSelection() {
            Vector attrVector = extractAttributesVector();
            Enumeration iter = attrVector.elements();
            while (iter.hasMoreElements()) handleSelectItem((String) iter.nextElement());
        }
        /// <summary>
        /// Loads the inheritance chain and class definitions of each FROM table into the type
        /// cache; without a FROM clause the string is empty and nothing is loaded.
        /// </summary>
        private void getValidTables() {
            String tableString = getTableString();
            StringTokenizer st = new StringTokenizer(tableString, ",");
            while (st.hasMoreTokens()) {
                String table = st.nextToken().Trim();
                _typeCache.addTypeHierarchy(table);
            }
        }
        /// <summary>
        /// Items split on dots into one or two parts, so "a.b.c" throws. Unqualified items and
        /// "*.x" go under WILDCARD. A qualifier is checked only when a FROM clause exists and the
        /// cache holds class definitions, and an unknown table then throws; without a FROM clause
        /// the qualifier is taken unchecked.
        /// </summary>
        private void handleSelectItem(String expr)
        {
            StringTokenizer tokenizer = new StringTokenizer(expr, ".");
            int ntokens = tokenizer.countTokens();
            if (1 > ntokens || 2 < ntokens) throw new PPRSelectException("Parse Error (SELECT): '" + expr + "'.");
            String table = WILDCARD;
            ClassDef classdef = null;
            if (1 < ntokens) {
                String sel = tokenizer.nextToken();
                if (!sel.Equals(WILDCARD)) {
                    // When the cache has no class definitions, the table stays WILDCARD even
                    // though a qualifier was given.
                    if (haveFromClause()) {
                        if (_typeCache.hasClassdefs()) {
                            classdef = _typeCache.getClassdef(sel);
                            if (classdef == null) throw new PPRSelectException("Parse Error (SELECT): Table '" + sel + "' not found in FROM clause.");
                            table = sel;
                        }
                    } else table = sel; // sloppy select clause without known tables in a from clause, may not exist, but we do not care at the moment
                }
            }
            String attribute = tokenizer.nextToken();
            // With a class definition known, the attribute must exist on it in the type cache's
            // container unless it is one of the three special names; any other attribute is only
            // traced and dropped.
            if (classdef == null
                || _typeCache.getContainer().hasAttribute(classdef.getName(), attribute)
                || attribute.Equals("ergoproject") || attribute.Equals("userrights") || attribute.Equals("bitmap")) {
                if (!_validSelection.containsKey(table)) _validSelection.put(table, new Vector());
                Vector validAttribs = (Vector)_validSelection.get(table);
                if (!validAttribs.contains(attribute)) validAttribs.addElement(attribute);
            } else
                _trace.println("Discarding '" + expr + "' from selection.");
        }
        /// <summary>
        /// Wildcard-filed attributes apply to every table: they are appended into the table's own
        /// Vector held in _validSelection, or that wildcard Vector is used directly when the table
        /// has none. Definitions are read from the type cache's class for table but created in
        /// ioContainer under classdef's name.
        /// </summary>
        private void addValidAttributesOfTable(IPDReplica ioContainer, String table, ClassDef classdef)
        {
            Vector attribs = (Vector)_validSelection.get(table);
            Vector wildAttrs = (Vector)_validSelection.get(IPDSelectParser.WILDCARD);
            if (wildAttrs != null) {
                if (attribs != null) {
                    Enumeration items = wildAttrs.elements();
                    while (items.hasMoreElements()) attribs.addElement(items.nextElement());
                } else attribs = wildAttrs;
            }
            if (attribs != null) {
                treatSpecialAttributes(ioContainer, attribs, classdef.getName());
                Enumeration items = attribs.elements();
                while (items.hasMoreElements()) {
                    String attrib = (String) items.nextElement();
                    String typename = table;
                    ClassDef clsdef = _typeCache.getClassdef(typename);
                    if (clsdef != null) {
                        AttributeDefList attrdefs = clsdef.getAttributes();
                        // A "*" item copies every attribute definition of the cached class that
                        // the target class lacks.
                        if (attrib.Equals(WILDCARD)) {
                            for (int i = 0; i < attrdefs.getCount(); ++i) {
                                AttributeDef attrdef = attrdefs.getItem(i);
                                String attrName = attrdef.getName();
                                if (!ioContainer.hasAttribute(classdef.getName(), attrName)) {
                                    ioContainer.createAttribute(classdef.getName(), attrName, attrdef.getAttributeType());
                                }
                            }
                        } else {
                            // A name with no definition in the container throws
                            // PPRReplicaAttributeNotFoundException, which is caught so the item is
                            // just skipped.
                            try {
                                AttributeDef attrdef = _typeCache.getContainer().getAttribute(clsdef.getName(), attrib);
                                if (!ioContainer.hasAttribute(classdef.getName(), attrib))
                                    ioContainer.createAttribute(classdef.getName(), attrib, attrdef.getAttributeType());
                            } catch (PPRReplicaAttributeNotFoundException) { // can be ignored, 'attrib' was probably an alias
                            }
                        }
                    } else _trace.println("Parser: ClassDef of table '" + typename + "' is empty, check.");
                }
            }
        }
        /// <summary>
        /// These three names pass handleSelectItem even when absent from the class definition, and
        /// are created here with fixed types whenever they appear in the list.
        /// </summary>
        private void treatSpecialAttributes(IPDReplica ioContainer, Vector v, String iClassname)
        {
            if (v.contains("ergoproject")   && !ioContainer.hasAttribute(iClassname, "ergoproject")) 
                ioContainer.createAttribute(iClassname, "ergoproject", AttributeType.String);
            if (v.contains("userrights")    && !ioContainer.hasAttribute(iClassname, "userrights"))  
                ioContainer.createAttribute(iClassname, "userrights", AttributeType.Long);
            if (v.contains("bitmap")        && !ioContainer.hasAttribute(iClassname, "bitmap"))      
                ioContainer.createAttribute(iClassname, "bitmap", AttributeType.String);
        }
        /// <summary>
        /// Splits the where clause at unescaped single quotes: odd segments are literals stored as
        /// STR1, STR2 and so on and replaced by those keys, even segments are spaced by addPart.
        /// E.g. "where name='a=b' and x&gt;=3" gives STR1 → "a=b" and STR0 → "where name = STR1 and
        /// x &gt;= 3".
        /// </summary>
        public virtual Hashtable preprocessConditions() {
            String stmt = extractWhereClause();
            StringBuffer stmtBuffer = new StringBuffer(); // strings replaced by pattern 'STRx'

            Hashtable resultTable = new Hashtable();
            int start = 0;
            int end = -1;
            bool flagStr = false;
            // Literal keys start at 1 because STR0 holds the rewritten statement.
            int nStr = 1;

            while (true) {
                end = extractString(stmt, start); // could be an empty string
                // extractString returns -1 when no quote remains, the only case in which start
                // exceeds end.
                if (start > end) break;           // no more strings to handle
                if (flagStr) {
                    resultTable.put("STR" + nStr++, stmt.Substring(start, end - start));
                    stmtBuffer.Append("STR" + (nStr - 1));
                } else stmtBuffer.Append(addPart(stmt.Substring(start, end - start)));

                start = end + 1; // after the quote, so next part after that
                flagStr = !flagStr;
            }
            // add the rest to the hashtable
            stmtBuffer.Append(addPart(stmt.Substring(start, stmt.Length - start)));
            // After an unmatched opening quote, the text following it lands in this trailing part
            // and is treated as plain text.
            resultTable.put("STR0", stmtBuffer.ToString().Trim());
            return resultTable;
        }
        // returns position of next quote in the statement
        // or -1 when none is found
        private int extractString(String stmt, int start) {
            // A doubled quote is stepped over and stays in the text as two characters; only a lone
            // quote ends a segment.
            for (int i = start; i < stmt.Length; i++) {
                char c = stmt[i];
                switch (c) {
                    case '\'':
                        if (i + 1 < stmt.Length && '\'' == stmt[i + 1]) ++i; // ignore '' (actually a \' in wql)
                        else return i;
                        break;
                }
            }
            return -1; // no more strings found
        }
        /// <summary>
        /// Pads comparison and grouping characters with spaces so tokens separate: "x&gt;=3"
        /// becomes "x &gt;= 3" and "a&lt;b" becomes "a &lt; b"; a '!' without a following '=' is
        /// padded alone.
        /// </summary>
        private String addPart(String str) {
            StringBuffer buffer = new StringBuffer();
            for (int i = 0; i <= str.Length - 1; i++) {
                char c = str[i];
                switch (c) {
                    case '!':
                    case '>':
                    case '<':
                        // An operator at the very end has no following character and is treated as
                        // having no '='.
                        char d = i + 1 < str.Length ? str[i + 1] : ' ';
                        if (d == '=') {
                            buffer.Append(' ');
                            buffer.Append(c);
                            buffer.Append(d);
                            buffer.Append(' ');
                            i++;
                        } else {
                            buffer.Append(' ');
                            buffer.Append(c);
                            buffer.Append(' ');
                        }
                        break;
                    case '=':
                    case '(':
                    case ')':
                        buffer.Append(' ');
                        buffer.Append(c);
                        buffer.Append(' ');
                        break;
                    default:
                        buffer.Append(c);
                        break;
                }
            }
            return buffer.ToString();
        }
        public virtual IPDTypeCache getTypeCache() { return _typeCache; }

        /// <summary>
        /// Shared trace for discarded select items and missing class definitions.
        /// </summary>
        private static com.quavanex.catjsystem.CATTrace _trace = IPDUtilities.getTrace(typeof(IPDSelectParser));
    }
}
