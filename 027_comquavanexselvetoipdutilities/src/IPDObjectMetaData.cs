using com.ms.vjsharp.lang;
using com.quavanex.selveto.ipdif;
using com.quavanex.selveto.pprwebbrowser.exception;
using com.quavanex.selveto.pprwebbrowser.ipd;
using System.Runtime.InteropServices;
using com.quavanex.pprgenericws;
using com.quavanex.catjsystem.catjsyreplica;

namespace com.quavanex.selveto.ipdutilities
{
	
	/// <summary>
	/// This class combines information about IPD and replica instances to speedup addressing of IPD
	/// objects from replica instances and vice versa.
	/// This makes the data generation in IPDPPRServicesIPD faster.
	/// </summary>
	public  class IPDObjectMetaData
	{
		
		private static IPDConfigurationManager _configMng = IPDPPRServicesUtil.getConfigManager();
        // buffer for type/ergoobjectconfiguration relations
		private static java.util.Hashtable _mapRelation = new java.util.Hashtable();

		private IPDConnector _connector;
		private IPDBaseDataObject _bdo;
		private IPDReplica _container;
		private IPDInstance _instance;
		private bool _created;
		private int _arrayIndex;
		private java.util.Vector _children;
		private int _depth;
		private IPDBaseDataObject _project;
		private IPDObjectMetaData _parent;
		private bool _isRelation;
		private bool _relationHasBeenChecked;
		
		/// <summary>
		/// constructor
		/// 
		/// Entry Point for structure generation only!
		/// </summary>
		/// <param name="connector"> </param>
		/// <param name="container"> </param>
		/// <param name="instance"> </param>
		/// <param name="project"> </param>
		/// <param name="depth"> </param>
		/// <exception cref="PPRIPDAttributeNotFoundException"> </exception>
		/// <exception cref="PPRIPDObjectNotFoundException"> </exception>
		/// <exception cref="PPRReplicaInvalidStartObjectException"> </exception>
		/// <exception cref="PPRIPDException"> </exception>
		//@throws PPRIPDAttributeNotFoundException,PPRIPDObjectNotFoundException,PPRReplicaInvalidStartObjectException,PPRIPDException
		public IPDObjectMetaData(IPDConnector connector, IPDReplica container, IPDInstance instance, IPDBaseDataObject project, int depth)
		{
			_project = null;
			_connector = connector;
			_container = container;
			_instance = instance;
			_project = project;
			_depth = depth;
			
			_bdo = null;
			_parent = null;
			_created = false;
			_arrayIndex = -1; // not assigned yet
			_children = new java.util.Vector();
			// The relation flag is computed lazily on first isRelation() call and then cached;
			// both flags start false so the first call always evaluates.
			_isRelation = _relationHasBeenChecked = false;
			// Runs in the constructor, so a missing start object fails construction; any other
			// missing object leaves _bdo null for later creation.
			lookupBdo();
		}
		
		/// <summary>
		/// constructor
		/// 
		/// Entry Point for attributes generation only!
		/// </summary>
		/// <param name="instance"> </param>
		/// <param name="parent"> </param>
		/// <exception cref="PPRIPDAttributeNotFoundException"> </exception>
		/// <exception cref="PPRIPDObjectNotFoundException"> </exception>
		/// <exception cref="PPRReplicaInvalidStartObjectException"> </exception>
		/// <exception cref="PPRIPDException"> </exception>
		//@throws PPRIPDAttributeNotFoundException,PPRIPDObjectNotFoundException,PPRReplicaInvalidStartObjectException,PPRIPDException
		public IPDObjectMetaData(IPDInstance instance, IPDObjectMetaData parent)
		{
			_project = null;
			_container = parent._container;
			_instance = instance;
			_parent = parent;
			_connector = parent.getConnector();
			_project = parent.getProject();
			// Children sit one level below their parent, so only the structure entry built with
			// depth 0 reads the project from its own bdo.
			_depth = parent.getDepth() + 1;
			
			_bdo = null;
			_created = false;
			_arrayIndex = -1; // not assigned yet
			_children = new java.util.Vector();
			_isRelation = _relationHasBeenChecked = false;
			lookupBdo();
		}
		
		
		public virtual IPDConnector getConnector()
		{
			return _connector;
		}
		
		public virtual IPDBaseDataObject getProject()
		{
			return _project;
		}
		
		public virtual IPDObjectMetaData getParent()
		{
			return _parent;
		}
		
		/// <returns> The IPD bdo for the current part of the structure. Can be null. </returns>
		public virtual IPDBaseDataObject getBdo()
		{
			return _bdo;
		}
		
		/// <returns> The replica object of the current part of the structure. </returns>
		public virtual IPDReplica getReplica()
		{
			return _container;
		}
		
		/// <returns> The replica instance of the current part of the structure. </returns>
		public virtual IPDInstance getInstance()
		{
			return _instance;
		}
		
		/// <returns> Whether the bdo has already been created, which depends on its parents. </returns>
		public virtual bool hasBeenCreated()
		{
			return _created;
		}
		
		/// <returns> A vector of the ids of the (potential) children in the structure. </returns>
		public virtual java.util.Vector getChildIds()
		{
			return _children;
		}
		
		/// <returns> The index of the this element at its parent's array of children. </returns>
		public virtual int getArrayIndex()
		{
			return _arrayIndex;
		}
		
		/// <returns> The depth of this structure entry. </returns>
		public virtual int getDepth()
		{
			return _depth;
		}
		
		/// <returns> The internal id generated for the current part of the structure. </returns>
		public virtual string getInstanceId()
		{
			return _container.getID(_instance);
		}
		
		/// <returns> The class name of a replica instance. </returns>
		public virtual string getType()
		{
			return _instance.getClassDef().getName();
		}
		
		/// <returns> Whether an instance is marked as "delete" in an updatereplay. </returns>
		public virtual bool toBeDeleted()
		{
			try
			{
				// The replica returns a boxed java.lang.Integer; a missing value or any mode other
				// than delete counts as not deleted.
				java.lang.Integer mode = (java.lang.Integer) _container.getValue(_instance, "__updatemode");
				return (mode != null && mode.Equals((object)WSArgConstants.UPDATEMODE_DELETE)); //$NON-NLS-1$
			}
			catch (PPRReplicaAttributeNotFoundException e)
			{
				// Attribute does not exist
				return false;
			}
		}

        /// <summary>
        /// Checks if an instance is a relation object.
        /// </summary>
        /// <returns> Whether the instance is a relation object. </returns>
        //@throws PPRIPDException,PPRIPDNoServerException
        public virtual bool isRelation()
        {
            return checkRelation();
        }

        
        
        /// <returns> Whether an instance is a startpoint aka startobject. </returns>
        public virtual bool isStartPoint()
        {
            string Type = _instance.getClassDef().getName();
            return StringImpl.equals(Type, "startobjects");
        }

        /// <summary>
        /// Adds a child id to this structure entry, if it is not already there.
        /// </summary>
        /// <param name="id"> The id to be added. </param>
        /// <returns> Whether the child has been added. </returns>
        public virtual bool addChild(string id)
        {
            bool result = false;
            if (id != null && !_children.contains(id))
            {
                _children.addElement(id);
                result = true;
            }
            return result;
        }

        /// <summary>
        /// Returns the replica instances of this structure entry's children.
        /// </summary>
        /// <returns> A vector of replica instances of this structure entry's children. </returns>
        //@throws PPRReplicaMultipleInstancesException,PPRIPDException,PPRIPDNoServerException
        public virtual java.util.Vector getChildren()
        {
            java.util.Vector vec = new java.util.Vector();
            AttributeDefList attribs = _instance.getClassDef().getAttributes();
            // Child ids are recorded only on the first call, while the id vector is still empty;
            // later calls return instances without adding duplicates.
            bool fillin_child_ids = _children.isEmpty();
            if (!isRelation())
            {
                // cannot happen!
                if (attribs != null)
                {
                    for (int i = 0; i < attribs.getCount(); i++)
                    {
                        AttributeDef attrib = attribs.getItem(i);
                        // Compares references, not contents, so this matches only when both names
                        // are the same string instance.
                        if ((object)AttributeType.Relationship.getName() == (object)attrib.getAttributeType().getName())
                        {
                            try
                            {
                                // A missing relationship attribute on one instance is logged and
                                // skipped so the remaining attributes are still collected.
                                addInstances(vec, attrib.getName(), fillin_child_ids);
                            }
                            catch (PPRReplicaAttributeNotFoundException ignore)
                            {
                                ignore.printStackTrace();
                            }
                        }
                    }
                }
            }
            else
            {
                // relationobjecttarget is a multi-attribute!
                try
                {
                    // A relation entry takes its single child only from relationobjecttarget;
                    // addInstances rejects more or fewer than one value.
                    addInstances(vec, "relationobjecttarget", fillin_child_ids);
                }
                catch (PPRReplicaAttributeNotFoundException ignore)
                {
                    ignore.printStackTrace();
                }
            }
            return vec;
        }
        
        /// <summary>
        /// Set bdo as the new bdo.
        /// 
        /// Sets bdo as the new bdo for this structure entry, only if it is not already
        /// assigned.
        /// </summary>
        /// <param name="bdo"> The new bdo. </param>
        /// <returns> Whether the bdo was set. </returns>
        public virtual bool setBdo(IPDBaseDataObject bdo)
        {
            bool result = false;
            // First assignment wins: a null bdo or a second call leaves the entry unchanged and
            // returns false, and a successful set also marks the entry as created.
            if (bdo != null && _bdo == null)
            {
                _bdo = bdo;
                _created = true;
                result = true;
            }
            return result;
        }
        
        
        /// <returns> The identifier of the current part of the structure, which
        ///  is:  currently the id </returns>
        //@throws PPRIPDException
        public virtual Identifier getObjectId()
        {
            Identifier result = null;
            if (_bdo != null)
            {
                result = new Identifier();
                // The identifier bytes come from the bdo id string; with no bdo the result stays
                // null rather than an empty identifier.
                result.setIdentifier(StringImpl.getBytes(_bdo.getId()));
            }
            return result;
        }

        
        /// <summary>
        /// Determines the current part of the structure, i.e. retrieves the respective id
        /// from the replica and looks up the related bdo.
        /// </summary>
        /// <exception cref="PPRIPDObjectNotFoundException"> </exception>
        /// <exception cref="PPRIPDAttributeNotFoundException"> </exception>
        /// <exception cref="PPRReplicaInvalidStartObjectException"> </exception>
        /// <exception cref="PPRIPDException"> </exception>
        //@throws PPRIPDObjectNotFoundException,PPRIPDAttributeNotFoundException,PPRReplicaInvalidStartObjectException,PPRIPDException
        private void lookupBdo()
        {
            string instanceID = getInstanceId();
            try
            {
                _bdo = _connector.findBdoById(instanceID);
                // Only the root entry reads ergoproject; a COM failure there keeps the project
                // passed to the constructor.
                if (_depth == 0)
                {
                    try
                    {
                        // Throws if _bdo is null, which the lookup above does not rule out.
                        _project = (IPDBaseDataObject)_bdo.getAttribute("ergoproject");
                    }
                    catch (COMException ignore)
                    {
                    }
                }
            }
            catch (PPRIPDObjectNotFoundException e)
            {
                // A non-start instance without a database object is not an error here; it is
                // expected to be created later and setBdo fills it in.
                if (isStartPoint())
                {
                    throw new PPRIPDObjectNotFoundException("Startobject with id " + instanceID + " does not exist.");
                }
            }
        }


        
        /// <summary>
        /// Adds child replica instances from attributes (`key`) to a vector.
        /// </summary>
        /// <param name="vec"> The vectors to which the child instances will be added. </param>
        /// <param name="key"> The attribute containing child instance information. </param>
        /// <param name="fillin"> When true, the ids will be added to this structure entry, too. </param>
        //@throws PPRReplicaMultipleInstancesException,PPRIPDException,PPRIPDNoServerException,PPRReplicaAttributeNotFoundException
        private void addInstances(java.util.Vector vec, string key, bool fillin)
        {
            // Any value that is not an instance array, including null, adds nothing.
            System.Object instValue = _container.getValue(_instance, key);
            if (!(instValue is IPDInstance[]))
                return ;
            IPDInstance[] instances = (IPDInstance[])instValue;
            if (instances != null)
                if (isRelation())
                    if (1 == instances.Length)
                    {
                        vec.addElement(instances[0]);
                        if (fillin)
                            addChild(_container.getID(instances[0]));
                    }
                    else
                        throw new PPRReplicaMultipleInstancesException(key);
                else
                {
                    for (int i = 0; i < instances.Length; i++)
                    {
                        vec.addElement(instances[i]);
                        if (fillin)
                            addChild(_container.getID(instances[i]));
                    }
                }
        }
        
        /// <summary>
        /// Checks if the current part of the structure refers to a relation object.
        /// </summary>
        /// <returns> Whether the current part of the structure refers to a relation
        /// object. </returns>
        //@throws PPRIPDException,PPRIPDNoServerException
        private bool checkRelation()
        {
            // Set before any lookup, so a failure part way through the query still leaves the
            // result cached as false.
            if (_relationHasBeenChecked)
            {
                return _isRelation;
            }
            _isRelation = false;
            _relationHasBeenChecked = true;
            // A start object, and any child of a relation, is never a relation; _parent is
            // dereferenced here, so the root entry must be a start object.
            if (StringImpl.equals(getType(), "startobjects") || _parent.isRelation())
            {
                return _isRelation;
            }
            string PType = getParentType();
            // The relation names are cached in a static table shared by all entries, per project
            // and parent type, since each project's plan type can name its own configuration type.
            string key = (_project == null ? "" : _project.getId()) + "|" + PType;
            if (!_mapRelation.containsKey(key))
            {
                string relationConfigTypeName = PType;
                IPDQuery subQuery = _connector.getNewQuery();
                IPDQuery query = _connector.getNewQuery();
                subQuery.setSearchTable("ergoplantype");
                // Finds the master plan type with the parent's name, then the plan type of the
                // current project derived from it, to get the project's configtypename.
                subQuery.setSearchAttribute("name", IPDQuery_Fields.SO_Equal, PType, IPDQuery_Fields.SC_And);
                subQuery.setSearchAttribute("master", IPDQuery_Fields.SO_Equal, null, IPDQuery_Fields.SC_NoCatenation);
                query.setSearchTable("ergoplantype");
                query.setSubQuery("master", IPDQuery_Fields.SO_Equal, subQuery, IPDQuery_Fields.SC_And);
                query.setSearchAttribute("ergoproject", IPDQuery_Fields.SO_Equal, _project, IPDQuery_Fields.SC_NoCatenation);
                java.util.Enumeration result = query.getSearchResult();
                // Without a matching project plan type the parent type name itself is used as the
                // configuration type.
                if (result.hasMoreElements())
                {
                    IPDBaseDataObject pob = (IPDBaseDataObject)result.nextElement();
                    if (pob != null)
                    {
                        relationConfigTypeName = (string)pob.getAttribute("configtypename");
                    }
                }
                java.util.Vector rels = getConfigMng().getRelationNamesOfType(_connector, relationConfigTypeName);
                // A null result is cached too, and then the type is treated as not a relation.
                _mapRelation.put(key, rels);
            }
            if (_mapRelation.containsKey(key))
            {
                java.util.Vector rels = (java.util.Vector)_mapRelation.get(key);
                if (rels != null)
                    _isRelation = rels.contains(getType());
            }
            return _isRelation;
        }
        
        /// <returns> Parents type name. </returns>
        //@throws PPRIPDException
        private string getParentType()
        {
            string result = _parent.getType();
            //EnoviaRoot can't be used in type queries...
            if (StringImpl.equals(result, "startobjects"))
            {
                // The start object's replica class name cannot be queried, so the type of its
                // database object stands in for it.
                result = _parent.getBdo().getTypeName();
            }
            return result;
        }

        private static IPDConfigurationManager getConfigMng()
        {
            return _configMng;
        }
    }
}
