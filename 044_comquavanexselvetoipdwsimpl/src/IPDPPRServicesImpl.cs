/*
 * Serves object requests against an IPD connector and writes the results into replica containers:
 * lookup by identifier, queries, creation and deletion, relation expansion, lock updates, type and
 * attribute definitions, and document streaming. An identifier can be a plain object id, an
 * "owner@view" pair, a folder id with more than two "@"-separated parts, or a VPM id, which is
 * treated as an instance id when it starts with "+". The lookup methods try findBdoById first and
 * fall back to the other forms when it throws PPRIPDObjectNotFoundException. Expansion runs
 * expandObjectsInternal, then expandObjectInternal, expandObjectRecursive and expandObjectJob, and
 * every start object and level writes into one shared result replica. Success is reported through
 * the Constants status values, while many failures leave as exceptions.
 */
namespace com.quavanex.selveto.ipdwsimpl {
    [com.ms.vjsharp.cor.JavaInterfaces("1;com/quavanex/selveto/ipdutilities/Constants;")]
    public partial class IPDPPRServicesImpl : com.quavanex.selveto.ipdutilities.Constants {
        /// <summary>
        /// Trace writer for this class. queryObjectsInternal uses it to log the preprocessed query
        /// string.
        /// </summary>
        private static com.quavanex.catjsystem.CATTrace _trace = com.quavanex.selveto.ipdutilities.IPDUtilities.getTrace(typeof(IPDPPRServicesImpl));

        /// <summary>
        /// Resolves one identifier to zero or more objects and adds each object, together with its
        /// "To"-direction related objects, to the holder's replica. If the direct lookup fails, the
        /// identifier is split on "@" to decide between a folder, an owner@view pair and a VPM
        /// lookup.
        /// </summary>
        public static com.quavanex.pprgenericws.Status getObjectInternal(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, com.quavanex.pprgenericws.Identifier iObjectIdentifier, com.quavanex.selveto.ipdutilities.IPDSelectParser selparser, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oResults) {
            com.quavanex.pprgenericws.Status status = com.quavanex.selveto.ipdutilities.Constants.STATUS_OK;
            // An existing replica in the holder is kept rather than replaced. This lets
            // getObjectsInternal collect several identifiers into one replica, because it passes
            // the same holder on each call.
            if (oResults.getValue() == null) oResults.setValue(new com.quavanex.catjsystem.catjsyreplica.Replica(""));
            // The wrapper is built on the holder's replica, which is the replica the caller reads
            // back, and every addObject and addFolder call below writes through it.
            com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica replica = new com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica(oResults.getValue());
            java.util.Vector objects = new java.util.Vector();
            try {
                // Tries the direct id lookup first. The catch below only handles the not-found
                // case, so any other exception from this call leaves the method.
                com.quavanex.selveto.ipdif.IPDBaseDataObject found = ipdConnector.findBdoById(iObjectIdentifier);
                objects.addElement(found);
            } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRIPDObjectNotFoundException) {
                string identifier = com.ms.vjsharp.lang.StringImpl.createString(iObjectIdentifier.getIdentifier());
                // StringTokenizer skips empty tokens, so "A@@B" counts as 2 tokens. Examples:
                // "O1@v@F@x" gives 4 tokens and is treated as a folder, "O1@v" gives 2 and uses
                // owner O1, and "X" gives 1 and goes to the VPM search.
                java.util.StringTokenizer tokens = new java.util.StringTokenizer(identifier, "@");
                // A folder identifier adds a folder instance straight to the replica and puts
                // nothing into objects, so the loop after the catch does nothing for it.
                if (2 < tokens.countTokens()) com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.addFolder(ipdConnector, identifier, selparser, replica); else if (1 < tokens.countTokens()) {
                    string objectId = (string)tokens.nextElement();
                    // Only the owner part before the first "@" is looked up and the view part is
                    // dropped. If this lookup fails too, its exception leaves the method.
                    com.quavanex.selveto.ipdif.IPDBaseDataObject owner = ipdConnector.findBdoById(objectId);
                    objects.addElement(owner);
                } else {
                    java.util.Enumeration vpmObjects = null;
                    // A leading "+" selects the VPM instance-id search. Any other string is
                    // searched as a VPM id. Both searches use the connector's current query.
                    if (com.ms.vjsharp.lang.StringImpl.startsWith(identifier, "+")) vpmObjects = ipdConnector.findBdoEnumByVpmInstanceId(ipdConnector.getQuery(), identifier); else vpmObjects = ipdConnector.findBdoEnumByVpmId(ipdConnector.getQuery(), identifier);
                    if (!vpmObjects.hasMoreElements()) {
                        // Rethrows the original not-found exception when the VPM search also
                        // returns nothing, so the caller sees the same error as for an unknown
                        // plain id.
                        throw;
                    }
                    while (vpmObjects.hasMoreElements()) objects.addElement(vpmObjects.nextElement());
                }
            }
            // Each collected object is added with its related objects in the "To" direction. The
            // two null vectors mean addRelatedObject is not asked to collect anything for further
            // expansion.
            java.util.Enumeration elements = objects.elements();
            while (elements.hasMoreElements()) {
                com.quavanex.selveto.ipdif.IPDBaseDataObject bdo = (com.quavanex.selveto.ipdif.IPDBaseDataObject)elements.nextElement();
                com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance instance = com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.addObject(ipdConnector, bdo, selparser, replica);
                com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.addRelatedObject(ipdConnector, bdo, instance, new com.quavanex.pprgenericws.DirEnum("To"), selparser, replica, (java.util.Vector)null, (java.util.Vector)null);
            }
            // status is never changed from STATUS_OK. When this method returns, it has succeeded,
            // and failures surface as exceptions.
            return status;
        }

        /// <summary>
        /// Runs getObjectInternal for each identifier with the same holder, so all objects
        /// accumulate in one replica. With an empty array the holder is not touched and STATUS_FAIL
        /// is returned.
        /// </summary>
        public static com.quavanex.pprgenericws.Status getObjectsInternal(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, com.quavanex.pprgenericws.Identifier[] iIdentifiers, com.quavanex.selveto.ipdutilities.IPDSelectParser selparser, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oResults) {
            com.quavanex.pprgenericws.Status status = com.quavanex.selveto.ipdutilities.Constants.STATUS_FAIL;
            for (int index = 0; index < iIdentifiers.Length; index++) {
                status = getObjectInternal(ipdConnector, iIdentifiers[index], selparser, oResults);
                // A non-OK status clears the holder so the caller gets no partial replica. Because
                // getObjectInternal only returns STATUS_OK, it is an exception that would end this
                // loop early.
                if (status != com.quavanex.selveto.ipdutilities.Constants.STATUS_OK) {
                    oResults.setValue((com.quavanex.catjsystem.catjsyreplica.Replica)null);
                    break;
                }
            }
            return status;
        }

        /// <summary>
        /// Answers a select expression in one of three ways: the two keywords GET_PROJECT_LIST and
        /// GET_PROJECT_ROOT read the project root, and any other value is parsed as a query.
        /// StartRange and EndRange are not read here.
        /// </summary>
        public static com.quavanex.pprgenericws.Status queryObjectsInternal(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, com.quavanex.selveto.ipdutilities.IPDTypeCache ipdTypeCache, com.quavanex.pprgenericws.SelectExpression iSelectExpression, int StartRange, int EndRange, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oResults) {
            com.quavanex.pprgenericws.Status status = com.quavanex.selveto.ipdutilities.Constants.STATUS_FAIL;
            string selectValue = iSelectExpression.getValue();
            // Each call starts a new replica in the holder and discards anything already there,
            // unlike getObjectInternal, which reuses the existing one.
            oResults.setValue(new com.quavanex.catjsystem.catjsyreplica.Replica("QUERY_OBJECTS"));
            com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica replica = new com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica(oResults.getValue());
            // Lists the children of the project root as basic objects under a class def named
            // after the keyword.
            if (com.ms.vjsharp.lang.StringImpl.equals(selectValue, "GET_PROJECT_LIST")) {
                com.quavanex.catjsystem.catjsyreplica.ClassDef listClassDef = com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.getBasicObjectClassDef(replica, "GET_PROJECT_LIST");
                com.quavanex.selveto.ipdif.IPDBaseDataObject projectRoot = ipdConnector.getProjectRoot();
                com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.getChildrenAsBasicObjects(ipdConnector, replica, projectRoot, listClassDef, ipdTypeCache);
                status = com.quavanex.selveto.ipdutilities.Constants.STATUS_OK;
            } else if (com.ms.vjsharp.lang.StringImpl.equals(selectValue, "GET_PROJECT_ROOT")) {
                com.quavanex.catjsystem.catjsyreplica.ClassDef rootClassDef = com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.getBasicObjectClassDef(replica, "GET_PROJECT_ROOT");
                com.quavanex.selveto.ipdif.IPDBaseDataObject projectRoot = ipdConnector.getProjectRoot();
                com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.getProperties(ipdConnector, replica, projectRoot, rootClassDef);
                status = com.quavanex.selveto.ipdutilities.Constants.STATUS_OK;
            } else {
                // Any other expression is parsed, and the conditions it yields drive either the
                // connector's compiled query or a plain table search.
                com.quavanex.selveto.ipdutilities.IPDSelectParser parser = new com.quavanex.selveto.ipdutilities.IPDSelectParser(ipdConnector, ipdTypeCache, iSelectExpression);
                java.util.Hashtable conditions = parser.preprocessConditions();
                // Logs the preprocessed query string that the parser stores under the "STR0" key
                // of the conditions.
                _trace.println(new java.lang.StringBuffer().append("Preprocessed query: ").append(conditions.get("STR0")).ToString());
                java.util.Enumeration results = null;
                com.quavanex.selveto.ipdif.IPDQuery query;
                string[] types;
                int typeIndex;
                types = parser.extractTypesArray();
                // The compiled query names the searched type under "entity" (IPDConnector.queryObjects).
                if (types.Length > 0) conditions.put("entity", types[0]);
                // A non-empty where clause sends the conditions to the connector's compiled query.
                // With no where clause, a fresh query is reset and every extracted type is added
                // as a search table, so all objects of those types are returned.
                if (com.ms.vjsharp.lang.StringImpl.length(parser.extractWhereClause()) > 0) results = ipdConnector.queryObjects(conditions); else {
                    query = ipdConnector.getNewQuery();
                    query.resetSearch(0);
                    types = parser.extractTypesArray();
                    // setSearchTable is called once per type on the same query. For types {T1,
                    // T2}, both tables are set before getSearchResult runs.
                    for (typeIndex = 0; typeIndex < types.Length; typeIndex++) query.setSearchTable(types[typeIndex]);
                    results = query.getSearchResult();
                }
                // The general path swaps in a second new replica, so the caller receives the one
                // named "internally created", and the QUERY_OBJECTS replica created above is
                // dropped for this case.
                oResults.setValue(new com.quavanex.catjsystem.catjsyreplica.Replica("internally created"));
                com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica resultReplica = new com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica(oResults.getValue());
                status = com.quavanex.selveto.ipdutilities.Constants.STATUS_OK;
                // Null entries in the search result are skipped, and each other object is added
                // with only the attributes the parser selects.
                while (results.hasMoreElements()) {
                    com.quavanex.selveto.ipdif.IPDBaseDataObject bdo = (com.quavanex.selveto.ipdif.IPDBaseDataObject)results.nextElement();
                    if (bdo != null) com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.addObject(ipdConnector, bdo, parser, resultReplica);
                }
            }
            // Every branch sets STATUS_OK, so STATUS_FAIL is never returned here, and errors
            // arrive as exceptions.
            return status;
        }

        /// <summary>
        /// Creates a new object from the fields of a replica instance, links it under its father,
        /// copies the instance's attributes onto it and commits. Any exception before the commit
        /// rolls the transaction back.
        /// </summary>
        public static com.quavanex.pprgenericws.Status createObjectInternal(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica ioContainer, com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance iInstance, com.quavanex.pprgenericws.IdentifierHolder oObjectIdentifier) {
            // succeeded and status together decide between commit and rollback in the finally
            // block, and between OK and FAIL on return.
            com.quavanex.pprgenericws.Status status = com.quavanex.selveto.ipdutilities.Constants.STATUS_OK;
            bool succeeded = false;
            try {
                com.quavanex.selveto.ipdif.IPDBaseDataObject father = null;
                try {
                    // The father id, the relation name and the object type are all read from the
                    // "createobject_" fields of iInstance.
                    father = ipdConnector.findBdoById((string)ioContainer.getValue(iInstance, "createobject_fatherid"));
                } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException) {
                    // Any IPD error during the father lookup is reported as not-found, carrying
                    // the requested father id.
                    throw new com.quavanex.selveto.pprwebbrowser.exception.PPRIPDObjectNotFoundException((string)ioContainer.getValue(iInstance, "createobject_fatherid"));
                }
                // The child is created through the father's "ergoproject" object and only then
                // attached to the father. The same relation name is used for both newChild and
                // addChild.
                com.quavanex.selveto.ipdif.IPDBaseDataObject project = (com.quavanex.selveto.ipdif.IPDBaseDataObject)father.getAttribute("ergoproject");
                string relation = (string)ioContainer.getValue(iInstance, "createobject_fatherrelation");
                com.quavanex.selveto.ipdif.IPDBaseDataObject child = project.newChild(relation, (string)ioContainer.getValue(iInstance, "createobject_objecttype"));
                father.addChild(relation, child);
                com.quavanex.pprgenericws.Identifier identifier = new com.quavanex.pprgenericws.Identifier();
                string childId = child.getId();
                // The new object's id string is turned into the byte form that Identifier carries.
                identifier.setIdentifier(com.ms.vjsharp.lang.StringImpl.getBytes(childId));
                // The identifier is handed back before the commit. A failed commit clears it again
                // and returns STATUS_FAIL.
                oObjectIdentifier.setValue(identifier);
                // Errors from copying the instance attributes onto the new object are ignored, so
                // the object is still committed even if some attributes were not set.
                try {
                    com.quavanex.selveto.ipdutilities.IPDPPRServicesIPD.setBdoAttributesFromInstance(ipdConnector, iInstance, child);
                } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRReplicaException) {
                }
                // This is reached only when every step above succeeded. An exception before it
                // leaves succeeded false, the finally block rolls back, and the exception
                // continues to the caller.
                succeeded = true;
            } finally {
                if (succeeded) {
                    try {
                        // A failed commit is not rethrown. The method returns STATUS_FAIL instead,
                        // with the identifier that was handed back earlier cleared again.
                        ipdConnector.commitTransaction();
                    } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException) {
                        status = com.quavanex.selveto.ipdutilities.Constants.STATUS_FAIL;
                        oObjectIdentifier.setValue((com.quavanex.pprgenericws.Identifier)null);
                    }
                } else ipdConnector.rollbackTransaction();
            }
            return status;
        }

        /// <summary>
        /// Expands one start instance along each relation in iRelationName and recurses into the
        /// collected children. A level count of 0 stops at once, a positive count is decremented
        /// per level, and a negative count is never decremented, so it expands without a level
        /// limit.
        /// </summary>
        public static com.quavanex.pprgenericws.Status expandObjectRecursive(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance iStartObjectInstance, com.quavanex.selveto.ipdif.IPDBaseDataObject iStartObjectBDO, string iRelationName, com.quavanex.pprgenericws.DirEnum iDirection, com.quavanex.selveto.ipdutilities.IPDSelectParser selparser, int iRemainingLevels, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica ioResult) {
            com.quavanex.pprgenericws.Status status = com.quavanex.selveto.ipdutilities.Constants.STATUS_OK;
            // Example: iRemainingLevels 2 expands the start object's children with 1 left, those
            // children expand theirs with 0 left, and the grandchildren's calls return here at
            // once. That gives two levels of expansion.
            if (iRemainingLevels == 0) return status; else {
                if (iRemainingLevels > 0) iRemainingLevels += -1;
                // Several relations may be joined with "|". Each one is expanded in turn, and
                // every recursive call gets the whole list again.
                java.util.StringTokenizer relations = new java.util.StringTokenizer(iRelationName, "|");
                while (relations.hasMoreElements()) {
                    string relation = relations.nextElement().ToString();
                    // "To" results are stored under "relation_<name>", for example
                    // "relation_parent-child".
                    string relationAttribute = new java.lang.StringBuffer().append("relation_").append(relation).ToString();
                    if (com.ms.vjsharp.lang.StringImpl.equals(iDirection.getDirection(), "From")) {
                        // "From" swaps in the inverse relation and uses "backrelation_<inverse>".
                        // For example, "parent-child" becomes "child-parent" and the attribute
                        // becomes "backrelation_child-parent".
                        relation = inverseRelation(relation);
                        relationAttribute = new java.lang.StringBuffer().append("backrelation_").append(relation).ToString();
                        // A relation with no inverse ends the whole method here, so any relations
                        // after it in the "|" list are not expanded in this direction.
                        if (relation == null || com.ms.vjsharp.lang.StringImpl.length(relation) == 0) return status;
                    }
                    // children collects the instances linked to the start instance. childInstances
                    // and childObjects are parallel lists of the instances and objects to recurse
                    // into, filled by expandObjectJob.
                    java.util.Vector children = new java.util.Vector();
                    java.util.Vector childInstances = new java.util.Vector();
                    java.util.Vector childObjects = new java.util.Vector();
                    expandObjectJob(ipdConnector, iStartObjectInstance, iStartObjectBDO, relation, relationAttribute, iDirection, selparser, children, childInstances, childObjects, ioResult);
                    if (children.size() > 0) {
                        // The collected children are attached to the start instance under the
                        // relation attribute before recursion, so deeper levels add to a replica
                        // that already holds this link.
                        com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.addChildrenToInstance(ioResult, iStartObjectInstance, children, relationAttribute);
                        // The loop is bounded by childObjects and reads childInstances at the same
                        // index, which depends on both lists being filled in step.
                        for (int index = 0; index < childObjects.size(); index++) {
                            com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance childInstance = (com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance)childInstances.elementAt(index);
                            com.quavanex.selveto.ipdif.IPDBaseDataObject childObject = (com.quavanex.selveto.ipdif.IPDBaseDataObject)childObjects.elementAt(index);
                            // Entries where either the object or the instance is null are not
                            // expanded further. Each other entry recurses with the already
                            // decremented level count and the same direction.
                            if (childObject != null && childInstance != null) expandObjectRecursive(ipdConnector, childInstance, childObject, iRelationName, iDirection, selparser, iRemainingLevels, ioResult);
                        }
                    }
                }
                return status;
            }
        }

        /// <summary>
        /// Expands a single relation of one start object, adding the related instances to ioResult
        /// and to oAllChildren. Some relation names have dedicated handling, and any other name is
        /// read as a child list of the start object. Only some branches also fill the two recursion
        /// vectors.
        /// </summary>
        public static com.quavanex.pprgenericws.Status expandObjectJob(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance iStartObjectInstance, com.quavanex.selveto.ipdif.IPDBaseDataObject iStartObjectBDO, string iRelation, string iRelattribute, com.quavanex.pprgenericws.DirEnum iDirection, com.quavanex.selveto.ipdutilities.IPDSelectParser selparser, java.util.Vector oAllChildren, java.util.Vector oAllChildrenObjInsts, java.util.Vector oAllChildrenObjBDOs, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica ioResult) {
            com.quavanex.pprgenericws.Status status = com.quavanex.selveto.ipdutilities.Constants.STATUS_OK;
            // Looks up an instance already in the replica that has the same ID as the start
            // instance.
            com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance existing = ioResult.getIPDInstance(ioResult.getID(iStartObjectInstance), "");
            // If that instance already holds a non-null value for this relation attribute, the
            // value is copied to the start instance and nothing is expanded. An object reached
            // twice is therefore expanded only once.
            if (existing != null && ioResult.hasAttribute(existing.getClassDef().getName(), iRelattribute) && ioResult.getValue(existing, iRelattribute) != null) {
                com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.copyValue(ioResult, existing, iStartObjectInstance, iRelattribute);
                return status;
            } else {
                // "parent-child" gets its child list names from the config manager. A real start
                // object uses the object-based lookup, and a null object marks a folder.
                if (com.ms.vjsharp.lang.StringImpl.equals(iRelation, "parent-child")) {
                    string viewName = "";
                    java.util.Vector childListNames = null;
                    if (iStartObjectBDO != null) {
                        // For an ID such as "O1@v", the second token "v" becomes the view name. An
                        // ID without "@" keeps the view name empty.
                        java.util.StringTokenizer idTokens = new java.util.StringTokenizer(ioResult.getID(iStartObjectInstance), "@");
                        if (1 < idTokens.countTokens()) {
                            idTokens.nextElement();
                            viewName = (string)idTokens.nextElement();
                        }
                        childListNames = com.quavanex.selveto.ipdutilities.IPDPPRServicesUtil.getConfigManager().getChildListNamesOfObject(ipdConnector, iStartObjectBDO, viewName, (short)2);
                    } else {
                        java.util.StringTokenizer folderTokens = new java.util.StringTokenizer(ioResult.getID(iStartObjectInstance), "@");
                        string ownerId = (string)folderTokens.nextElement();
                        viewName = (string)folderTokens.nextElement();
                        string folderName = (string)folderTokens.nextElement();
                        folderTokens.nextElement();
                        // The owner object replaces the null start object so that the child list
                        // loop below can read its children.
                        iStartObjectBDO = ipdConnector.findBdoById(ownerId);
                        childListNames = com.quavanex.selveto.ipdutilities.IPDPPRServicesUtil.getConfigManager().getChildListNamesOfFolder(ipdConnector, ownerId, folderName, viewName, (short)2);
                    }
                    java.util.Enumeration names = childListNames.elements();
                    while (names.hasMoreElements()) {
                        string childListName = names.nextElement().ToString();
                        // A child list name containing "@" is a folder. It is added to
                        // oAllChildren only and not to the recursion vectors, so it is not
                        // expanded further here.
                        if (com.ms.vjsharp.lang.StringImpl.indexOf(childListName, "@") >= 0) {
                            com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance folder = com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.addFolder(ipdConnector, childListName, selparser, ioResult);
                            oAllChildren.addElement(folder);
                        } else {
                            // Under an object of type "archivroot", the "worksystemcomponent" list
                            // is read from "systemelementsroot" instead.
                            if (com.ms.vjsharp.lang.StringImpl.equals(childListName, "worksystemcomponent") && com.ms.vjsharp.lang.StringImpl.equals(iStartObjectBDO.getTypeName(), "archivroot")) childListName = "systemelementsroot";
                            java.util.Enumeration childObjects = iStartObjectBDO.getChildren(childListName);
                            while (childObjects.hasMoreElements()) {
                                // Each child starts with the parent's view name. The class checks
                                // below can replace it with a fixed view for that child class.
                                string childViewName = viewName;
                                com.quavanex.selveto.ipdif.IPDBaseDataObject childObject = (com.quavanex.selveto.ipdif.IPDBaseDataObject)childObjects.nextElement();
                                com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance childInstance = com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.addObject(ipdConnector, childObject, selparser, ioResult);
                                if (com.ms.vjsharp.lang.StringImpl.equals(childInstance.getClassDef().getName(), "ergoplantypeset")) childViewName = "ergoexplorer-pts"; else if (com.ms.vjsharp.lang.StringImpl.equals(childInstance.getClassDef().getName(), "systemelementsroot")) childViewName = "ergoexplorer-library"; else if (com.ms.vjsharp.lang.StringImpl.equals(childInstance.getClassDef().getName(), "ergoplantypeset_wsc")) childViewName = "ergoexplorer-wscpts"; else if (com.ms.vjsharp.lang.StringImpl.equals(childInstance.getClassDef().getName(), "ergoplantypewsc")) childViewName = "ergoexplorer-library";
                                // The recursion vectors are passed to addRelatedObject, which is
                                // where this branch gets its entries for the next level.
                                com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.addRelatedObject(ipdConnector, childObject, childInstance, iDirection, selparser, ioResult, oAllChildrenObjInsts, oAllChildrenObjBDOs);
                                oAllChildren.addElement(childInstance);
                                // A child ID that has no "@" yet gets "@<view>" appended, for
                                // example "C7" with view "v" becomes "C7@v". IDs that already
                                // contain "@" are left unchanged. On a later level,
                                // expandObjectJob reads the view name from this ID.
                                if (!com.ms.vjsharp.lang.StringImpl.equals(childViewName, "") && com.ms.vjsharp.lang.StringImpl.indexOf(ioResult.getID(childInstance), "@") < 0) ioResult.setID(childInstance, new java.lang.StringBuffer().append(ioResult.getID(childInstance)).append("@").append(childViewName).ToString());
                            }
                        }
                    }
                } else if (com.ms.vjsharp.lang.StringImpl.equals(iRelation, "child-parent")) {
                    // Each parent is both linked to the start instance and queued for recursion,
                    // so a multi-level expansion climbs the parent chain.
                    java.util.Vector parents = ipdConnector.findParents(iStartObjectBDO);
                    java.util.Enumeration parentEnum = parents.elements();
                    while (parentEnum.hasMoreElements()) {
                        com.quavanex.selveto.ipdif.IPDBaseDataObject parent = (com.quavanex.selveto.ipdif.IPDBaseDataObject)parentEnum.nextElement();
                        com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance parentInstance = com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.addObject(ipdConnector, parent, selparser, ioResult);
                        oAllChildren.addElement(parentInstance);
                        oAllChildrenObjInsts.addElement(parentInstance);
                        oAllChildrenObjBDOs.addElement(parent);
                    }
                } else if (com.ms.vjsharp.lang.StringImpl.equals(iRelation, "impactedprocesses")) {
                    // Usages of the start object are limited to the parser's project, and only
                    // processes for which isDerivedFromClass2 returns non-zero are kept.
                    java.util.Enumeration usages = iStartObjectBDO.findUsage();
                    usages = filterForProject(usages, selparser);
                    while (usages.hasMoreElements()) {
                        com.quavanex.selveto.ipdif.IPDBaseDataObject process = (com.quavanex.selveto.ipdif.IPDBaseDataObject)usages.nextElement();
                        if (process.isDerivedFromClass2("XDOErgoCompProcessDefault") != 0) {
                            string processId = process.getId();
                            // A process that is already a start object reuses its instance. Only
                            // newly added instances have their owner converted.
                            com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance processInstance = ioResult.getIPDInstance(processId, "startobjects");
                            if (processInstance == null) {
                                processInstance = com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.addObject(ipdConnector, process, selparser, ioResult);
                                adaptUserToLCA(ipdConnector, ioResult, processInstance, "owner");
                            }
                            oAllChildren.addElement(processInstance);
                            oAllChildrenObjInsts.addElement(processInstance);
                            oAllChildrenObjBDOs.addElement(process);
                        }
                    }
                } else if (com.ms.vjsharp.lang.StringImpl.equals(iRelation, "impactedmboms")) {
                    // Keeps only the parents, within the project, whose "mbom" attribute reads as
                    // true. Each one is linked and queued for recursion in the same way as the
                    // processes above.
                    java.util.Vector parents = ipdConnector.findParents(iStartObjectBDO);
                    java.util.Enumeration parentEnum = parents.elements();
                    parentEnum = filterForProject(parentEnum, selparser);
                    while (parentEnum.hasMoreElements()) {
                        com.quavanex.selveto.ipdif.IPDBaseDataObject parent = (com.quavanex.selveto.ipdif.IPDBaseDataObject)parentEnum.nextElement();
                        object mbomFlag = parent.getAttribute("mbom");
                        if (com.quavanex.selveto.ipdutilities.Utilities.getAttributeBoolean(mbomFlag)) {
                            string parentId = parent.getId();
                            com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance parentInstance = ioResult.getIPDInstance(parentId, "startobjects");
                            if (parentInstance == null) {
                                parentInstance = com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.addObject(ipdConnector, parent, selparser, ioResult);
                                adaptUserToLCA(ipdConnector, ioResult, parentInstance, "owner");
                            }
                            oAllChildren.addElement(parentInstance);
                            oAllChildrenObjInsts.addElement(parentInstance);
                            oAllChildrenObjBDOs.addElement(parent);
                        }
                    }
                } else if (com.ms.vjsharp.lang.StringImpl.equals(iRelation, "changeorderbegin") || com.ms.vjsharp.lang.StringImpl.equals(iRelation, "changeorderend")) {
                    // Searches processes whose "changeorderbegin" or "changeorderend" attribute
                    // equals the start object, depending on the relation name.
                    com.quavanex.selveto.ipdif.IPDQuery query = ipdConnector.getNewQuery();
                    query.resetSearch(0);
                    query.setSearchTable("ergocompprocessdefault");
                    if (com.ms.vjsharp.lang.StringImpl.equals(iRelation, "changeorderbegin")) query.setSearchAttribute("changeorderbegin", com.quavanex.selveto.ipdif.IPDQuery_Fields.SO_Equal, iStartObjectBDO, com.quavanex.selveto.ipdif.IPDQuery_Fields.SC_NoCatenation); else query.setSearchAttribute("changeorderend", com.quavanex.selveto.ipdif.IPDQuery_Fields.SO_Equal, iStartObjectBDO, com.quavanex.selveto.ipdif.IPDQuery_Fields.SC_NoCatenation);
                    java.util.Enumeration processes = query.getSearchResult();
                    processes = filterForProject(processes, selparser);
                    // Only the first matching process is used. Any further matches are ignored.
                    if (processes.hasMoreElements()) {
                        com.quavanex.selveto.ipdif.IPDBaseDataObject process = (com.quavanex.selveto.ipdif.IPDBaseDataObject)processes.nextElement();
                        string processId = process.getId();
                        com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance processInstance = ioResult.getIPDInstance(processId, "startobjects");
                        if (processInstance == null) {
                            processInstance = com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.addObject(ipdConnector, process, selparser, ioResult);
                            adaptUserToLCA(ipdConnector, ioResult, processInstance, "owner");
                        }
                        oAllChildren.addElement(processInstance);
                        oAllChildrenObjInsts.addElement(processInstance);
                        oAllChildrenObjBDOs.addElement(process);
                    }
                } else if (com.ms.vjsharp.lang.StringImpl.equals(iRelation, "impactedactionproxies")) {
                    // Finds consumed relations whose target is a relationship that has the start
                    // object's internal id as its source or its target, joined with an OR.
                    string internalId = iStartObjectBDO.getInternalId();
                    com.quavanex.selveto.ipdif.IPDQuery consumedQuery = ipdConnector.getNewQuery();
                    consumedQuery.resetSearch(0);
                    consumedQuery.setSearchTable("relationship_cmc_consumed_relation");
                    com.quavanex.selveto.ipdif.IPDQuery relationshipQuery = ipdConnector.getNewQuery();
                    relationshipQuery.resetSearch(0);
                    relationshipQuery.setSearchTable("relationship");
                    relationshipQuery.setSearchAttribute("relationobjectsource", com.quavanex.selveto.ipdif.IPDQuery_Fields.SO_Equal, internalId, com.quavanex.selveto.ipdif.IPDQuery_Fields.SC_NoCatenation);
                    relationshipQuery.setSearchCatenation(com.quavanex.selveto.ipdif.IPDQuery_Fields.SC_Or);
                    relationshipQuery.setSearchAttribute("relationobjecttarget", com.quavanex.selveto.ipdif.IPDQuery_Fields.SO_Equal, internalId, com.quavanex.selveto.ipdif.IPDQuery_Fields.SC_NoCatenation);
                    consumedQuery.setSubQuery("relationobjecttarget", com.quavanex.selveto.ipdif.IPDQuery_Fields.SO_Equal, relationshipQuery, com.quavanex.selveto.ipdif.IPDQuery_Fields.SC_NoCatenation);
                    java.util.Enumeration consumedRelations = consumedQuery.getSearchResult();
                    consumedRelations = filterForProject(consumedRelations, selparser);
                    // Only the first consumed relation is followed, through its source mod
                    // statement to that statement's "actionproxy". The action proxy is linked but
                    // not queued for recursion.
                    if (consumedRelations.hasMoreElements()) {
                        com.quavanex.selveto.ipdif.IPDBaseDataObject consumedRelation = (com.quavanex.selveto.ipdif.IPDBaseDataObject)consumedRelations.nextElement();
                        string attributeName = "relationobjectsource";
                        com.quavanex.selveto.ipdif.IPDBaseDataObject modStatement = (com.quavanex.selveto.ipdif.IPDBaseDataObject)consumedRelation.getAttribute(attributeName);
                        attributeName = "actionproxy";
                        com.quavanex.selveto.ipdif.IPDBaseDataObject actionProxy = (com.quavanex.selveto.ipdif.IPDBaseDataObject)modStatement.getAttribute(attributeName);
                        string actionProxyId = actionProxy.getId();
                        com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance actionProxyInstance = ioResult.getIPDInstance(actionProxyId, "startobjects");
                        if (actionProxyInstance == null) actionProxyInstance = com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.addObject(ipdConnector, actionProxy, selparser, ioResult);
                        oAllChildren.addElement(actionProxyInstance);
                    }
                } else if (com.ms.vjsharp.lang.StringImpl.equals(iRelation, "consumedrelations") || com.ms.vjsharp.lang.StringImpl.equals(iRelation, "consumedobjects")) {
                    // "consumedrelations" and "consumedobjects" are handled identically. Each mod
                    // statement child of the start object is linked with its affected objects and
                    // consumed relations.
                    java.util.Enumeration modStatements = iStartObjectBDO.getChildren("modstatement");
                    modStatements = filterForProject(modStatements, selparser);
                    while (modStatements.hasMoreElements()) {
                        com.quavanex.selveto.ipdif.IPDBaseDataObject modStatement = (com.quavanex.selveto.ipdif.IPDBaseDataObject)modStatements.nextElement();
                        com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance modStatementInstance = com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.addObject(ipdConnector, modStatement, selparser, ioResult);
                        java.util.Vector modStatementInstances = new java.util.Vector();
                        modStatementInstances.addElement(modStatementInstance);
                        // Each mod statement is attached under "relation_modstatement" separately,
                        // as a one-element vector, while the loop runs.
                        com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.addChildrenToInstance(ioResult, iStartObjectInstance, modStatementInstances, new java.lang.StringBuffer().append("relation_").append("modstatement").ToString());
                        java.util.Vector affectedInstances = new java.util.Vector();
                        java.util.Vector consumedObjects = new java.util.Vector();
                        java.util.Enumeration affectedObjects = modStatement.getChildren("cmc_affected_manufacturing_object");
                        while (affectedObjects.hasMoreElements()) {
                            com.quavanex.selveto.ipdif.IPDBaseDataObject affectedObject = (com.quavanex.selveto.ipdif.IPDBaseDataObject)affectedObjects.nextElement();
                            com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance affectedInstance = com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.addObject(ipdConnector, affectedObject, selparser, ioResult);
                            affectedInstances.addElement(affectedInstance);
                            // consumedObjects is passed as the collector here. Whatever
                            // addRelatedObject places in it is attached to the start instance as
                            // "consumedobjects" further down.
                            com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.addRelatedObject(ipdConnector, affectedObject, affectedInstance, new com.quavanex.pprgenericws.DirEnum("To"), selparser, ioResult, consumedObjects, (java.util.Vector)null);
                        }
                        string affectedAttribute;
                        if (affectedInstances.size() > 0) {
                            affectedAttribute = new java.lang.StringBuffer().append("relation_").append("cmc_affected_manufacturing_object").ToString();
                            com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.addChildrenToInstance(ioResult, modStatementInstance, affectedInstances, affectedAttribute);
                        }
                        java.util.Vector relationInstances = new java.util.Vector();
                        java.util.Vector consumedRelations = new java.util.Vector();
                        java.util.Enumeration consumedRelationObjects = modStatement.getChildren("cmc_consumed_relation");
                        while (consumedRelationObjects.hasMoreElements()) {
                            com.quavanex.selveto.ipdif.IPDBaseDataObject consumedRelation = (com.quavanex.selveto.ipdif.IPDBaseDataObject)consumedRelationObjects.nextElement();
                            com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance consumedRelationInstance = com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.addObject(ipdConnector, consumedRelation, selparser, ioResult);
                            relationInstances.addElement(consumedRelationInstance);
                            com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.addRelatedObject(ipdConnector, consumedRelation, consumedRelationInstance, new com.quavanex.pprgenericws.DirEnum("To"), selparser, ioResult, consumedRelations, (java.util.Vector)null);
                            string attributeName = "relationobjecttarget";
                            // The consumed relation's target is a relationship object. Its
                            // instance is looked up among the existing start objects and may be
                            // null.
                            com.quavanex.selveto.ipdif.IPDBaseDataObject relationship = (com.quavanex.selveto.ipdif.IPDBaseDataObject)consumedRelation.getAttribute(attributeName);
                            string relatedId = relationship.getId();
                            com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance relationshipInstance = ioResult.getIPDInstance(relatedId, "startobjects");
                            bool addRelated = false;
                            attributeName = "relationobjectsource";
                            com.quavanex.selveto.ipdif.IPDBaseDataObject source = (com.quavanex.selveto.ipdif.IPDBaseDataObject)relationship.getAttribute(attributeName);
                            com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance sourceInstance;
                            // The relationship's source side is added in the "From" direction when
                            // the source is a product-derived class or is already a start object.
                            if (source.isDerivedFromClass2("XDOErgoCompProductDefault") != 0 || source.isDerivedFromClass2("XDOErgoCompOrgProduct") != 0) addRelated = true; else {
                                relatedId = source.getId();
                                sourceInstance = ioResult.getIPDInstance(relatedId, "startobjects");
                                if (sourceInstance != null) addRelated = true;
                            }
                            if (addRelated) com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.addRelatedObject(ipdConnector, relationship, relationshipInstance, new com.quavanex.pprgenericws.DirEnum("From"), selparser, ioResult, (java.util.Vector)null, (java.util.Vector)null);
                            addRelated = false;
                            attributeName = "relationobjecttarget";
                            com.quavanex.selveto.ipdif.IPDBaseDataObject target = (com.quavanex.selveto.ipdif.IPDBaseDataObject)relationship.getAttribute(attributeName);
                            // The target side follows the same rule and is added in the "To"
                            // direction.
                            if (target.isDerivedFromClass2("XDOErgoCompProductDefault") != 0 || target.isDerivedFromClass2("XDOErgoCompOrgProduct") != 0) addRelated = true; else {
                                relatedId = target.getId();
                                com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance targetInstance = ioResult.getIPDInstance(relatedId, "startobjects");
                                if (targetInstance != null) addRelated = true;
                            }
                            if (addRelated) com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.addRelatedObject(ipdConnector, relationship, relationshipInstance, new com.quavanex.pprgenericws.DirEnum("To"), selparser, ioResult, (java.util.Vector)null, (java.util.Vector)null);
                        }
                        if (relationInstances.size() > 0) {
                            string consumedAttribute = new java.lang.StringBuffer().append("relation_").append("cmc_consumed_relation").ToString();
                            com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.addChildrenToInstance(ioResult, modStatementInstance, relationInstances, consumedAttribute);
                        }
                        // These two links are made once per mod statement. This branch never adds
                        // to oAllChildren, so expandObjectRecursive neither attaches nor recurses
                        // anything further for it.
                        if (consumedObjects.size() > 0) com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.addChildrenToInstance(ioResult, iStartObjectInstance, consumedObjects, "consumedobjects");
                        if (consumedRelations.size() > 0) com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.addChildrenToInstance(ioResult, iStartObjectInstance, consumedRelations, "consumedrelations");
                    }
                } else {
                    // Any other relation name is used directly as the name of the start object's
                    // child list.
                    java.util.Enumeration children = iStartObjectBDO.getChildren(iRelation);
                    while (children.hasMoreElements()) {
                        com.quavanex.selveto.ipdif.IPDBaseDataObject child = (com.quavanex.selveto.ipdif.IPDBaseDataObject)children.nextElement();
                        com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance childInstance = com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.addObject(ipdConnector, child, selparser, ioResult);
                        com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.addRelatedObject(ipdConnector, child, childInstance, iDirection, selparser, ioResult, oAllChildrenObjInsts, oAllChildrenObjBDOs);
                        oAllChildren.addElement(childInstance);
                    }
                }
                return status;
            }
        }

        /// <summary>
        /// Expands each distinct start identifier into the shared replica and returns the last
        /// non-OK status seen, or STATUS_OK if there was none.
        /// </summary>
        public static com.quavanex.pprgenericws.Status expandObjectsInternal(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, com.quavanex.pprgenericws.Identifier[] iStartObjectIdentifiers, string iRelationName, com.quavanex.pprgenericws.DirEnum iDirection, int iNumberOfLevels, com.quavanex.selveto.ipdutilities.IPDSelectParser selparser, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica ioResult) {
            com.quavanex.pprgenericws.Status status = com.quavanex.selveto.ipdutilities.Constants.STATUS_OK;
            // Keyed by the identifier string, so repeated identifiers are expanded once. A later
            // duplicate replaces an earlier one, and the Hashtable enumeration order need not
            // match the input order.
            java.util.Hashtable uniqueIdentifiers = new java.util.Hashtable();
            int index;
            string key;
            for (index = 0; index < iStartObjectIdentifiers.Length; index++) {
                key = com.ms.vjsharp.lang.StringImpl.createString(iStartObjectIdentifiers[index].getIdentifier());
                uniqueIdentifiers.put(key, iStartObjectIdentifiers[index]);
            }
            java.util.Enumeration identifiers = uniqueIdentifiers.elements();
            while (identifiers.hasMoreElements()) {
                com.quavanex.pprgenericws.Identifier identifier = (com.quavanex.pprgenericws.Identifier)identifiers.nextElement();
                com.quavanex.pprgenericws.Status expandStatus = expandObjectInternal(ipdConnector, identifier, iRelationName, iDirection, selparser, iNumberOfLevels, ioResult);
                // A later OK does not reset an earlier failure. For example, the statuses OK,
                // FAIL, OK give FAIL.
                if (expandStatus != com.quavanex.selveto.ipdutilities.Constants.STATUS_OK) status = expandStatus;
            }
            return status;
        }

        /// <summary>
        /// Resolves one start identifier to start objects, adds each one as a "startobjects"
        /// instance whose ID is the requested identifier, and expands it in one or both directions.
        /// STATUS_FAIL is returned when no start object is found and nothing throws.
        /// </summary>
        public static com.quavanex.pprgenericws.Status expandObjectInternal(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, com.quavanex.pprgenericws.Identifier iStartObjectIdentifier, string iRelationName, com.quavanex.pprgenericws.DirEnum iDirection, com.quavanex.selveto.ipdutilities.IPDSelectParser selparser, int iNumberOfLevels, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica ioResult) {
            string viewName = "";
            com.quavanex.pprgenericws.Status status = com.quavanex.selveto.ipdutilities.Constants.STATUS_FAIL;
            // All start objects share one "startobjects" class def. It is created on first use and
            // reused by later calls on the same replica.
            com.quavanex.catjsystem.catjsyreplica.ClassDef startClassDef = ioResult.getClassDef("startobjects");
            if (startClassDef == null) startClassDef = ioResult.createClassDef("startobjects");
            java.util.Vector startObjects = new java.util.Vector();
            try {
                startObjects.addElement(ipdConnector.findBdoById(iStartObjectIdentifier));
            } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRIPDObjectNotFoundException) {
                // For change-order relations, an unknown id is retried as an action id. If that
                // also fails, the original not-found exception is rethrown.
                if (com.ms.vjsharp.lang.StringImpl.indexOf(iRelationName, "changeorderbegin") >= 0 || com.ms.vjsharp.lang.StringImpl.indexOf(iRelationName, "changeorderend") >= 0) {
                    com.quavanex.selveto.ipdif.IPDBaseDataObject actionObject = ipdConnector.findBdoByActionId(com.ms.vjsharp.lang.StringImpl.createString(iStartObjectIdentifier.getIdentifier()));
                    if (actionObject == null) {
                        throw;
                    }
                    startObjects.addElement(actionObject);
                } else if (com.ms.vjsharp.lang.StringImpl.indexOf(iRelationName, "impactedprocesses") >= 0 || com.ms.vjsharp.lang.StringImpl.indexOf(iRelationName, "impactedmboms") >= 0) {
                    // For the impacted relations, the id is tried as a VPM id, or as a VPM
                    // instance id when it starts with "+". Every match becomes a start object, and
                    // no match leaves the list empty.
                    string vpmId = com.ms.vjsharp.lang.StringImpl.createString(iStartObjectIdentifier.getIdentifier());
                    java.util.Enumeration vpmObjects = null;
                    if (com.ms.vjsharp.lang.StringImpl.startsWith(vpmId, "+")) vpmObjects = ipdConnector.findBdoEnumByVpmInstanceId(ipdConnector.getQuery(), vpmId); else vpmObjects = ipdConnector.findBdoEnumByVpmId(ipdConnector.getQuery(), vpmId);
                    while (vpmObjects.hasMoreElements()) startObjects.addElement(vpmObjects.nextElement());
                } else {
                    string identifier = com.ms.vjsharp.lang.StringImpl.createString(iStartObjectIdentifier.getIdentifier());
                    // Identifiers with more than two "@" parts add a null placeholder that marks a
                    // folder. For "O1@v", owner O1 is looked up. An identifier without "@" adds
                    // nothing.
                    if (com.ms.vjsharp.lang.StringImpl.indexOf(identifier, "@") >= 0) {
                        java.util.StringTokenizer tokens = new java.util.StringTokenizer(identifier, "@");
                        if (2 < tokens.countTokens()) startObjects.addElement(null); else {
                            string objectId = (string)tokens.nextElement();
                            viewName = (string)tokens.nextElement();
                            startObjects.addElement(ipdConnector.findBdoById(objectId));
                        }
                    }
                }
            }
            java.util.Enumeration elements = startObjects.elements();
            while (elements.hasMoreElements()) {
                com.quavanex.selveto.ipdif.IPDBaseDataObject startObject = (com.quavanex.selveto.ipdif.IPDBaseDataObject)elements.nextElement();
                com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance startInstance = null;
                // A folder placeholder gets a bare instance named after the identifier. A real
                // object gets its properties under the start class def.
                if (startObject != null) startInstance = com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.getProperties(ipdConnector, ioResult, startObject, startClassDef); else startInstance = ioResult.createIPDInstance(startClassDef.getName(), com.ms.vjsharp.lang.StringImpl.createString(iStartObjectIdentifier.getIdentifier()));
                // The ID is the full requested identifier, for example "O1@v" even though the
                // properties come from O1. expandObjectJob later reads the view name and folder
                // parts back from this ID.
                ioResult.setID(startInstance, com.ms.vjsharp.lang.StringImpl.createString(iStartObjectIdentifier.getIdentifier()));
                // "FromTo" runs both directions, and the status of the "From" run overwrites that
                // of the "To" run. With several start objects, the last one's status is the one
                // returned.
                if (com.ms.vjsharp.lang.StringImpl.equals(iDirection.getDirection(), "To") || com.ms.vjsharp.lang.StringImpl.equals(iDirection.getDirection(), "FromTo")) status = expandObjectRecursive(ipdConnector, startInstance, startObject, iRelationName, new com.quavanex.pprgenericws.DirEnum("To"), selparser, iNumberOfLevels, ioResult);
                if (com.ms.vjsharp.lang.StringImpl.equals(iDirection.getDirection(), "From") || com.ms.vjsharp.lang.StringImpl.equals(iDirection.getDirection(), "FromTo")) status = expandObjectRecursive(ipdConnector, startInstance, startObject, iRelationName, new com.quavanex.pprgenericws.DirEnum("From"), selparser, iNumberOfLevels, ioResult);
            }
            return status;
        }

        /// <summary>
        /// If the instance's class has the given attribute, its value is replaced with the name
        /// that getLcaUserName returns for it. Otherwise the instance is left as it is.
        /// </summary>
        public static void adaptUserToLCA(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica ioContainer, com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance ioInst, string iAttribute) {
            if (ioContainer.hasAttribute(ioInst.getClassDef().getName(), iAttribute)) ioContainer.setValue(ioInst, iAttribute, ipdConnector.getLcaUserName((string)ioContainer.getValue(ioInst, iAttribute)));
        }

        /// <summary>
        /// Sends lock and unlock requests for every instance in iLockInfo to the connector, then
        /// reports the resulting current locks and one error instance per failed lock in ioResult.
        /// </summary>
        public static com.quavanex.pprgenericws.Status updateLocksInternal(com.quavanex.selveto.ipdif.IPDConnector connector, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica iLockInfo, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica ioResult) {
            java.util.Vector failedLocks = new java.util.Vector();
            java.util.Vector currentLocks = new java.util.Vector();
            com.quavanex.pprgenericws.Status status = com.quavanex.selveto.ipdutilities.Constants.STATUS_OK;
            com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance[] lockRequests = iLockInfo.getAllIPDInstances("");
            if (lockRequests.Length > 0) {
                java.util.Vector lockData = new java.util.Vector();
                for (int index = 0; index < lockRequests.Length; index++) {
                    com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance lockRequest = lockRequests[index];
                    // Each request's object id is turned into the object's internal id. If the
                    // object is not found, an error instance with code 5 is added and the original
                    // id is sent on unchanged.
                    string objectId = ioResult.getID(lockRequest);
                    try {
                        com.quavanex.selveto.ipdif.IPDBaseDataObject bdo = connector.findBdoById(objectId);
                        objectId = bdo.getInternalId();
                    } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRIPDObjectNotFoundException) {
                        com.quavanex.selveto.ipdutilities.IPDPPRServicesIPD.createErrorInstance(ioResult, objectId, 5);
                    }
                    int lockMode = ((java.lang.Integer)iLockInfo.getValue(lockRequest, "lockmode")).intValue();
                    int unlockMode = 63;
                    // unlockMode is the complement of lockMode within 63. For example, lockMode 5
                    // (000101) gives unlockMode 58 (111010).
                    unlockMode &= lockMode ^ -1;
                    lockData.addElement(new com.quavanex.selveto.ipdif.IPDLockData(objectId, lockMode, unlockMode));
                }
                // The connector receives all requests in one call, fills currentLocks and returns
                // the locks that failed. With no requests it is not called, and both vectors stay
                // empty.
                failedLocks = connector.updateObjectLocks(lockData, currentLocks);
            }
            // The EPLockInfo class and its eight attributes are created even when there are no
            // requests, so the result always carries the schema.
            ioResult.createClassDef("EPLockInfo");
            ioResult.createAttribute("EPLockInfo", "bstrComputerName", com.quavanex.catjsystem.catjsyreplica.AttributeType.String);
            ioResult.createAttribute("EPLockInfo", "bstrLockDate", com.quavanex.catjsystem.catjsyreplica.AttributeType.String);
            ioResult.createAttribute("EPLockInfo", "bstrObjectId", com.quavanex.catjsystem.catjsyreplica.AttributeType.String);
            ioResult.createAttribute("EPLockInfo", "bstrUserName", com.quavanex.catjsystem.catjsyreplica.AttributeType.String);
            ioResult.createAttribute("EPLockInfo", "lClientId", com.quavanex.catjsystem.catjsyreplica.AttributeType.Long);
            ioResult.createAttribute("EPLockInfo", "lLockMode", com.quavanex.catjsystem.catjsyreplica.AttributeType.Long);
            ioResult.createAttribute("EPLockInfo", "lNumOfLocks", com.quavanex.catjsystem.catjsyreplica.AttributeType.Long);
            ioResult.createAttribute("EPLockInfo", "lProcessID", com.quavanex.catjsystem.catjsyreplica.AttributeType.Long);
            java.util.Enumeration currentLockEnum = currentLocks.elements();
            while (currentLockEnum.hasMoreElements()) {
                com.quavanex.selveto.ipdif.IPDLockInfo lockInfo = (com.quavanex.selveto.ipdif.IPDLockInfo)currentLockEnum.nextElement();
                // Each current lock becomes one EPLockInfo instance, keyed by its object id.
                com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance lockInstance = ioResult.createIPDInstance("EPLockInfo", lockInfo.getObjectId());
                ioResult.setValue(lockInstance, "bstrComputerName", lockInfo.getComputerName());
                ioResult.setValue(lockInstance, "bstrLockDate", lockInfo.getLockDate());
                ioResult.setValue(lockInstance, "bstrObjectId", lockInfo.getObjectId());
                ioResult.setValue(lockInstance, "bstrUserName", lockInfo.getUserName());
                ioResult.setValue(lockInstance, "lClientId", lockInfo.getClientId());
                ioResult.setValue(lockInstance, "lLockMode", lockInfo.getLockMode());
                ioResult.setValue(lockInstance, "lNumOfLocks", lockInfo.getNumberOfLocks());
                ioResult.setValue(lockInstance, "lProcessID", lockInfo.getProcessId());
            }
            java.util.Enumeration failedLockEnum = failedLocks.elements();
            // Any failed lock makes the result STATUS_FAIL and adds an error instance with code 0
            // for that object.
            while (failedLockEnum.hasMoreElements()) {
                status = com.quavanex.selveto.ipdutilities.Constants.STATUS_FAIL;
                com.quavanex.selveto.ipdif.IPDLockInfo failedLock = (com.quavanex.selveto.ipdif.IPDLockInfo)failedLockEnum.nextElement();
                com.quavanex.selveto.ipdutilities.IPDPPRServicesIPD.createErrorInstance(ioResult, failedLock.getObjectId(), 0);
            }
            return status;
        }

        /// <summary>
        /// Compares the name case-insensitively. "parent-child" and "nodes" map to "child-parent",
        /// and the change-order names map to themselves in their original case. Any other name
        /// returns "", which expandObjectRecursive treats as having no inverse. For example,
        /// "Parent-Child" gives "child-parent".
        /// </summary>
        public static string inverseRelation(string iRelationName) {
            string inverse = "";
            if (com.ms.vjsharp.lang.StringImpl.equals(com.ms.vjsharp.lang.StringImpl.toLowerCase(iRelationName), "parent-child") || com.ms.vjsharp.lang.StringImpl.equals(com.ms.vjsharp.lang.StringImpl.toLowerCase(iRelationName), "nodes")) inverse = "child-parent"; else if (com.ms.vjsharp.lang.StringImpl.equals(com.ms.vjsharp.lang.StringImpl.toLowerCase(iRelationName), "changeorderbegin") || com.ms.vjsharp.lang.StringImpl.equals(com.ms.vjsharp.lang.StringImpl.toLowerCase(iRelationName), "changeorderend")) inverse = iRelationName;
            return inverse;
        }

        /// <summary>
        /// Describes a type in oResult according to the mode. RELATIONNAMES lists child lists as
        /// attributes, RELATIONS delegates to createRelationStructure, and every other mode builds
        /// the property class def, filters it for the mode and adds a default instance.
        /// </summary>
        public static void getAttributesDefinitionInternal(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, com.quavanex.selveto.ipdutilities.IPDTypeCache ipdTypeCache, com.quavanex.pprgenericws.ClassIdentifier iType, com.quavanex.pprgenericws.ClassIdentifier[] iExtensions, com.quavanex.pprgenericws.ModeClause iModeClause, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica oResult) {
            if (iModeClause.getClause() != null && com.ms.vjsharp.lang.StringImpl.equals(iModeClause.getClause(), "RELATIONNAMES")) {
                // Each child list name becomes a string attribute "relation_<name>" on a class def
                // named after the type id.
                java.util.Vector childListNames = com.quavanex.selveto.ipdutilities.IPDPPRServicesUtil.getConfigManager().getChildListNamesOfType(ipdConnector, com.ms.vjsharp.lang.StringImpl.createString(iType.getID()), (short)0);
                com.quavanex.catjsystem.catjsyreplica.ClassDef typeClassDef = oResult.createClassDef(com.ms.vjsharp.lang.StringImpl.createString(iType.getID()));
                java.util.Enumeration names = childListNames.elements();
                while (names.hasMoreElements()) {
                    string name = (string)names.nextElement();
                    oResult.createAttribute(typeClassDef.getName(), new java.lang.StringBuffer().append("relation_").append(name).ToString(), com.quavanex.catjsystem.catjsyreplica.AttributeType.String);
                }
            } else if (iModeClause.getClause() != null && com.ms.vjsharp.lang.StringImpl.equals(iModeClause.getClause(), "RELATIONS")) com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.createRelationStructure(ipdConnector, com.ms.vjsharp.lang.StringImpl.createString(iType.getID()), oResult); else {
                string typeName = com.ms.vjsharp.lang.StringImpl.createString(iType.getID());
                java.lang.StringBuffer typeNames = new java.lang.StringBuffer(typeName);
                // Extensions are appended to the type name with "|". For example, type T with two
                // extensions gives "T|<ext1>|<ext2>", which getPropertiesClassDef receives as a
                // single string.
                for (int index = 0; index < iExtensions.Length; index++) typeNames.append(new java.lang.StringBuffer().append("|").append(iExtensions[index]).ToString());
                try {
                    // A "SELECT *" parser is used so that the class def starts with every
                    // attribute before the mode filtering.
                    com.quavanex.selveto.ipdutilities.IPDSelectParser parser = new com.quavanex.selveto.ipdutilities.IPDSelectParser(ipdConnector, ipdTypeCache, new com.quavanex.pprgenericws.SelectExpression("SELECT *"));
                    com.quavanex.catjsystem.catjsyreplica.ClassDef propertiesClassDef = com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.getPropertiesClassDef(ipdConnector, typeNames.ToString(), parser, oResult);
                    // Filtering runs before the default instance is built. addDefaultInstance only
                    // sets attributes still present in the class def, so removed attributes get no
                    // default.
                    refineModelAccordingToMode(ipdConnector, oResult, typeName, iModeClause, propertiesClassDef);
                    addDefaultInstance(ipdConnector, oResult, typeName, iModeClause, propertiesClassDef);
                } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRSelectException) {
                }
            }
        }

        /// <summary>
        /// Builds the attribute definitions for the type name alone, with no extensions and the
        /// name used as the id. It then fills the display characteristics from the config manager
        /// and adds attribute properties with noGui false.
        /// </summary>
        public static void getAttributesDisplayDefinitionInternal(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, com.quavanex.selveto.ipdutilities.IPDTypeCache ipdTypeCache, com.quavanex.pprgenericws.ClassIdentifier iType, com.quavanex.pprgenericws.ClassIdentifier[] iExtensions, com.quavanex.pprgenericws.ModeClause iModeClause, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica oAttrDefs, com.quavanex.pprgenericws.pprvisualdef.PPRDisplayDefinitionHolder oDisplayCharacteristics) {
            string typeName = iType.getName();
            com.quavanex.pprgenericws.ClassIdentifier typeIdentifier = new com.quavanex.pprgenericws.ClassIdentifier(typeName, com.ms.vjsharp.lang.StringImpl.getBytes(typeName));
            getAttributesDefinitionInternal(ipdConnector, ipdTypeCache, typeIdentifier, new com.quavanex.pprgenericws.ClassIdentifier[0], iModeClause, oAttrDefs);
            com.quavanex.selveto.ipdutilities.IPDPPRServicesUtil.getConfigManager().fillVisualCharacteristics(ipdConnector, iType.getName(), iModeClause.getClause(), oDisplayCharacteristics);
            addAttributeProperties(ipdConnector, typeName, iModeClause, oAttrDefs, false);
        }

        /// <summary>
        /// Adds one AttributeProperties instance per attribute of every "|"-separated type. The
        /// mode filter is the same one refineModelAccordingToMode applies, and the two must agree
        /// for the properties to match the definition.
        /// </summary>
        public static void addAttributeProperties(com.quavanex.selveto.ipdif.IPDConnector connector, string typeNames, com.quavanex.pprgenericws.ModeClause mode, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica replica, bool noGui) {
            // In the two relation modes, attributes have no properties, so nothing is added.
            if (!com.ms.vjsharp.lang.StringImpl.equals(mode.getClause(), "RELATIONS") && !com.ms.vjsharp.lang.StringImpl.equals(mode.getClause(), "RELATIONNAMES")) {
                // An existing AttributeProperties class def is reused, so several types can share
                // it within one replica.
                com.quavanex.catjsystem.catjsyreplica.ClassDef attrPropClassDef = replica.getClassDef("AttributeProperties");
                if (attrPropClassDef == null) attrPropClassDef = com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.getAttrPropClassDef(replica, noGui);
                java.util.StringTokenizer types = new java.util.StringTokenizer(typeNames, "|");
                while (types.hasMoreTokens()) {
                    string typeName = types.nextToken();
                    com.quavanex.selveto.ipdif.IPDType type = com.quavanex.selveto.ipdutilities.IPDPPRServicesUtil.getConfigManager().getType(connector, typeName);
                    java.util.Enumeration attributes = type.getAttributeEnum();
                    while (attributes.hasMoreElements()) {
                        com.quavanex.selveto.ipdif.IPDAttribute attribute = (com.quavanex.selveto.ipdif.IPDAttribute)attributes.nextElement();
                        bool include = true;
                        // CREATE and MODIFY exclude attributes whose property 28 reads as true.
                        // QUERY and EASY QUERY include only attributes whose property 9 reads as
                        // true. Every other mode includes all attributes.
                        if (com.ms.vjsharp.lang.StringImpl.equals(mode.getClause(), "CREATE") || com.ms.vjsharp.lang.StringImpl.equals(mode.getClause(), "MODIFY")) {
                            if (com.quavanex.selveto.ipdutilities.Utilities.getAttributeBoolean(attribute.getProperty(28))) include = false;
                        } else if (com.ms.vjsharp.lang.StringImpl.equals(mode.getClause(), "QUERY") || com.ms.vjsharp.lang.StringImpl.equals(mode.getClause(), "EASY QUERY")) if (!com.quavanex.selveto.ipdutilities.Utilities.getAttributeBoolean(attribute.getProperty(9))) include = false;
                        if (include) {
                            // Each instance is keyed by the string form of the attribute's
                            // property 17.
                            com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance attrPropInstance = replica.createIPDInstance(attrPropClassDef.getName(), attribute.getProperty(17).ToString());
                            com.quavanex.selveto.ipdutilities.IPDPPRServicesReplica.fillAttrPropInstance(replica, attribute, attrPropInstance);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Removes from the class def the attributes that the mode excludes. The exclusion rules
        /// are the same as in addAttributeProperties.
        /// </summary>
        public static void refineModelAccordingToMode(com.quavanex.selveto.ipdif.IPDConnector connector, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica ioContainer, string typeName, com.quavanex.pprgenericws.ModeClause mode, com.quavanex.catjsystem.catjsyreplica.ClassDef classdef) {
            // When Utilities.readAccess returns true for the mode, nothing is removed.
            if (com.quavanex.selveto.ipdutilities.Utilities.readAccess(mode)) return;
            com.quavanex.selveto.ipdif.IPDType type = com.quavanex.selveto.ipdutilities.IPDPPRServicesUtil.getConfigManager().getType(connector, typeName);
            java.util.Enumeration attributes = type.getAttributeEnum();
            while (attributes.hasMoreElements()) {
                com.quavanex.selveto.ipdif.IPDAttribute attribute = (com.quavanex.selveto.ipdif.IPDAttribute)attributes.nextElement();
                if (com.ms.vjsharp.lang.StringImpl.equals(mode.getClause(), "CREATE") || com.ms.vjsharp.lang.StringImpl.equals(mode.getClause(), "MODIFY")) {
                    if (com.quavanex.selveto.ipdutilities.Utilities.getAttributeBoolean(attribute.getProperty(28))) {
                        try {
                            // Attributes missing from the class def are ignored, so removing an
                            // attribute that was never added is harmless.
                            ioContainer.removeAttribute(classdef.getName(), com.quavanex.selveto.ipdutilities.Utilities.getAttributeString(attribute.getProperty(0)));
                        } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRReplicaAttributeNotFoundException) {
                        }
                    }
                } else if (com.ms.vjsharp.lang.StringImpl.equals(mode.getClause(), "QUERY") || com.ms.vjsharp.lang.StringImpl.equals(mode.getClause(), "EASY QUERY")) if (!com.quavanex.selveto.ipdutilities.Utilities.getAttributeBoolean(attribute.getProperty(9))) {
                    try {
                        ioContainer.removeAttribute(classdef.getName(), com.quavanex.selveto.ipdutilities.Utilities.getAttributeString(attribute.getProperty(0)));
                    } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRReplicaAttributeNotFoundException) {
                    }
                }
            }
        }

        /// <summary>
        /// Creates a "DefaultSettings" instance and, for each type attribute still in the class
        /// def, stores property 4 converted by instVal to match the attribute definition.
        /// </summary>
        public static void addDefaultInstance(com.quavanex.selveto.ipdif.IPDConnector connector, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica ioContainer, string typeName, com.quavanex.pprgenericws.ModeClause mode, com.quavanex.catjsystem.catjsyreplica.ClassDef classdef) {
            com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance defaults = ioContainer.createIPDInstance(classdef.getName(), "DefaultSettings");
            com.quavanex.selveto.ipdif.IPDType type = com.quavanex.selveto.ipdutilities.IPDPPRServicesUtil.getConfigManager().getType(connector, typeName);
            java.util.Enumeration attributes = type.getAttributeEnum();
            while (attributes.hasMoreElements()) {
                com.quavanex.selveto.ipdif.IPDAttribute attribute = (com.quavanex.selveto.ipdif.IPDAttribute)attributes.nextElement();
                string attributeName = com.quavanex.selveto.ipdutilities.Utilities.getAttributeString(attribute.getProperty(0));
                if (ioContainer.hasAttribute(classdef.getName(), attributeName)) {
                    com.quavanex.catjsystem.catjsyreplica.AttributeDef attributeDef = ioContainer.getAttribute(classdef.getName(), attributeName);
                    ioContainer.setValue(defaults, attributeName, com.quavanex.selveto.ipdutilities.Utilities.instVal(attributeDef, attribute.getProperty(4)));
                }
            }
        }

        /// <summary>
        /// Collects class identifiers for plan types, either per given package (project) or across
        /// all plan types, and returns them as an array in oTypes.
        /// </summary>
        public static com.quavanex.pprgenericws.Status getClassesShortDefinitionInternal(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, com.quavanex.pprgenericws.PackageIdentifier[] iPackages, com.quavanex.pprgenericws.ClassIdentifierArrayHolder oTypes) {
            java.util.Hashtable classIDs = new java.util.Hashtable();
            try {
                com.quavanex.selveto.ipdif.IPDQuery query = ipdConnector.getNewQuery();
                // Per package, the query is reset and limited to plan types whose "ergoproject" is
                // that package's project, and the package id is stored on every identifier added.
                if (iPackages.Length > 0) {
                    for (int index = 0; index < iPackages.Length; index++) {
                        query.resetSearch(0);
                        query.setSearchTable("ergoplantype");
                        com.quavanex.selveto.ipdif.IPDBaseDataObject project = ipdConnector.findBdoById(com.ms.vjsharp.lang.StringImpl.createString(iPackages[index].getID()));
                        query.setSearchAttribute("ergoproject", com.quavanex.selveto.ipdif.IPDQuery_Fields.SO_Equal, project, com.quavanex.selveto.ipdif.IPDQuery_Fields.SC_NoCatenation);
                        java.util.Enumeration plantypes = query.getSearchResult();
                        addClassIDs(ipdConnector, plantypes, com.ms.vjsharp.lang.StringImpl.createString(iPackages[index].getID()), true, classIDs);
                    }
                } else {
                    // With no packages, all plan types are read, types flagged by property 12 are
                    // skipped, and the package name is empty.
                    query.setSearchTable("ergoplantype");
                    java.util.Enumeration allPlantypes = query.getSearchResult();
                    addClassIDs(ipdConnector, allPlantypes, "", false, classIDs);
                }
            } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException ex) {
                com.quavanex.selveto.ipdutilities.IPDPPRServicesUtil.logException((java.lang.Exception)ex);
                return com.quavanex.selveto.ipdutilities.Constants.STATUS_FAIL;
            }
            // The array is sized to the map and then filled in Hashtable key order, so the output
            // order is not defined.
            oTypes.setValue(new com.quavanex.pprgenericws.ClassIdentifier[classIDs.size()]);
            int position = 0;
            java.util.Enumeration keys = classIDs.keys();
            while (keys.hasMoreElements()) {
                com.quavanex.pprgenericws.ClassIdentifier[] types = oTypes.getValue();
                types[position++] = (com.quavanex.pprgenericws.ClassIdentifier)classIDs.get((string)keys.nextElement());
            }
            return com.quavanex.selveto.ipdutilities.Constants.STATUS_OK;
        }

        /// <summary>
        /// Streams the file behind an object as binary data in a "Stream" instance, with a MIME
        /// type taken from the file's extension. The path comes from "cadfile", or from
        /// "graphicname" when reading cadfile throws an IPD error.
        /// </summary>
        public static com.quavanex.pprgenericws.Status getDocumentStream1Internal(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, com.quavanex.pprgenericws.Identifier iObjectIdentifier, com.quavanex.pprgenericws.MimeInfoHolder oMime, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oStreamedDocument) {
            oStreamedDocument.setValue(new com.quavanex.catjsystem.catjsyreplica.Replica("GET_DOCUMENTSTREAM1"));
            com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica replica = new com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica(oStreamedDocument.getValue());
            com.quavanex.catjsystem.catjsyreplica.ClassDef streamClassDef = replica.createClassDef("Stream");
            replica.createAttribute(streamClassDef.getName(), "Datas", com.quavanex.catjsystem.catjsyreplica.AttributeType.Binary);
            com.quavanex.selveto.ipdif.IPDBaseDataObject bdo = ipdConnector.findBdoById(iObjectIdentifier);
            string filePath = "";
            string extension = "";
            try {
                filePath = com.quavanex.selveto.ipdutilities.Utilities.getAttributeString(bdo.getAttribute("cadfile"));
                // The extension is whatever follows the last ".". "dir/part.abc" gives "abc".
                // "noext" gives the whole string, because lastIndexOf returns -1. "name." gives no
                // extension.
                int dotIndex = com.ms.vjsharp.lang.StringImpl.lastIndexOf(filePath, ".");
                if (dotIndex + 1 < com.ms.vjsharp.lang.StringImpl.length(filePath)) extension = com.ms.vjsharp.lang.StringImpl.substring(filePath, dotIndex + 1);
                // The relative cadfile path is prefixed with the product_cadpath global setting.
                filePath = new java.lang.StringBuffer().append(ipdConnector.getGlobalData("graphic_editor", "product_cadpath")).append("/").append(filePath).ToString();
            } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException) {
                filePath = com.quavanex.selveto.ipdutilities.Utilities.getAttributeString(bdo.getAttribute("graphicname"));
                int spaceIndex = com.ms.vjsharp.lang.StringImpl.indexOf(filePath, " ");
                // A graphic name without a space leaves the path empty.
                if (spaceIndex < 0) filePath = ""; else {
                    // The character just before the first space picks the kind. For example, "abcP
                    // gear" gives "gear.PRIMITIVE", "abcO gear" gives "gear.OBJEKT", and any other
                    // character gives an empty extension.
                    string graphicKind = com.ms.vjsharp.lang.StringImpl.substring(filePath, spaceIndex - 1, spaceIndex);
                    if (com.ms.vjsharp.lang.StringImpl.equals(graphicKind, "P")) extension = "PRIMITIVE"; else if (com.ms.vjsharp.lang.StringImpl.equals(graphicKind, "O")) extension = "OBJEKT";
                    filePath = new java.lang.StringBuffer().append(com.ms.vjsharp.lang.StringImpl.substring(filePath, spaceIndex + 1)).append(".").append(extension).ToString();
                    // The graphic file name is prefixed with the xbofgraph_koerper global setting.
                    filePath = new java.lang.StringBuffer().append(ipdConnector.getGlobalData("Selveto\\ErgoPlan\\Graphic", "xbofgraph_koerper")).append("/").append(filePath).ToString();
                }
            } finally {
                // The finally block runs whether or not either lookup threw. It sets the MIME
                // value, reads the file and stores the data under the object's identifier.
                oMime.setValue(new com.quavanex.pprgenericws.MimeInfo(com.ms.vjsharp.lang.StringImpl.toUpperCase(extension)));
                sbyte[] data = readFile(filePath);
                com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance streamInstance = replica.createIPDInstance("Stream", com.ms.vjsharp.lang.StringImpl.createString(iObjectIdentifier.getIdentifier()));
                replica.setValue(streamInstance, "Datas", data);
            }
            return com.quavanex.selveto.ipdutilities.Constants.STATUS_OK;
        }

        /// <summary>
        /// Reads the whole file in 1024-byte chunks until read returns -1, then returns the
        /// collected bytes.
        /// </summary>
        private static sbyte[] readFile(string iFilePath) {
            java.io.FileInputStream input = new java.io.FileInputStream(iFilePath);
            java.io.ByteArrayOutputStream content = new java.io.ByteArrayOutputStream();
            sbyte[] buffer = new sbyte[1024];
            int bytesRead = input.read(buffer);
            while (-1 < bytesRead) {
                content.write(buffer, 0, bytesRead);
                bytesRead = input.read(buffer);
            }
            input.close();
            return content.toByteArray();
        }

        /// <summary>
        /// Walks each plan type's config type and its parent chain, adding one class identifier per
        /// type keyed by property 21. The walk stops when the current type name is already a key or
        /// when the parent name is empty.
        /// </summary>
        public static void addClassIDs(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, java.util.Enumeration iPlantypes, string iPackageName, bool iWithPlantypes, java.util.Hashtable oClassIDs) {
            while (iPlantypes.hasMoreElements()) {
                com.quavanex.selveto.ipdif.IPDBaseDataObject plantype = (com.quavanex.selveto.ipdif.IPDBaseDataObject)iPlantypes.nextElement();
                string typeName = com.quavanex.selveto.ipdutilities.Utilities.getAttributeString(plantype.getAttribute("configtypename"));
                com.quavanex.selveto.ipdif.IPDType type = ipdConnector.getConfigFactory().getType(typeName, "");
                while (type != null && !oClassIDs.containsKey(typeName)) {
                    com.quavanex.pprgenericws.ClassIdentifier classId;
                    // Types for which property 12 reads as true are skipped unless iWithPlantypes
                    // is set. Their parents are still walked.
                    if (!com.quavanex.selveto.ipdutilities.Utilities.getAttributeBoolean(type.getProperty(12)) || iWithPlantypes) {
                        classId = new com.quavanex.pprgenericws.ClassIdentifier((string)type.getProperty(5), com.ms.vjsharp.lang.StringImpl.getBytes((string)type.getProperty(21)), com.ms.vjsharp.lang.StringImpl.getBytes(""));
                        classId.setpkID(com.ms.vjsharp.lang.StringImpl.getBytes(iPackageName));
                        oClassIDs.put((string)type.getProperty(21), classId);
                    }
                    // Property 2 holds the parent type name. An empty parent name ends the walk
                    // for this plan type.
                    string parentTypeName = (string)type.getProperty(2);
                    if (com.ms.vjsharp.lang.StringImpl.length(parentTypeName) > 0) {
                        type = ipdConnector.getConfigFactory().getType(parentTypeName, "");
                        typeName = parentTypeName;
                    } else type = null;
                }
            }
        }

        /// <summary>
        /// Deletes the object with the caller's mode. A null lookup result is reported as not-found
        /// with the id string.
        /// </summary>
        public static com.quavanex.pprgenericws.Status deleteObjectInternal(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, com.quavanex.pprgenericws.Identifier iObjectID, int iMode) {
            string objectId = com.ms.vjsharp.lang.StringImpl.createString(iObjectID.getIdentifier());
            com.quavanex.selveto.ipdif.IPDBaseDataObject bdo = ipdConnector.findBdoById(objectId);
            if (bdo != null) {
                bdo.delete(iMode);
                return com.quavanex.selveto.ipdutilities.Constants.STATUS_OK;
            } else throw new com.quavanex.selveto.pprwebbrowser.exception.PPRIPDObjectNotFoundException(objectId);
        }

        /// <summary>
        /// For action proxy entries, matches the instance's children to the object's existing mod
        /// statements by "externalid". Matched statements receive the child's attributes, and
        /// existing statements left unmatched are deleted. Errors are collected in oErrors rather
        /// than thrown.
        /// </summary>
        public static void updateModStatements(com.quavanex.selveto.ipdif.IPDConnector iConnector, java.util.Hashtable iOMDs, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica oErrors) {
            java.util.Enumeration keys = iOMDs.keys();
            while (keys.hasMoreElements()) {
                string key = (string)keys.nextElement();
                com.quavanex.selveto.ipdutilities.IPDObjectMetaData metaData = (com.quavanex.selveto.ipdutilities.IPDObjectMetaData)iOMDs.get(key);
                string typeName = metaData.getType();
                // A "startobjects" entry takes its real type from its object. If that lookup
                // fails, the error is logged and the entry is skipped because its type stays
                // "startobjects".
                if (com.ms.vjsharp.lang.StringImpl.equals(typeName, "startobjects")) {
                    try {
                        typeName = metaData.getBdo().getTypeName();
                    } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException ex) {
                        com.quavanex.selveto.ipdutilities.IPDPPRServicesUtil.logException((java.lang.Exception)ex);
                    }
                }
                if (metaData.getBdo() != null && com.ms.vjsharp.lang.StringImpl.equals(typeName, "actionproxy")) {
                    bool hasRelations = false;
                    bool hasRelatedInstances = false;
                    com.quavanex.catjsystem.catjsyreplica.AttributeDefList attributes = metaData.getInstance().getClassDef().getAttributes();
                    if (attributes != null) {
                        for (int attributeIndex = 0; attributeIndex < attributes.getCount(); attributeIndex++) {
                            com.quavanex.catjsystem.catjsyreplica.AttributeDef attribute = attributes.getItem(attributeIndex);
                            // Only attributes of relationship type count. An entry is processed
                            // only when one of them holds an IPDInstance array.
                            if ((object)com.quavanex.catjsystem.catjsyreplica.AttributeType.Relationship.getName() == (object)attribute.getAttributeType().getName()) {
                                try {
                                    hasRelations = true;
                                    object value = metaData.getInstance().getValue(attribute.getName());
                                    if (value != null && value is com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance[]) hasRelatedInstances = true;
                                } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRReplicaAttributeNotFoundException) {
                                }
                            }
                        }
                    }
                    // Entries without related instances are skipped, so their mod statements are
                    // neither updated nor deleted.
                    if (!hasRelations || !hasRelatedInstances) {
                        continue;
                    }
                    java.util.Vector children = null;
                    try {
                        children = metaData.getChildren();
                    } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRReplicaMultipleInstancesException ex) {
                        com.quavanex.selveto.ipdutilities.IPDPPRServicesUtil.logException((java.lang.Exception)ex);
                    } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException ex) {
                        com.quavanex.selveto.ipdutilities.IPDPPRServicesUtil.logException((java.lang.Exception)ex);
                    }
                    java.util.Enumeration modStatementEnum = null;
                    try {
                        modStatementEnum = metaData.getBdo().getChildren("modstatement");
                    } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException ex) {
                        com.quavanex.selveto.ipdutilities.IPDPPRServicesUtil.logException((java.lang.Exception)ex);
                    }
                    java.util.Vector modStatements = new java.util.Vector();
                    while (modStatementEnum.hasMoreElements()) {
                        com.quavanex.selveto.ipdif.IPDBaseDataObject found = (com.quavanex.selveto.ipdif.IPDBaseDataObject)modStatementEnum.nextElement();
                        modStatements.addElement(found);
                    }
                    // The children are walked backward, so removeElementAt on a matched child does
                    // not shift any child still to be visited.
                    for (int childIndex = children.size() - 1; childIndex >= 0; childIndex += -1) {
                        com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance child = (com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance)children.elementAt(childIndex);
                        try {
                            string externalId = (string)child.getValue("externalid");
                            for (int modIndex = 0; modIndex < modStatements.size(); modIndex++) {
                                com.quavanex.selveto.ipdif.IPDBaseDataObject modStatement = (com.quavanex.selveto.ipdif.IPDBaseDataObject)modStatements.elementAt(modIndex);
                                try {
                                    string modExternalId = (string)modStatement.getAttribute("externalid");
                                    if (com.ms.vjsharp.lang.StringImpl.equals(externalId, modExternalId)) {
                                        // The child's metadata is taken from the same map by the
                                        // child's ID and then bound to the matched mod statement.
                                        com.quavanex.selveto.ipdutilities.IPDObjectMetaData childMetaData = (com.quavanex.selveto.ipdutilities.IPDObjectMetaData)iOMDs.get(child.getID());
                                        childMetaData.setBdo(modStatement);
                                        // Removing the matched statement prevents it from matching
                                        // a second child and keeps it out of the deletion loop
                                        // below. The break stops at the first match.
                                        modStatements.removeElementAt(modIndex);
                                        children.removeElementAt(childIndex);
                                        try {
                                            com.quavanex.selveto.ipdutilities.IPDPPRServicesIPD.setBdoAttributesFromInstance(iConnector, child, modStatement);
                                        } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRReplicaException ex) {
                                            com.quavanex.selveto.ipdutilities.IPDPPRServicesUtil.logException((java.lang.Exception)ex);
                                        } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException) {
                                            // An IPD error while writing attributes records error
                                            // code 6 for that mod statement. Processing then
                                            // continues.
                                            com.quavanex.selveto.ipdutilities.IPDPPRServicesIPD.createErrorInstance(oErrors, modStatement.getId(), 6);
                                        }
                                        break;
                                    }
                                } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException ex) {
                                    com.quavanex.selveto.ipdutilities.IPDPPRServicesUtil.logException((java.lang.Exception)ex);
                                }
                            }
                        } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRReplicaAttributeNotFoundException ex) {
                            // A child without "externalid" cannot be matched. It stays in children
                            // and no statement is bound to it.
                            ex.toCSE();
                        }
                    }
                    // Mod statements that no child matched are deleted with mode 1. A failure
                    // records error code 6 under the id, which is null if getId failed.
                    for (int remainingIndex = 0; remainingIndex < modStatements.size(); remainingIndex++) {
                        com.quavanex.selveto.ipdif.IPDBaseDataObject obsolete = (com.quavanex.selveto.ipdif.IPDBaseDataObject)modStatements.elementAt(remainingIndex);
                        string obsoleteId = null;
                        try {
                            obsoleteId = obsolete.getId();
                        } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException ex) {
                            com.quavanex.selveto.ipdutilities.IPDPPRServicesUtil.logException((java.lang.Exception)ex);
                        }
                        try {
                            obsolete.delete(1);
                        } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException) {
                            com.quavanex.selveto.ipdutilities.IPDPPRServicesIPD.createErrorInstance(oErrors, obsoleteId, 6);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Deletes all mod statement children of a start or action proxy object when a child
        /// instance is itself a mod statement, or when its "relation_modstatement" value is an
        /// empty array.
        /// </summary>
        [System.Obsolete]
        public static void removeModStatements(com.quavanex.selveto.ipdif.IPDConnector iConnector, java.util.Hashtable iOMDs, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica oErrors) {
            java.util.Enumeration keys = iOMDs.keys();
            while (keys.hasMoreElements()) {
                string key = (string)keys.nextElement();
                com.quavanex.selveto.ipdutilities.IPDObjectMetaData metaData = (com.quavanex.selveto.ipdutilities.IPDObjectMetaData)iOMDs.get(key);
                if (metaData.getBdo() != null) if (com.ms.vjsharp.lang.StringImpl.equals(metaData.getType(), "startobjects") || com.ms.vjsharp.lang.StringImpl.equals(metaData.getType(), "actionproxy")) {
                    java.util.Vector children = null;
                    try {
                        children = metaData.getChildren();
                    } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRReplicaMultipleInstancesException ex) {
                        com.quavanex.selveto.ipdutilities.IPDPPRServicesUtil.logException((java.lang.Exception)ex);
                    } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException ex) {
                        com.quavanex.selveto.ipdutilities.IPDPPRServicesUtil.logException((java.lang.Exception)ex);
                    }
                    bool removeAll = false;
                    for (int index = 0; index < children.size(); index++) {
                        com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance child = (com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance)children.elementAt(index);
                        if (com.ms.vjsharp.lang.StringImpl.equals(child.getClassDef().getName(), "modstatement")) {
                            removeAll = true;
                            break;
                        }
                    }
                    if (!removeAll) {
                        com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance instance = metaData.getInstance();
                        try {
                            object value = instance.getValue(new java.lang.StringBuffer().append("relation_").append("modstatement").ToString());
                            // An empty array, as opposed to a missing attribute, is what requests
                            // removal of all statements. A missing attribute changes nothing.
                            if (value != null && value is com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance[] && ((com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance[])value).Length == 0) removeAll = true;
                        } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRReplicaAttributeNotFoundException) {
                        }
                    }
                    if (removeAll) {
                        java.util.Enumeration modStatements = null;
                        try {
                            modStatements = metaData.getBdo().getChildren("modstatement");
                        } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException ex) {
                            com.quavanex.selveto.ipdutilities.IPDPPRServicesUtil.logException((java.lang.Exception)ex);
                        }
                        while (modStatements.hasMoreElements()) {
                            com.quavanex.selveto.ipdif.IPDBaseDataObject modStatement = (com.quavanex.selveto.ipdif.IPDBaseDataObject)modStatements.nextElement();
                            try {
                                modStatement.delete(1);
                            } catch (com.quavanex.selveto.pprwebbrowser.exception.PPRIPDException ex) {
                                // Each failed deletion adds an error instance keyed by the map
                                // key, with the exception attached.
                                com.quavanex.selveto.ipdutilities.IPDPPRServicesIPD.createErrorInstance(oErrors, key, ex);
                            }
                        }
                    }
                }
            }
        }
    }
}
