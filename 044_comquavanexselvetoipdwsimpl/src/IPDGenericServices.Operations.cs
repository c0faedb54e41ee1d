// The 16 operations of IPPRGenericServices2 in IPDGenericServices, in the form of
// the operations beside them (connector from the session, profiler measurement, PPR exceptions sent as
// CATServiceException) over the helpers of IPDPPRServicesImpl and 027.
using System;

using com.ms.vjsharp.lang;

using com.quavanex.catjsystem.catjsyreplica;
using com.quavanex.catjwsinfra;
using com.quavanex.catjwsinfra.catjwsitype;
using com.quavanex.pprgenericws;

using com.quavanex.selveto.pprwebbrowser.exception;
using com.quavanex.selveto.pprwebbrowser.ipd;
using com.quavanex.selveto.pprwebbrowser.util;

using com.quavanex.selveto.ipdif;
using com.quavanex.selveto.ipdutilities;

namespace com.quavanex.selveto.ipdwsimpl
{
    public partial class IPDGenericServices
    {
        /// <summary>
        /// The single identifier is wrapped in a one-element array. The status and the replica come
        /// from getObjects.
        /// </summary>
        public virtual com.quavanex.pprgenericws.Status getObject(SessionToken iSessionId, Identifier iObjectIdentifier, SelectClause iSelectClause, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oResults)
        {
            return getObjects(iSessionId, new Identifier[] { iObjectIdentifier }, iSelectClause, oResults);
        }

        public virtual com.quavanex.pprgenericws.Status getObjects(SessionToken iSessionId, Identifier[] iIdentifiers, SelectClause iSelectClause, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oResults)
        {
            // The connector and type cache are taken before the measurement and outside the try. A
            // failure here therefore begins no measurement and does not pass through the
            // PPRException handling below.
            IPDConnector connector = IPDPPRServicesUtil.getIPDConnectorCatEx(iSessionId);
            IPDTypeCache typeCache = IPDPPRServicesUtil.getIPDTypeCacheCatEx(iSessionId);
            // The number returned here must go back to endWSMeasurement in the finally block, so
            // each call that begins a measurement also ends it.
            long api = WebServiceProfiler.getInstance().beginWSMeasurement(connector.getClientId(), "IPDGenericServices.getObjects");
            // The status starts as STATUS_FAIL, so when an exception is thrown the measurement is
            // ended as unsuccessful.
            com.quavanex.pprgenericws.Status status = Constants.STATUS_FAIL;
            try
            {
                // The select clause's value is wrapped in a SelectExpression for the parser.
                IPDSelectParser parser = new IPDSelectParser(connector, typeCache, new SelectExpression(iSelectClause.getValue()));
                status = IPDPPRServicesImpl.getObjectsInternal(connector, iIdentifiers, parser, oResults);
            }
            catch (PPRException pe)
            {
                IPDPPRServicesUtil.logException(pe);
                // Only a PPRException is logged and rethrown as the exception toCSE returns. Any
                // other exception leaves unchanged.
                throw pe.toCSE();
            }
            finally
            {
                WebServiceProfiler.getInstance().endWSMeasurement(connector.getClientId(), api, status.Equals(Constants.STATUS_OK));
            }
            return status;
        }

        public virtual com.quavanex.pprgenericws.Status queryObjects(SessionToken iSessionId, SelectExpression iSelectExpression, int StartRange, int EndRange, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oResults)
        {
            IPDConnector connector = IPDPPRServicesUtil.getIPDConnectorCatEx(iSessionId);
            IPDTypeCache typeCache = IPDPPRServicesUtil.getIPDTypeCacheCatEx(iSessionId);
            long api = WebServiceProfiler.getInstance().beginWSMeasurement(connector.getClientId(), "IPDGenericServices.queryObjects");
            // The select text is logged to _datatrace before the query runs, so it is logged even
            // when the query fails.
            IPDPPRServicesUtil.logAttribute(_datatrace, "select", iSelectExpression.getValue());
            com.quavanex.pprgenericws.Status status = Constants.STATUS_FAIL;
            try
            {
                // The start and end of the range are passed to the helper as given.
                status = IPDPPRServicesImpl.queryObjectsInternal(connector, typeCache, iSelectExpression, StartRange, EndRange, oResults);
            }
            catch (PPRException pe)
            {
                IPDPPRServicesUtil.logException(pe);
                throw pe.toCSE();
            }
            finally
            {
                WebServiceProfiler.getInstance().endWSMeasurement(connector.getClientId(), api, status.Equals(Constants.STATUS_OK));
            }
            return status;
        }

        /// <summary>The number of objects queryObjects gives for the expression.</summary>
        public virtual com.quavanex.pprgenericws.Status queryObjectsCount(SessionToken iSessionId, SelectExpression iSelectExpression, IntHolder oResultsCount)
        {
            // A fresh holder is used, so the caller gets only the count. The count is set whatever
            // status queryObjects returns; if queryObjects throws, it is never set.
            com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder results = new com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder();
            com.quavanex.pprgenericws.Status status = queryObjects(iSessionId, iSelectExpression, 0, -1, results);
            // Instances are counted with getAllIPDInstances(""). The range passed above is 0 to
            // -1.
            oResultsCount.setValue(new IPDReplica(results.getValue()).getAllIPDInstances("").Length);
            return status;
        }

        public virtual com.quavanex.pprgenericws.Status expandObject(SessionToken iSessionId, Identifier iStartObjectIdentifier, string iRelationName, DirEnum iDirection, SelectExpression iSelectExpression, int iNumberOfLevels, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oResults)
        {
            // The single form takes the select expression before the number of levels, and the
            // plural form takes them the other way round. The arguments are swapped here to match.
            return expandObjects(iSessionId, new Identifier[] { iStartObjectIdentifier }, iRelationName, iDirection, iNumberOfLevels, iSelectExpression, oResults);
        }

        public virtual com.quavanex.pprgenericws.Status expandObjects(SessionToken iSessionId, Identifier[] iStartObjectIdentifiers, string iRelationName, DirEnum iDirection, int iNumberOfLevels, SelectExpression iSelectExpression, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oResults)
        {
            IPDConnector connector = IPDPPRServicesUtil.getIPDConnectorCatEx(iSessionId);
            IPDTypeCache typeCache = IPDPPRServicesUtil.getIPDTypeCacheCatEx(iSessionId);
            long api = WebServiceProfiler.getInstance().beginWSMeasurement(connector.getClientId(), "IPDGenericServices.expandObjects");
            IPDPPRServicesUtil.logAttribute(_datatrace, "relation", iRelationName);
            com.quavanex.pprgenericws.Status status = Constants.STATUS_FAIL;
            try
            {
                // A new replica named "EXPAND_OBJECTS" replaces whatever the holder held. The
                // helper fills it through the IPDReplica wrapper made on the same replica.
                oResults.setValue(new Replica("EXPAND_OBJECTS"));
                // Here the parser gets the SelectExpression directly; getObjects first wraps the
                // clause's value in one.
                IPDSelectParser parser = new IPDSelectParser(connector, typeCache, iSelectExpression);
                status = IPDPPRServicesImpl.expandObjectsInternal(connector, iStartObjectIdentifiers, iRelationName, iDirection, iNumberOfLevels, parser, new IPDReplica(oResults.getValue()));
            }
            catch (PPRException pe)
            {
                IPDPPRServicesUtil.logException(pe);
                throw pe.toCSE();
            }
            finally
            {
                WebServiceProfiler.getInstance().endWSMeasurement(connector.getClientId(), api, status.Equals(Constants.STATUS_OK));
            }
            return status;
        }

        /// <summary>The number of objects expandObject finds (the start objects not counted).</summary>
        public virtual com.quavanex.pprgenericws.Status expandObjectCount(SessionToken iSessionId, Identifier iStartObjectIdentifier, string iRelationName, DirEnum iDirection, SelectExpression iSelectExpression, int iNumberOfLevels, IntHolder oNumberOfEntities)
        {
            return expandObjectsCount(iSessionId, new Identifier[] { iStartObjectIdentifier }, iRelationName, iDirection, iSelectExpression, iNumberOfLevels, oNumberOfEntities);
        }

        public virtual com.quavanex.pprgenericws.Status expandObjectsCount(SessionToken iSessionId, Identifier[] iStartObjectIdentifiers, string iRelationName, DirEnum iDirection, SelectExpression iSelectExpression, int iNumberOfLevels, IntHolder oNumberOfEntities)
        {
            com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder results = new com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder();
            com.quavanex.pprgenericws.Status status = expandObjects(iSessionId, iStartObjectIdentifiers, iRelationName, iDirection, iNumberOfLevels, iSelectExpression, results);
            // The count is taken from the replica expandObjects filled. It is read with
            // getAllIPDInstances(WSArgConstants.MODELNAME_STARTOBJECTS), where queryObjectsCount
            // passes "".
            oNumberOfEntities.setValue(new IPDReplica(results.getValue()).getAllIPDInstances(WSArgConstants.MODELNAME_STARTOBJECTS).Length);
            return status;
        }

        public virtual com.quavanex.pprgenericws.Status createObject(SessionToken iSessionId, Replica iData, IdentifierHolder oObjectIdentifier)
        {
            IdentifierArrayHolder identifiers = new IdentifierArrayHolder();
            com.quavanex.pprgenericws.Status status = createObjects(iSessionId, iData, identifiers);
            // The holder is set only when at least one object was created. Otherwise it keeps the
            // value it came with, while the status from createObjects is still returned.
            if (identifiers.getValue() != null && identifiers.getValue().Length > 0)
                oObjectIdentifier.setValue(identifiers.getValue()[0]);
            return status;
        }

        /// <summary>Creates an object for each instance of the replica that names its father (createobject_fatherid).</summary>
        public virtual com.quavanex.pprgenericws.Status createObjects(SessionToken iSessionId, Replica iData, IdentifierArrayHolder oObjectIdentifiers)
        {
            IPDConnector connector = IPDPPRServicesUtil.getIPDConnectorCatEx(iSessionId);
            long api = WebServiceProfiler.getInstance().beginWSMeasurement(connector.getClientId(), "IPDGenericServices.createObjects");
            com.quavanex.pprgenericws.Status status = Constants.STATUS_FAIL;
            try
            {
                IPDReplica container = new IPDReplica(iData);
                IPDInstance[] instances = container.getAllIPDInstances("");
                java.util.Vector created = new java.util.Vector();
                status = Constants.STATUS_OK;
                // The loop stops after the first call that returns a status other than STATUS_OK.
                // The identifier holder of that call is still added to the result before the loop
                // ends.
                for (int i = 0; i < instances.Length && status == Constants.STATUS_OK; i++)
                {
                    // An instance is skipped, and gets no identifier, when its class has no father
                    // attribute or its value is null or empty. For example, with three instances
                    // where only the second lacks one, two objects are created and two identifiers
                    // are returned.
                    if (!container.hasAttribute(instances[i].getClassDef().getName(), WSArgConstants.ATTRIBUTE_FATHERID)
                        || string.IsNullOrEmpty((string)container.getValue(instances[i], WSArgConstants.ATTRIBUTE_FATHERID)))
                        continue;
                    IdentifierHolder identifier = new IdentifierHolder();
                    status = IPDPPRServicesImpl.createObjectInternal(connector, container, instances[i], identifier);
                    created.addElement(identifier.getValue());
                }
                // The identifiers are in the order the instances were processed.
                Identifier[] result = new Identifier[created.size()];
                created.copyInto(result);
                oObjectIdentifiers.setValue(result);
            }
            catch (PPRException pe)
            {
                IPDPPRServicesUtil.logException(pe);
                throw pe.toCSE();
            }
            finally
            {
                WebServiceProfiler.getInstance().endWSMeasurement(connector.getClientId(), api, status.Equals(Constants.STATUS_OK));
            }
            return status;
        }

        public virtual com.quavanex.pprgenericws.Status deleteObject(SessionToken iSessionId, Identifier iObjectIdentifier)
        {
            // The single identifier is wrapped in a one-element array. The status comes from
            // deleteObjects.
            return deleteObjects(iSessionId, new Identifier[] { iObjectIdentifier });
        }

        /// <summary>Deletes the objects (delete mode 0) and commits; on an error nothing is committed.</summary>
        public virtual com.quavanex.pprgenericws.Status deleteObjects(SessionToken iSessionId, Identifier[] iObjectIdentifiers)
        {
            IPDConnector connector = IPDPPRServicesUtil.getIPDConnectorCatEx(iSessionId);
            long api = WebServiceProfiler.getInstance().beginWSMeasurement(connector.getClientId(), "IPDGenericServices.deleteObjects");
            com.quavanex.pprgenericws.Status status = Constants.STATUS_FAIL;
            try
            {
                // All deletes share one transaction. A PPRException from any of them rolls back
                // the deletes already made in this call. An empty array reaches the commit at once
                // and returns STATUS_OK.
                for (int i = 0; i < iObjectIdentifiers.Length; i++)
                    IPDPPRServicesImpl.deleteObjectInternal(connector, iObjectIdentifiers[i], 0);
                connector.commitTransaction();
                status = Constants.STATUS_OK;
            }
            catch (PPRException pe)
            {
                connector.rollbackTransaction();
                IPDPPRServicesUtil.logException(pe);
                throw pe.toCSE();
            }
            finally
            {
                WebServiceProfiler.getInstance().endWSMeasurement(connector.getClientId(), api, status.Equals(Constants.STATUS_OK));
            }
            return status;
        }

        /// <summary>
        /// Writes the replica into the database: locks its objects, walks the structure from the start
        /// objects (values into the existing objects), creates the relation objects, updates the
        /// modification statements of the action proxies and commits. Errors become "error" instances
        /// of the replica; with any of them the status is STATUS_FAIL and nothing is committed.
        /// </summary>
        public virtual com.quavanex.pprgenericws.Status updateObjects(SessionToken iSessionId, Replica iData)
        {
            IPDConnector connector = IPDPPRServicesUtil.getIPDConnectorCatEx(iSessionId);
            long api = WebServiceProfiler.getInstance().beginWSMeasurement(connector.getClientId(), "IPDGenericServices.updateObjects");
            com.quavanex.pprgenericws.Status status = Constants.STATUS_FAIL;
            try
            {
                IPDReplica container = new IPDReplica(iData);
                // The replica's objects are locked before any of them is read or changed.
                IPDPPRServicesIPD.lockReplicaObjects(connector, container);
                java.util.Hashtable omds = new java.util.Hashtable();
                // Each start instance becomes a root entry keyed by its replica ID. fillOmdHash
                // then adds the entries reachable from it to the same table, so an object reached
                // from two roots is kept under one key.
                IPDInstance[] starts = container.getStartIPDInstances();
                for (int i = 0; i < starts.Length; i++)
                {
                    IPDObjectMetaData root = new IPDObjectMetaData(connector, container, starts[i], null, 0);
                    omds.put(container.getID(starts[i]), root);
                    IPDPPRServicesIPD.fillOmdHash(omds, root, connector, container);
                }
                // Relations are created only after every root has been walked, so both ends of a
                // relation are already in the table. The order of a Hashtable's enumeration is not
                // the order of the start instances.
                java.util.Enumeration all = omds.elements();
                while (all.hasMoreElements())
                {
                    IPDObjectMetaData omd = (IPDObjectMetaData)all.nextElement();
                    // Only entries that are relations and return null from getBdo are created
                    // here.
                    if (omd.getBdo() == null && omd.isRelation())
                        IPDPPRServicesIPD.createRelation(omd, omds, connector);
                }
                IPDPPRServicesImpl.updateModStatements(connector, omds, container);
                // The error instances are read after updateModStatements, so error instances added
                // by any step before it decide between commit and rollback.
                IPDInstance[] errors = container.getIPDInstancesFromClass(WSArgConstants.MODELNAME_ERROR);
                if (errors == null || errors.Length == 0)
                {
                    connector.commitTransaction();
                    status = Constants.STATUS_OK;
                }
                else
                    connector.rollbackTransaction();
            }
            catch (PPRException pe)
            {
                connector.rollbackTransaction();
                IPDPPRServicesUtil.logException(pe);
                throw pe.toCSE();
            }
            finally
            {
                WebServiceProfiler.getInstance().endWSMeasurement(connector.getClientId(), api, status.Equals(Constants.STATUS_OK));
            }
            return status;
        }

        public virtual com.quavanex.pprgenericws.Status getAttributesDefinitions(SessionToken iSessionId, ClassAndExtensions[] iTypes, ModeClause iModeClause, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oAttributes)
        {
            IPDConnector connector = IPDPPRServicesUtil.getIPDConnectorCatEx(iSessionId);
            IPDTypeCache typeCache = IPDPPRServicesUtil.getIPDTypeCacheCatEx(iSessionId);
            long api = WebServiceProfiler.getInstance().beginWSMeasurement(connector.getClientId(), "IPDGenericServices.getAttributesDefinitions");
            com.quavanex.pprgenericws.Status status = Constants.STATUS_FAIL;
            // The mode clause is logged outside the try, before any definition is read.
            IPDPPRServicesUtil.logModeClause(_datatrace, iModeClause);
            try
            {
                // A new replica named "GET_ATTRDEF" replaces whatever the holder held. Every
                // requested type writes its definitions into this one replica.
                oAttributes.setValue(new Replica("GET_ATTRDEF"));
                IPDReplica localEnv = new IPDReplica(oAttributes.getValue());
                for (int i = 0; i < iTypes.Length; i++)
                {
                    ClassIdentifier type = iTypes[i].getClassId();
                    IPDPPRServicesUtil.logClassIdentifier(_datatrace, type);
                    IPDPPRServicesImpl.getAttributesDefinitionInternal(connector, typeCache, type, iTypes[i].getExtensionIDs(), iModeClause, localEnv);
                    // The class identifier's ID is turned into a string for addAttributeProperties
                    // with StringImpl.createString.
                    IPDPPRServicesImpl.addAttributeProperties(connector, StringImpl.createString(type.getID()), iModeClause, localEnv, false);
                }
                // STATUS_OK is set only after every type has been handled. A PPRException from any
                // type leaves it at STATUS_FAIL and throws.
                status = Constants.STATUS_OK;
            }
            catch (PPRException pe)
            {
                IPDPPRServicesUtil.logException(pe);
                throw pe.toCSE();
            }
            finally
            {
                WebServiceProfiler.getInstance().endWSMeasurement(connector.getClientId(), api, status.Equals(Constants.STATUS_OK));
            }
            return status;
        }

        public virtual com.quavanex.pprgenericws.Status getAttributesDisplayDefinition(SessionToken iSessionId, ClassIdentifier iType, ClassIdentifier[] iExtensions, ModeClause iModeClause, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oAttributes, com.quavanex.pprgenericws.pprvisualdef.PPRDisplayDefinitionHolder oDisplayCharacteristics)
        {
            com.quavanex.pprgenericws.pprvisualdef.PPRDisplayDefinitionArrayHolder displays = new com.quavanex.pprgenericws.pprvisualdef.PPRDisplayDefinitionArrayHolder();
            // The type and its extensions become the only entry of the request, so a normal return
            // fills the display array with exactly one entry. Its first slot is the answer.
            com.quavanex.pprgenericws.Status status = getAttributesDisplayDefinitions(iSessionId, new ClassAndExtensions[] { new ClassAndExtensions(iType, iExtensions) }, iModeClause, oAttributes, displays);
            oDisplayCharacteristics.setValue(displays.getValue()[0]);
            return status;
        }

        public virtual com.quavanex.pprgenericws.Status getAttributesDisplayDefinitions(SessionToken iSessionId, ClassAndExtensions[] iTypes, ModeClause iModeClause, com.quavanex.catjwsinfra.catjwsitype.ReplicaHolder oAttributes, com.quavanex.pprgenericws.pprvisualdef.PPRDisplayDefinitionArrayHolder oDisplayCharacteristics)
        {
            IPDConnector connector = IPDPPRServicesUtil.getIPDConnectorCatEx(iSessionId);
            IPDTypeCache typeCache = IPDPPRServicesUtil.getIPDTypeCacheCatEx(iSessionId);
            long api = WebServiceProfiler.getInstance().beginWSMeasurement(connector.getClientId(), "IPDGenericServices.getAttributesDisplayDefinitions");
            com.quavanex.pprgenericws.Status status = Constants.STATUS_FAIL;
            IPDPPRServicesUtil.logModeClause(_datatrace, iModeClause);
            try
            {
                oAttributes.setValue(new Replica("GET_ATTRDEF"));
                IPDReplica localEnv = new IPDReplica(oAttributes.getValue());
                // The array is sized by the request, and each slot i is the display of type i. An
                // empty request gives an empty array and STATUS_OK.
                com.quavanex.pprgenericws.pprvisualdef.PPRDisplayDefinition[] displays = new com.quavanex.pprgenericws.pprvisualdef.PPRDisplayDefinition[iTypes.Length];
                for (int i = 0; i < iTypes.Length; i++)
                {
                    IPDPPRServicesUtil.logClassIdentifier(_datatrace, iTypes[i].getClassId());
                    com.quavanex.pprgenericws.pprvisualdef.PPRDisplayDefinitionHolder display = new com.quavanex.pprgenericws.pprvisualdef.PPRDisplayDefinitionHolder();
                    // All the types write into the same replica. Each type's display comes back
                    // through a holder of its own.
                    IPDPPRServicesImpl.getAttributesDisplayDefinitionInternal(connector, typeCache, iTypes[i].getClassId(), iTypes[i].getExtensionIDs(), iModeClause, localEnv, display);
                    displays[i] = display.getValue();
                }
                oDisplayCharacteristics.setValue(displays);
                status = Constants.STATUS_OK;
            }
            catch (PPRException pe)
            {
                IPDPPRServicesUtil.logException(pe);
                throw pe.toCSE();
            }
            finally
            {
                WebServiceProfiler.getInstance().endWSMeasurement(connector.getClientId(), api, status.Equals(Constants.STATUS_OK));
            }
            return status;
        }
    }
}
