/*
 * Caches type metadata by type name in three tables: class definitions, child-list name vectors
 * and each type's parent name. Hierarchies are loaded lazily: addTypeHierarchy calls addType
 * repeatedly, and each call loads a missing class definition into the shared replica container and
 * asks the config manager for the base class name, stopping at an empty parent. Later lookups are
 * answered from the tables.
 */
using System;
using Vector = java.util.Vector;
using Hashtable = java.util.Hashtable;

using com.quavanex.catjsystem.catjsyreplica;

using com.quavanex.selveto.ipdif;
using com.quavanex.selveto.pprwebbrowser.ipd;
using com.quavanex.selveto.pprwebbrowser.exception;

namespace com.quavanex.selveto.ipdutilities
{
    public class IPDTypeCache
    {
        /// <summary>
        /// Leaves the connector null; the tables and replica container are created as in the public
        /// constructor.
        /// </summary>
        private IPDTypeCache()
        {
            _inheritance = null;
            _connector = null;
            _container = new IPDReplica(new Replica("TypeCacheReplica"));
            initMaps();
        }
        public IPDTypeCache(IPDConnector connector)
        {
            _inheritance = null;
            _connector = null;
            System.Console.WriteLine("IPDTypeCache constructor called with client id '" 
                + connector.getClientId() + "' in connector.");
            _connector = connector;
            _container = new IPDReplica(new Replica("TypeCacheReplica"));
            initMaps();
        }
        private void initMaps()
        {
            _classdefs = new Hashtable();
            _childlistnames = new Hashtable(); 
            _inheritance = new Hashtable();
        }
        /// <summary>
        /// Stores only non-null arguments and never touches the parent table, so getParent still
        /// returns null for a type added only here; a later addTypeHierarchy then fetches its
        /// parent but reuses the stored class definition.
        /// </summary>
        public virtual void addType(String iTypename, ClassDef iClassdef, Vector iChildlistnames)
        {
            if (iClassdef != null) _classdefs.put(iTypename, iClassdef);
            if (iChildlistnames != null) _childlistnames.put(iTypename, iChildlistnames);
        }
        public virtual IPDReplica getContainer() { return _container; }
        public virtual ClassDef getClassdef(String iTypename) { return (ClassDef) _classdefs.get(iTypename); }
        public virtual Vector getChildlistnames(String iTypename) { return (Vector) _childlistnames.get(iTypename); }
        public virtual bool hasClassdefs()     { return !_classdefs.isEmpty(); }
        public virtual bool hasChildlistnames(){ return !_childlistnames.isEmpty(); }
        /// <summary>
        /// Computes the parent only on the first call: a type whose base class is reported as "doc"
        /// is stored as type→"doc", and later calls return "doc" from the table without asking the
        /// config manager.
        /// </summary>
        public virtual String addType(String type)
        {
            String parent = "";
            if (_inheritance.get(type) == null)
            {
                if (_classdefs.get(type) == null)
                {
                    ClassDef cldef = IPDPPRServicesReplica.getPropertiesClassDef(_connector, _container, type, this);
                    _classdefs.put(type, cldef);
                }
                parent = IPDPPRServicesUtil.getConfigManager().getBaseclassTypeName(_connector, type);
                _inheritance.put(type, parent);
            } else parent = (String) _inheritance.get(type);
            return parent;
        }
        /// <summary>
        /// Walks upward, each addType call returning the next parent, until a parent of length
        /// zero; a type already in the parent table is skipped without checking its ancestors.
        /// </summary>
        public virtual void addTypeHierarchy(String type)
        {
            if (_inheritance.get(type) == null)
                for (; type.Length > 0; type = addType(type)) ;

        }
        /// <summary>
        /// Returns null for a type never passed to addType(String); the select parser uses that
        /// null as the sign that the hierarchy is not loaded yet.
        /// </summary>
        public virtual String getParent(String type) { return (String) _inheritance.get(type); }

        // hashtables
        private Hashtable     _classdefs;
        private Hashtable     _childlistnames;
        private Hashtable     _inheritance; // child.. parent copy of hierarchy in cldef for performance reasons

        private IPDReplica _container; // keeps track of all built ClassDef's && attribs
        private IPDConnector _connector; // optional, for creation of typehierarchies via a connection on the fly
    }
}
