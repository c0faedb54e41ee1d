/*
 * Builds an in-memory IPDReplica from IPD data: it declares class defs and attributes on demand,
 * creates instances from data objects, folders and configuration entries, and links instances
 * through multi-valued relationship attributes. Data enters as IPDConnector and IPDBaseDataObject
 * values, passes through config manager and IPDSelectParser lookups, and ends as ClassDef and
 * IPDInstance entries in the replica passed to every method, which is the state the calls share.
 * Objects already stored under "startobjects" are reused instead of being created twice.
 * Basic-object class defs carry names of the form "father _ relation _ counter _ type", rebuilt
 * step by step by modifyClassName and split by parseClassName. For type descriptions,
 * createRelationStructure must create the pprrelation, pcrelation and pcinfo class defs before its
 * private helpers fill them.
 */
using System;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;

namespace com.quavanex.selveto.ipdutilities
{
	/// <summary>
	///  Services that fill a replica with class definitions and instances
	/// </summary>

	[JavaInterfaces("1;com/quavanex/selveto/ipdutilities/Constants;")]
	public partial class IPDPPRServicesReplica //extends Object
		: Constants
	{
		/// <summary>
		/// Trace handle for this class, obtained once when the class is initialized.
		/// </summary>
		static private com.quavanex.catjsystem.CATTrace _trace = IPDUtilities.getTrace(typeof(IPDPPRServicesReplica));
		/// <summary>
		/// Creates one instance of the given basic-object class def for a data object and fills its
		/// three String attributes: the object's "name" attribute, its type name, and the icon name
		/// the config manager returns for that type. The data object's id serves both as the
		/// instance id and, through setID, as the id later used by addChildrenToInstance to merge
		/// instances.
		/// </summary>
		[JavaThrownExceptions( "2;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;com/quavanex/selveto/pprwebbrowser/exception/PPRReplicaAttributeNotFoundException;" )]
		public static void  addBasicObjectInstanceToClassDef(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica ipdReplica, com.quavanex.catjsystem.catjsyreplica.ClassDef aBasicObjectClassDef, com.quavanex.selveto.ipdif.IPDBaseDataObject aBaseDataObject)
		{
			System.String dataObjectId = aBaseDataObject.getId();
			com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance basicObjectInstance = ipdReplica.createIPDInstance(aBasicObjectClassDef.getName(), dataObjectId);
			System.Object name = aBaseDataObject.getAttribute("name");
			System.Object typeName = aBaseDataObject.getTypeName();
			// The type name is cast to String for the icon lookup, while the uncast value is
			// stored as "typename" below.
			System.Object iml = IPDPPRServicesUtil.getConfigManager().getIconName(ipdConnector, (System.String) typeName);
			ipdReplica.setID(basicObjectInstance, dataObjectId);
			ipdReplica.setValue(basicObjectInstance, "name", name);
			ipdReplica.setValue(basicObjectInstance, "iconname", iml);
			ipdReplica.setValue(basicObjectInstance, "typename", typeName);
		}
		
		/// <summary>
		/// Delegates to getBasicObjectClassDef, so each call creates a new, uniquely named class
		/// def rather than reusing one.
		/// </summary>
		public static com.quavanex.catjsystem.catjsyreplica.ClassDef addBasicObjectClassDef(com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica aReplica)
		{
		  return getBasicObjectClassDef(aReplica);
		}
		/// <summary>
		/// Vector overload: copies the elements into an IPDInstance array and hands it to the array
		/// overload; an element that is not an IPDInstance fails at the cast.
		/// </summary>
		[JavaThrownExceptions( "1;com/quavanex/selveto/pprwebbrowser/exception/PPRReplicaAttributeNotFoundException;" )]
		public static void  addChildrenToInstance(com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica iContainer, com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance iStartObject, java.util.Vector childrenInsts, System.String relattribute)
		{
			int len = childrenInsts.size();
			com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance[] childrenArray = new com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance[len];
			for (int i = 0; i < childrenInsts.size(); i++)
				childrenArray[i] = (com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance) childrenInsts.elementAt(i);
			addChildrenToInstance(iContainer, iStartObject, childrenArray, relattribute);
		}
		/// <summary>
		/// Ensures iStartObject's class def has the multi-valued relationship attribute
		/// iRelattribute, then merges iChildrenInsts into the instances already stored under it.
		/// Old and new instances are keyed by their replica id, so a child whose id is already
		/// present replaces the old entry instead of being added twice. Example: old [A(id1),
		/// B(id2)] plus new [B'(id2), C(id3)] gives three instances A, B', C. The result order
		/// follows Hashtable enumeration, not insertion order. Null entries in iChildrenInsts are
		/// skipped in both passes.
		/// </summary>
		[JavaThrownExceptions( "1;com/quavanex/selveto/pprwebbrowser/exception/PPRReplicaAttributeNotFoundException;" )]
		public static void  addChildrenToInstance(com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica container, com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance iStartObject, com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance[] iChildrenInsts, System.String iRelattribute)
		{
			//First add the types of the children to the class def of the container
			java.util.Hashtable childTypes = new java.util.Hashtable();
			// The Hashtable is used as a set: only its keys, the distinct class names of the
			// non-null children, are read below.
			for (int i = 0; i < iChildrenInsts.Length; i++)
			{
				if (iChildrenInsts[i] != null)
					childTypes.put(iChildrenInsts[i].getClassDef().getName(), "");
			}

			int len = childTypes.size();
			System.String[] refnames = new System.String[len];

			java.util.Enumeration en = childTypes.keys();
			for (int j = 0; en.hasMoreElements(); j++)
				refnames[j] = (System.String) en.nextElement();

			// addRefAttribute creates the attribute only when the lookup fails, so repeated calls
			// for the same relation leave the definition as it is.
			addRefAttribute(container, iStartObject.getClassDef(), iRelattribute, refnames);

			//Now add the instances
			java.util.Hashtable ht = new java.util.Hashtable();
			com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance[] oldinstances = null, newinstances = null;
			// A null value means nothing was stored yet; the merge then holds only the new
			// children.
			oldinstances = (com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance[]) container.getValue(iStartObject, iRelattribute);

			if (oldinstances != null)
			{
				for (int j = 0; j < oldinstances.Length; j++)
					ht.put(container.getID(oldinstances[j]), oldinstances[j]);
			}

			for (int j = 0; j < iChildrenInsts.Length; j++)
			{
				if (iChildrenInsts[j] != null)
					ht.put(container.getID(iChildrenInsts[j]), iChildrenInsts[j]);
			}

			len = ht.size();
			newinstances = new com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance[len];
			en = ht.elements();
			for (int j = 0; en.hasMoreElements(); j++)
				newinstances[j] = (com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance) en.nextElement();

			// The merged array replaces the previous value as a whole.
			container.setValue(iStartObject, iRelattribute, newinstances);
		}
		/// <summary>
		/// Returns the replica instance for a data object, creating it only when no instance with
		/// that id exists in "startobjects". A new instance is built through getPropertiesClassDef
		/// and getProperties; when the select parser yields no class def for the object's type, the
		/// method returns null and nothing is added.
		/// </summary>
		[JavaThrownExceptions( "4;com/quavanex/selveto/pprwebbrowser/exception/PPRSelectException;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDAttributeNotFoundException;com/quavanex/selveto/pprwebbrowser/exception/PPRReplicaAttributeNotFoundException;" )]
		public static com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance addObject(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, com.quavanex.selveto.ipdif.IPDBaseDataObject iObject, IPDSelectParser selparser, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica ioResult)
		{
            System.String objectid = iObject.getId();
			com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance tempInstance = ioResult.getIPDInstance(objectid, "startobjects");
			//Solve problems with aggregates -> returns object twice, if several aggregates present for this object
			if (tempInstance != null)
				return tempInstance;
			System.String typeName = iObject.getTypeName();
			com.quavanex.catjsystem.catjsyreplica.ClassDef aClassDef = getPropertiesClassDef(ipdConnector, typeName, selparser, ioResult);
			if (aClassDef != null)
				tempInstance = getProperties(ipdConnector, ioResult, iObject, aClassDef);
			return tempInstance;
		}
		[JavaThrownExceptions( "2;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;com/quavanex/selveto/pprwebbrowser/exception/PPRReplicaAttributeNotFoundException;" )]
		public static com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance addFolder( com.quavanex.selveto.ipdif.IPDConnector ipdConnector, System.String iFolderInfo, IPDSelectParser selparser, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica ioResult)
		{
			//The first two tokens of the folderinfo are skipped, the next ones hold the folder type and name.
			System.String folderType = null, name = null;
			java.util.StringTokenizer st = new java.util.StringTokenizer(iFolderInfo, "@");
			st.nextElement();
			st.nextElement();
			folderType = (System.String) st.nextElement();
			name = (System.String) st.nextElement();

			// A class def per folder type is created once, with "name" and "bitmap" String
			// attributes, and reused for later folders of that type.
			com.quavanex.catjsystem.catjsyreplica.ClassDef folderClassDef = ioResult.getClassDef(folderType);
			if (folderClassDef == null)
			{
				folderClassDef = ioResult.createClassDef(folderType);
				ioResult.createAttribute(folderType, "name", com.quavanex.catjsystem.catjsyreplica.AttributeType.String);
				ioResult.createAttribute(folderType, "bitmap", com.quavanex.catjsystem.catjsyreplica.AttributeType.String);
			}
			// The whole folder info string, not just the name, is the instance id, so two folders
			// differing only in the skipped tokens still get distinct ids.
			com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance tempInstance = ioResult.createIPDInstance(folderClassDef.getName(), iFolderInfo);

			ioResult.setValue(tempInstance, "name", name);
			ioResult.setValue(tempInstance, "bitmap", IPDPPRServicesIPD.getTypebasedBitmap(ipdConnector, folderType));
			return tempInstance;
		}
		/// <summary>
		/// Maps the object type to the parser's matching type name, reuses a class def of that name
		/// if the replica already has one, and otherwise lets the parser build it from the selected
		/// attributes. A null result means the type is not part of the selection, and callers then
		/// create no instance.
		/// </summary>
		[JavaThrownExceptions( "3;com/quavanex/selveto/pprwebbrowser/exception/PPRSelectException;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;com/quavanex/selveto/pprwebbrowser/exception/PPRReplicaAttributeNotFoundException;" )]
		public static com.quavanex.catjsystem.catjsyreplica.ClassDef getPropertiesClassDef(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, System.String objectType, IPDSelectParser selparser, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica ioResult)
		{
			System.String typeClassDefName = selparser.getMatchingType(objectType);

			//First, check if the Classdef already exists
			com.quavanex.catjsystem.catjsyreplica.ClassDef typeClassDef = ioResult.getClassDef(typeClassDefName);
			if (typeClassDef == null)
			{
				typeClassDef = selparser.getSelectedAttributes(ioResult, typeClassDefName);
			    if (typeClassDef == null)
				return null;
			}
			return typeClassDef;
		}
		
		/// <summary>
		/// Ensures that the class def has a relationship attribute named iRefattrName. The lookup
		/// failing with PPRReplicaAttributeNotFoundException is the signal to create it; a newly
		/// created attribute is always multi-valued, and an existing one is left as it is.
		/// </summary>
		[JavaThrownExceptions( "1;com/quavanex/selveto/pprwebbrowser/exception/PPRReplicaAttributeNotFoundException;" )]
		public static void  addRefAttribute(com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica ipdReplica, com.quavanex.catjsystem.catjsyreplica.ClassDef iClassDef, System.String iRefattrName, System.String[] iTargetNames)
		{
			com.quavanex.catjsystem.catjsyreplica.AttributeDef refAttrDef = null;
			try
			{
				refAttrDef = ipdReplica.getAttribute(iClassDef.getName(), iRefattrName);
			}
			catch (com.quavanex.selveto.pprwebbrowser.exception.PPRReplicaAttributeNotFoundException re)
			{
				refAttrDef = ipdReplica.createAttribute(iClassDef.getName(), iRefattrName, com.quavanex.catjsystem.catjsyreplica.AttributeType.Relationship);
				refAttrDef.setMultiValuation(true);
			}
		}
		/// <summary>
		/// For a relationship data object (isDerivedFromClass2 returning nonzero for
		/// "XDORelationship"), resolves its source and target objects to replica instances, reusing
		/// those in "startobjects" or creating them, and links both to the relationship's instance.
		/// Nothing happens when either argument is null, when the parent instance belongs to one of
		/// the three root class defs, or when the object is not a relationship. The object on the
		/// far side of the search direction is then appended to the optional output vectors.
		/// </summary>
		[JavaThrownExceptions( "4;com/quavanex/selveto/pprwebbrowser/exception/PPRSelectException;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDAttributeNotFoundException;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;com/quavanex/selveto/pprwebbrowser/exception/PPRReplicaAttributeNotFoundException;" )]
		public static void  addRelatedObject(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, com.quavanex.selveto.ipdif.IPDBaseDataObject iObject, com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance iInstanceOfObject, com.quavanex.pprgenericws.DirEnum iDirection, IPDSelectParser selparser, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica ioResult, java.util.Vector ioRelatedInstances, java.util.Vector ioRelatedBDOs)
		{
			if (iInstanceOfObject == null || iObject == null) return;
			System.String parentClassName = iInstanceOfObject.getClassDef().getName();
			if (parentClassName.Equals("archivroot") ||
				parentClassName.Equals("projectroot") ||
				parentClassName.Equals("systemelementsroot"))
				return;

			if (iObject.isDerivedFromClass2( "XDORelationship") != 0)
			{
				com.quavanex.selveto.ipdif.IPDBaseDataObject source = (com.quavanex.selveto.ipdif.IPDBaseDataObject) iObject.getAttribute("relationobjectsource");
				System.String sourceId = source.getId();

				//Check, if there is already an instance existing
				com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance sourceInstance = ioResult.getIPDInstance(sourceId, "startobjects");
				// When the select parser has no class def for the source type, sourceInstance
				// stays null; addChildrenToInstance skips the null element but still declares the
				// attribute.
				if (sourceInstance == null)
				{
					System.String sourceTypeName = source.getTypeName();
					com.quavanex.catjsystem.catjsyreplica.ClassDef sourceClassDef = getPropertiesClassDef(ipdConnector, sourceTypeName, selparser, ioResult);
					if (sourceClassDef != null)
						sourceInstance = getProperties(ipdConnector, ioResult, source, sourceClassDef);
				}

				java.util.Vector coll = new java.util.Vector();
				coll.addElement(sourceInstance);
				addChildrenToInstance(ioResult, iInstanceOfObject, coll, "relationobjectsource");

				com.quavanex.selveto.ipdif.IPDBaseDataObject target = (com.quavanex.selveto.ipdif.IPDBaseDataObject) iObject.getAttribute("relationobjecttarget");
				System.String targetId = target.getId();
				com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance targetInstance = ioResult.getIPDInstance(targetId, "startobjects");
				if (targetInstance == null)
				{
					System.String targetTypeName = target.getTypeName();
					com.quavanex.catjsystem.catjsyreplica.ClassDef targetClassDef = getPropertiesClassDef(ipdConnector, targetTypeName, selparser, ioResult);
					if (targetClassDef != null)
						targetInstance = getProperties(ipdConnector, ioResult, target, targetClassDef);
				}

				coll = new java.util.Vector();
				coll.addElement(targetInstance);
				addChildrenToInstance(ioResult, iInstanceOfObject, coll, "relationobjecttarget");

				//Check direction of the search: iObject is target in relationship => relation
				//was found in a backward search => means that the object itself is the related one ( in a From Search),
				//not the instance of the object
				com.quavanex.selveto.ipdif.IPDBaseDataObject searched = target;
				com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance searchedInst = targetInstance;
				// Direction "From" reports the source as the related object; any other direction
				// string reports the target.
				if (iDirection.getDirection().Equals("From"))
				{
					searched = source;
					searchedInst = sourceInstance;
				}

				// searchedInst may be null when no class def matched its type; it is still
				// appended so both vectors grow in step.
				if (ioRelatedBDOs != null)
					ioRelatedBDOs.addElement(searched);
				if (ioRelatedInstances != null)
					ioRelatedInstances.addElement(searchedInst);
			}
		}

		/// <summary>
		/// Copies one attribute value from iSource to ioTarget within the same replica. If the
		/// source class def lacks the attribute, the method returns without change. Relationship
		/// values are merged into the target by id through addChildrenToInstance; any other type
		/// first gets a matching attribute on the target class def if missing, then has its value
		/// set directly.
		/// </summary>
		[JavaThrownExceptions( "1;com/quavanex/selveto/pprwebbrowser/exception/PPRReplicaAttributeNotFoundException;" )]
		public static void  copyValue(com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica iContainer, com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance iSource, com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance ioTarget, System.String iAttribute)
		{
			com.quavanex.catjsystem.catjsyreplica.AttributeDef attrDef = null;

			try
			{
				attrDef = iContainer.getAttribute(iSource.getClassDef().getName(), iAttribute);
			}
			catch (com.quavanex.selveto.pprwebbrowser.exception.PPRReplicaAttributeNotFoundException re)
			{
				return;
			}

			if (attrDef.getAttributeType().getName().Equals(com.quavanex.catjsystem.catjsyreplica.AttributeType.Relationship.getName()))
			{
				com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance[] sourceInstances = (com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance[]) iContainer.getValue(iSource, iAttribute);
				// A null relationship value leaves the target untouched instead of creating an
				// empty attribute.
				if (sourceInstances != null)
					addChildrenToInstance(iContainer, ioTarget, sourceInstances, iAttribute);
			}
			else
			{
				//Check whether targetclassdef has a specified attribute
				if (!iContainer.hasAttribute(ioTarget.getClassDef().getName(), iAttribute))
					iContainer.createAttribute(ioTarget.getClassDef().getName(), iAttribute, attrDef.getAttributeType());

				iContainer.setValue(ioTarget, iAttribute, iContainer.getValue(iSource, iAttribute));
			}
		}

		/// <summary>
		/// Creates a new class def with "name", "iconname" and "typename" String attributes, as
		/// filled by addBasicObjectInstanceToClassDef. The random suffix keeps names distinct when
		/// several such class defs live in one replica; modifyClassName later replaces the name,
		/// because "BasicObject_…" contains no " _ " separator and is treated as a new name there.
		/// </summary>
		public static com.quavanex.catjsystem.catjsyreplica.ClassDef getBasicObjectClassDef(com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica ipdReplica)
		{
			// Make the ClassDef Name unique by appending a random number - because several visual queries in the same admin session are possible
			com.quavanex.catjsystem.catjsyreplica.ClassDef basicObjectClassDef = ipdReplica.createClassDef("BasicObject_" + java.lang.Math.random());
			ipdReplica.createAttribute(basicObjectClassDef.getName(), "name", com.quavanex.catjsystem.catjsyreplica.AttributeType.String);
			ipdReplica.createAttribute(basicObjectClassDef.getName(), "iconname", com.quavanex.catjsystem.catjsyreplica.AttributeType.String);
			ipdReplica.createAttribute(basicObjectClassDef.getName(), "typename", com.quavanex.catjsystem.catjsyreplica.AttributeType.String);

			return basicObjectClassDef;
		}
		
        	/// <summary>
        	/// Delegates to the one-argument overload, so every call creates a fresh class def.
        	/// </summary>
        	public static com.quavanex.catjsystem.catjsyreplica.ClassDef getBasicObjectClassDef(com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica ioContainer, System.String replicaName)
		{
			return getBasicObjectClassDef(ioContainer);
		}

		
		/// <summary>
		/// Adds all children of a parent, over every child list configured for its type, as
		/// instances of one basic-object class def. Child list names come from the type cache when
		/// present; otherwise they are fetched from the config manager and cached with a null
		/// ClassDef so later parents of the same type skip the lookup. After the per-relation
		/// calls, the relation segment of the class name is set to "parent-child"; the type segment
		/// keeps the last non-empty type set by those calls.
		/// </summary>
		[JavaThrownExceptions( "2;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;com/quavanex/selveto/pprwebbrowser/exception/PPRReplicaAttributeNotFoundException;" )]
		public static void getChildrenAsBasicObjects(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica ioContainer, com.quavanex.selveto.ipdif.IPDBaseDataObject parent, com.quavanex.catjsystem.catjsyreplica.ClassDef aBasicObjectClassDef, IPDTypeCache iTypecache)
		{
			System.String typeName = parent.getTypeName();
 
			java.util.Vector childlistnames = iTypecache.getChildlistnames(typeName);
			if (childlistnames == null)
			{
				childlistnames = IPDPPRServicesUtil.getConfigManager().getChildListNamesOfObject(ipdConnector, parent, "", 2); 
				iTypecache.addType(typeName, (com.quavanex.catjsystem.catjsyreplica.ClassDef) null, childlistnames);
			}

			java.util.Enumeration en = childlistnames.elements();
			while (en.hasMoreElements())
				getChildrenAsBasicObjects(ipdConnector, ioContainer, parent, aBasicObjectClassDef, (System.String) en.nextElement());
			modifyClassName(aBasicObjectClassDef, parent.getId(), "parent-child", "", "");
		}
		/// <summary>
		/// Adds each non-null child found under one relation as a basic-object instance and renames
		/// the class def to "parentId _ relationName _ … _ type". The type segment is the
		/// children's common type; once two different types are seen, prevChildrenType is cleared
		/// and the comparison stops. Example: types [Part, Part] give "Part", [Part, Doc, Part]
		/// give "". An empty type, as for no children or mixed ones, keeps the segment already in
		/// the name.
		/// </summary>
		[JavaThrownExceptions( "2;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;com/quavanex/selveto/pprwebbrowser/exception/PPRReplicaAttributeNotFoundException;" )]
		public static void  getChildrenAsBasicObjects(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica ioContainer, com.quavanex.selveto.ipdif.IPDBaseDataObject parent, com.quavanex.catjsystem.catjsyreplica.ClassDef aBasicObjectClassDef, System.String relationName)
		{
			java.util.Enumeration childrenEnum;
			java.util.Vector childrenVector = IPDPPRServicesIPD.getChildren(parent, relationName);
			childrenEnum = childrenVector.elements();
			bool isFirstIter = true;
			System.String prevChildrenType = "";
			while (childrenEnum.hasMoreElements())
			{
				com.quavanex.selveto.ipdif.IPDBaseDataObject child = (com.quavanex.selveto.ipdif.IPDBaseDataObject) childrenEnum.nextElement();
				if (child != null)
				{
					System.String typeName = child.getTypeName();
					addBasicObjectInstanceToClassDef(ipdConnector, ioContainer, aBasicObjectClassDef, child);
					if (isFirstIter)
					{
						if (prevChildrenType.Equals(""))
							prevChildrenType = typeName;
						if (!prevChildrenType.Equals(typeName))
						{
							prevChildrenType = "";
							isFirstIter = false;
						}
					}
				}
			}
			modifyClassName(aBasicObjectClassDef, parent.getId(), relationName, "", prevChildrenType);
		}
		/// <summary>
		/// Same pattern as the relation overload of getChildrenAsBasicObjects, but over the parents
		/// that the connector finds for a child, with the relation segment set to "child-parent".
		/// The type segment is set only when all non-null parents share one type.
		/// </summary>
		[JavaThrownExceptions( "3;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDObjectNotFoundException;com/quavanex/selveto/pprwebbrowser/exception/PPRReplicaAttributeNotFoundException;" )]
		public static void  getParentsAsBasicObjects(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica ioContainer, com.quavanex.selveto.ipdif.IPDBaseDataObject child, com.quavanex.catjsystem.catjsyreplica.ClassDef aBasicObjectClassDef)
		{
			java.util.Enumeration parentsEnum = null;
			java.util.Vector parentsVector = ipdConnector.findParents( child);
			parentsEnum = parentsVector.elements();
			bool isFirstIter = true;
			System.String prevParentType = "";
			while (parentsEnum.hasMoreElements())
			{
				com.quavanex.selveto.ipdif.IPDBaseDataObject parent = (com.quavanex.selveto.ipdif.IPDBaseDataObject) parentsEnum.nextElement();
				if (parent != null)
				{
					addBasicObjectInstanceToClassDef(ipdConnector, ioContainer, aBasicObjectClassDef, parent);
					System.String typeName = parent.getTypeName();
					if (isFirstIter)
					{
						if (prevParentType.Equals(""))
							prevParentType = typeName;
						if (!prevParentType.Equals(typeName))
						{
							prevParentType = "";
							isFirstIter = false;
						}
					}
				}
			}
			modifyClassName(aBasicObjectClassDef, child.getId(), "child-parent", "", prevParentType);
		}
		
		/// <summary>
		/// Private variant that passes the type name straight to the select parser, without type
		/// matching or reuse of an existing class def.
		/// </summary>
		[Obsolete()]
		[JavaThrownExceptions( "2;com/quavanex/selveto/pprwebbrowser/exception/PPRSelectException;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;" )]
		private static com.quavanex.catjsystem.catjsyreplica.ClassDef getPropertiesClassDef(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica ioContainer, System.String typeName, IPDSelectParser selparser)
		{
			return  selparser.getSelectedAttributes(ioContainer, typeName); 
		}
		
		/// <summary>
		/// Returns the type cache's class def for typeName when there is one; otherwise creates a
		/// class def named typeName with a "bitmap" String attribute and one attribute per
		/// configured attribute of the type. An attribute is added only when its name passes
		/// Utilities.isAttributeNameValid and its type maps to a replica AttributeType; others are
		/// skipped without error. A null attribute list yields a class def with only "bitmap".
		/// </summary>
		[JavaThrownExceptions( "1;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;" )]
		public static com.quavanex.catjsystem.catjsyreplica.ClassDef getPropertiesClassDef(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica ioContainer, System.String typeName, IPDTypeCache iTypecache)
		{
			if (iTypecache != null)
			{
				com.quavanex.catjsystem.catjsyreplica.ClassDef aClassdef = iTypecache.getClassdef(typeName);
				if (aClassdef != null)
					return aClassdef;
			}

			com.quavanex.catjsystem.catjsyreplica.ClassDef classDef = ioContainer.createClassDef(typeName);

			ioContainer.createAttribute(typeName, "bitmap", com.quavanex.catjsystem.catjsyreplica.AttributeType.String);

			java.util.Enumeration attrList = IPDPPRServicesUtil.getConfigManager().getAttributeList(ipdConnector, typeName);
			while (attrList != null && attrList.hasMoreElements())
			{
				com.quavanex.selveto.ipdif.IPDAttribute definition = (com.quavanex.selveto.ipdif.IPDAttribute) attrList.nextElement();
				// Property 0 holds the attribute name and property 3 its type, as passed to
				// Utilities.getTypeMapping.
				System.String attrName =(System.String) definition.getProperty(0);
				if (Utilities.isAttributeNameValid(attrName))
				{
					object type = definition.getProperty(3);

					com.quavanex.catjsystem.catjsyreplica.AttributeType attrType = Utilities.getTypeMapping(type);
					if (attrType != null)
						ioContainer.createAttribute(typeName, attrName, attrType);
				}
			}
			return classDef;
		}

		/// <summary>
		/// Sets a String value on an instance, first adding a String attribute to its class def
		/// when the class def lacks one of that name.
		/// </summary>
		[JavaThrownExceptions( "1;com/quavanex/selveto/pprwebbrowser/exception/PPRReplicaAttributeNotFoundException;" )]
		public static void  setStringAttribute(com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica iContainer, com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance anInstance, System.String attributeName, System.String aValue)
		{
			if (!iContainer.hasAttribute(anInstance.getClassDef().getName(), attributeName))
				iContainer.createAttribute(anInstance.getClassDef().getName(), attributeName, com.quavanex.catjsystem.catjsyreplica.AttributeType.String);
			iContainer.setValue(anInstance, attributeName, aValue);
		}
		/// <summary>
		/// Rewrites a class def name made of four " _ "-separated segments: father id, relation,
		/// counter and type. If the current name already has exactly four segments, only the
		/// segments whose new value is non-empty are replaced; any other segment count makes the
		/// method build the name from the four arguments as given. Example: "BasicObject_0.5" with
		/// ("P1", "rel", "", "Part") becomes "P1 _ rel _  _ Part"; then ("P1", "parent-child", "",
		/// "") gives "P1 _ parent-child _  _ Part". Colons are replaced by underscores last.
		/// </summary>
		public static void  modifyClassName(com.quavanex.catjsystem.catjsyreplica.ClassDef iClassDef, System.String iFatherID, System.String iRelation, System.String iClassDefcounter, System.String iTypeName)
		{
			System.String[] parsed = parseClassName(iClassDef.getName());
			System.String newClassDef = "";

			//iClassDef name was already generated
			if (parsed.Length == 4)
			{
				if (!iFatherID.Equals(""))
					parsed[0] = iFatherID;
				if (!iRelation.Equals(""))
					parsed[1] = iRelation;
				if (!iClassDefcounter.Equals(""))
					parsed[2] = iClassDefcounter;
				if (!iTypeName.Equals(""))
					parsed[3] = iTypeName;

				newClassDef = parsed[0] + " _ " + parsed[1] + " _ " + parsed[2] + " _ " + parsed[3];
			}
			//iClassdef name is new -> new generated name
			else
			{
				newClassDef = iFatherID + " _ " + iRelation + " _ " + iClassDefcounter + " _ " + iTypeName;
			}


			// Replacing ':' with '_' cannot create a new " _ " separator, because that needs
			// surrounding spaces, so the segment count survives the replacement.
			iClassDef.setName(newClassDef.Replace(':', '_'));
		}
		/// <summary>
		/// Splits a name on the " _ " separator into its segments, in order. The result always has
		/// at least one element: a name without a separator, or an empty name, gives a one-element
		/// array. Adjacent separators give empty segments, as in "id _ rel _  _ type", which yields
		/// ["id", "rel", "", "type"].
		/// </summary>
		public static System.String[] parseClassName(System.String iClassName)
		{
			java.util.Hashtable parsedClassDefHT = new java.util.Hashtable();
			int counter = 0;
			int pos = (iClassName.IndexOf(" _ "));
			while (pos >= 0)
			{
				parsedClassDefHT.put(counter.ToString(), iClassName.Substring(0, pos));
				iClassName = iClassName.Substring(pos + " _ ".Length, iClassName.Length - (pos + " _ ".Length));
				pos = (iClassName.IndexOf(" _ "));
				counter = counter + 1;
			}
			parsedClassDefHT.put(counter.ToString(), iClassName);

			// After the loop, counter equals the number of separators found, so the segment count
			// is one more.
			int len = ++counter;
			System.String[] parsedClassDef = new System.String[len];
			for (int i = 0; i < counter; i++)
				parsedClassDef[i] = parsedClassDefHT.get(i.ToString()).ToString();

			return parsedClassDef;
		}
		/// <summary>
		/// Builds the same four-segment name as modifyClassName, but writes "*" for each empty
		/// argument instead of an empty segment. Example: ("", "rel", "", "Part") gives "* _ rel _
		/// * _ Part". A later modifyClassName call sees four segments and replaces only the
		/// non-empty ones.
		/// </summary>
		public static void  createClassName(com.quavanex.catjsystem.catjsyreplica.ClassDef iClassDef, System.String iFatherID, System.String iRelation, System.String iClassDefcounter, System.String iTypeName)
		{
			System.Text.StringBuilder builder = new System.Text.StringBuilder();
			if (iFatherID.Equals(""))
				iFatherID = "*";
			builder.Append(iFatherID);
			builder.Append(" _ ");
			if (iRelation.Equals(""))
				iRelation = "*";
			builder.Append(iRelation);
			builder.Append(" _ ");
			if (iClassDefcounter.Equals(""))
				iClassDefcounter = "*";
			builder.Append(iClassDefcounter);
			builder.Append(" _ ");
			if (iTypeName.Equals(""))
				iTypeName = "*";
			builder.Append(iTypeName);
			iClassDef.setName(builder.ToString().Replace(':', '_'));
		}
		/// <summary>
		/// Creates an "AttributeProperties" class def whose attribute names are the decimal
		/// property indices that fillAttrPropInstance reads with attribute.getProperty(i). With
		/// noGui false, the second block adds the remaining indices, so all 48 names from "0" to
		/// "47" exist; with noGui true, 13 of them are left out.
		/// </summary>
		public static com.quavanex.catjsystem.catjsyreplica.ClassDef getAttrPropClassDef(com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica ioContainer, bool noGui)
		{
			com.quavanex.catjsystem.catjsyreplica.ClassDef attrPropClassDef = ioContainer.createClassDef("AttributeProperties");
			ioContainer.createAttribute(attrPropClassDef.getName(), "0", com.quavanex.catjsystem.catjsyreplica.AttributeType.String);
			ioContainer.createAttribute(attrPropClassDef.getName(), "2", com.quavanex.catjsystem.catjsyreplica.AttributeType.String);
			ioContainer.createAttribute(attrPropClassDef.getName(), "3", com.quavanex.catjsystem.catjsyreplica.AttributeType.Integer);
			ioContainer.createAttribute(attrPropClassDef.getName(), "4", com.quavanex.catjsystem.catjsyreplica.AttributeType.String);
			ioContainer.createAttribute(attrPropClassDef.getName(), "5", com.quavanex.catjsystem.catjsyreplica.AttributeType.String);
			ioContainer.createAttribute(attrPropClassDef.getName(), "13", com.quavanex.catjsystem.catjsyreplica.AttributeType.Double);
			ioContainer.createAttribute(attrPropClassDef.getName(), "14", com.quavanex.catjsystem.catjsyreplica.AttributeType.Double);
			ioContainer.createAttribute(attrPropClassDef.getName(), "15", com.quavanex.catjsystem.catjsyreplica.AttributeType.Integer);
			ioContainer.createAttribute(attrPropClassDef.getName(), "17", com.quavanex.catjsystem.catjsyreplica.AttributeType.String);
			ioContainer.createAttribute(attrPropClassDef.getName(), "18", com.quavanex.catjsystem.catjsyreplica.AttributeType.Boolean);
			ioContainer.createAttribute(attrPropClassDef.getName(), "19", com.quavanex.catjsystem.catjsyreplica.AttributeType.Integer);
			ioContainer.createAttribute(attrPropClassDef.getName(), "20", com.quavanex.catjsystem.catjsyreplica.AttributeType.Integer);
			ioContainer.createAttribute(attrPropClassDef.getName(), "21", com.quavanex.catjsystem.catjsyreplica.AttributeType.Boolean);
			ioContainer.createAttribute(attrPropClassDef.getName(), "22", com.quavanex.catjsystem.catjsyreplica.AttributeType.Boolean);
			ioContainer.createAttribute(attrPropClassDef.getName(), "23", com.quavanex.catjsystem.catjsyreplica.AttributeType.Boolean);
			ioContainer.createAttribute(attrPropClassDef.getName(), "24", com.quavanex.catjsystem.catjsyreplica.AttributeType.Boolean);
			ioContainer.createAttribute(attrPropClassDef.getName(), "25", com.quavanex.catjsystem.catjsyreplica.AttributeType.Boolean);
			ioContainer.createAttribute(attrPropClassDef.getName(), "26", com.quavanex.catjsystem.catjsyreplica.AttributeType.Boolean);
			ioContainer.createAttribute(attrPropClassDef.getName(), "27", com.quavanex.catjsystem.catjsyreplica.AttributeType.Boolean);
			ioContainer.createAttribute(attrPropClassDef.getName(), "28", com.quavanex.catjsystem.catjsyreplica.AttributeType.Boolean);
			ioContainer.createAttribute(attrPropClassDef.getName(), "29", com.quavanex.catjsystem.catjsyreplica.AttributeType.Boolean);
			ioContainer.createAttribute(attrPropClassDef.getName(), "30", com.quavanex.catjsystem.catjsyreplica.AttributeType.Boolean);
			ioContainer.createAttribute(attrPropClassDef.getName(), "31", com.quavanex.catjsystem.catjsyreplica.AttributeType.Boolean);
			ioContainer.createAttribute(attrPropClassDef.getName(), "33", com.quavanex.catjsystem.catjsyreplica.AttributeType.Boolean);
			ioContainer.createAttribute(attrPropClassDef.getName(), "36", com.quavanex.catjsystem.catjsyreplica.AttributeType.String);
			ioContainer.createAttribute(attrPropClassDef.getName(), "37", com.quavanex.catjsystem.catjsyreplica.AttributeType.String);
			ioContainer.createAttribute(attrPropClassDef.getName(), "38", com.quavanex.catjsystem.catjsyreplica.AttributeType.Integer);
			ioContainer.createAttribute(attrPropClassDef.getName(), "39", com.quavanex.catjsystem.catjsyreplica.AttributeType.String);
			ioContainer.createAttribute(attrPropClassDef.getName(), "40", com.quavanex.catjsystem.catjsyreplica.AttributeType.String);
			ioContainer.createAttribute(attrPropClassDef.getName(), "42", com.quavanex.catjsystem.catjsyreplica.AttributeType.String);
			ioContainer.createAttribute(attrPropClassDef.getName(), "43", com.quavanex.catjsystem.catjsyreplica.AttributeType.Boolean);
			ioContainer.createAttribute(attrPropClassDef.getName(), "44", com.quavanex.catjsystem.catjsyreplica.AttributeType.Boolean);
			ioContainer.createAttribute(attrPropClassDef.getName(), "45", com.quavanex.catjsystem.catjsyreplica.AttributeType.Integer);
			ioContainer.createAttribute(attrPropClassDef.getName(), "46", com.quavanex.catjsystem.catjsyreplica.AttributeType.String);
			ioContainer.createAttribute(attrPropClassDef.getName(), "47", com.quavanex.catjsystem.catjsyreplica.AttributeType.String);

			if (noGui == false)
			{
				ioContainer.createAttribute(attrPropClassDef.getName(), "1", com.quavanex.catjsystem.catjsyreplica.AttributeType.Integer);
				ioContainer.createAttribute(attrPropClassDef.getName(), "6", com.quavanex.catjsystem.catjsyreplica.AttributeType.Integer);
				ioContainer.createAttribute(attrPropClassDef.getName(), "7", com.quavanex.catjsystem.catjsyreplica.AttributeType.Boolean);
				ioContainer.createAttribute(attrPropClassDef.getName(), "8", com.quavanex.catjsystem.catjsyreplica.AttributeType.Boolean);
				ioContainer.createAttribute(attrPropClassDef.getName(), "9", com.quavanex.catjsystem.catjsyreplica.AttributeType.Boolean);
				ioContainer.createAttribute(attrPropClassDef.getName(), "10", com.quavanex.catjsystem.catjsyreplica.AttributeType.Integer);
				ioContainer.createAttribute(attrPropClassDef.getName(), "11", com.quavanex.catjsystem.catjsyreplica.AttributeType.Integer);
				ioContainer.createAttribute(attrPropClassDef.getName(), "12", com.quavanex.catjsystem.catjsyreplica.AttributeType.Integer);
				ioContainer.createAttribute(attrPropClassDef.getName(), "16", com.quavanex.catjsystem.catjsyreplica.AttributeType.Integer);
				ioContainer.createAttribute(attrPropClassDef.getName(), "32", com.quavanex.catjsystem.catjsyreplica.AttributeType.Integer);
				ioContainer.createAttribute(attrPropClassDef.getName(), "34", com.quavanex.catjsystem.catjsyreplica.AttributeType.Integer);
				ioContainer.createAttribute(attrPropClassDef.getName(), "35", com.quavanex.catjsystem.catjsyreplica.AttributeType.String);
				ioContainer.createAttribute(attrPropClassDef.getName(), "41", com.quavanex.catjsystem.catjsyreplica.AttributeType.String);
			}
			return attrPropClassDef;
		}
		[JavaThrownExceptions( "2;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;com/quavanex/selveto/pprwebbrowser/exception/PPRReplicaAttributeNotFoundException;" )]
		public static void  fillAttrPropInstance(com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica iContainer, com.quavanex.selveto.ipdif.IPDAttribute attribute, com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance instance)
		{
			// Reads all 48 property indices, so the instance's class def must come from
			// getAttrPropClassDef with noGui false; with noGui true, the lookup for a missing
			// index such as "1" ends in the declared PPRReplicaAttributeNotFoundException. Each
			// raw property is converted by Utilities.instVal against its attribute definition
			// before it is stored.
			for (int i = 0; i < 48; i++)
			{
				System.String index = i.ToString();
				com.quavanex.catjsystem.catjsyreplica.AttributeDef ad = iContainer.getAttribute(instance.getClassDef().getName(), index);
				System.Object cont = Utilities.instVal(ad, attribute.getProperty(i));
				iContainer.setValue(instance, index, cont);
				if (17 == i)
					iContainer.setValue(instance, index, cont);
			}
		}
		/// <summary>
		/// Describes a type's PPR and parent-child relations in the replica, once per type. The
		/// first call on a replica creates the shared pprrelation, pcrelation and pcinfo class
		/// defs, with "pcinfos" as a multi-valued relationship attribute on the first two; the
		/// existence of "pcinfo" stands for all three. If the type already has a class def, the
		/// method returns after that check, so a type is never described twice.
		/// </summary>
		[JavaThrownExceptions( "2;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;com/quavanex/selveto/pprwebbrowser/exception/PPRReplicaAttributeNotFoundException;" )]
		public static void  createRelationStructure(com.quavanex.selveto.ipdif.IPDConnector iConnector, System.String iTypename, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica ioReplica)
		{
			// Both enumerations are requested before the early return, so the config factory is
			// queried even for a type that is already described.
			java.util.Enumeration pprrEnum = iConnector.getConfigFactory().getPPRRelationsEnum(iTypename, "");
			java.util.Enumeration pcEnum = iConnector.getConfigFactory().getParentChildEnum(iTypename, "");

			//If necessary, create class defs for relationships and pcinfos first
			if (ioReplica.getClassDef("pcinfo") == null)
			{
				ioReplica.createClassDef("pprrelation");
				ioReplica.createClassDef("pcrelation");
				ioReplica.createClassDef("pcinfo");
				//Add pcInfos Attribut to pprrelation / pcrelation
				com.quavanex.catjsystem.catjsyreplica.AttributeDef pcInfoAD = ioReplica.createAttribute("pprrelation", "pcinfos", com.quavanex.catjsystem.catjsyreplica.AttributeType.Relationship);
				pcInfoAD.setMultiValuation(true);
				com.quavanex.catjsystem.catjsyreplica.AttributeDef pcInfoAD2 = ioReplica.createAttribute("pcrelation", "pcinfos", com.quavanex.catjsystem.catjsyreplica.AttributeType.Relationship);
				pcInfoAD2.setMultiValuation(true);
			}

			//If the type hasn't been described yet, create a classdef for it
			if (ioReplica.getClassDef(iTypename) == null)
			{
				ioReplica.createClassDef(iTypename);
				com.quavanex.catjsystem.catjsyreplica.AttributeDef relAttDef = ioReplica.createAttribute(iTypename, "pprrelations", com.quavanex.catjsystem.catjsyreplica.AttributeType.Relationship);
				relAttDef.setMultiValuation(true);
				com.quavanex.catjsystem.catjsyreplica.AttributeDef pcAttDef = ioReplica.createAttribute(iTypename, "pcrelations", com.quavanex.catjsystem.catjsyreplica.AttributeType.Relationship);
				pcAttDef.setMultiValuation(true);
			}
			else return;

			// The single instance representing the type uses the type name as its id.
			com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance typeInstance = ioReplica.createIPDInstance( iTypename, iTypename);

			addPCRelations(typeInstance, pprrEnum, "pprrelations", "pprrelation", ioReplica);
			addPCRelations(typeInstance, pcEnum, "pcrelations", "pcrelation", ioReplica);
		}
		/// <summary>
		/// Creates one pcinfo instance per entry and returns them as an array, empty when there are
		/// no entries. A pcinfo class def with exactly one attribute is taken as not yet extended,
		/// so the ten named attributes from IPDCPCInfo are added on the first call only. Instance
		/// ids continue from the existing instance count: with three pcinfo instances present, the
		/// next ones are "dummyid-3", "dummyid-4", and so on.
		/// </summary>
		[JavaThrownExceptions( "2;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;com/quavanex/selveto/pprwebbrowser/exception/PPRReplicaAttributeNotFoundException;" )]
		private static com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance[] addPCInfos(com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica ioReplica, java.util.Enumeration pcInfos)
		{
			//Create PccInfo related attribute definitions first (by name)
			com.quavanex.catjsystem.catjsyreplica.ClassDef pcInfoClassDef = ioReplica.getClassDef("pcinfo");
			if (1 == pcInfoClassDef.getAttributes().getCount())
			{
				for (int i = 0; i < 10; i++)
					ioReplica.createAttribute( "pcinfo", com.quavanex.selveto.ipdwsconstants.IPDCPCInfo.names[i], com.quavanex.selveto.ipdwsconstants.IPDCPCInfo.types[i]);
			}

			//Run through pcInfos and create instances
			java.util.Vector insts = new java.util.Vector();
			int counter = pcInfoClassDef.getInstances().getCount();
			while (pcInfos.hasMoreElements())
			{
				com.quavanex.selveto.ipdif.IPDPCInfo pcInfo = (com.quavanex.selveto.ipdif.IPDPCInfo) pcInfos.nextElement();
				com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance inst = ioReplica.createIPDInstance("pcinfo", "dummyid-" + counter++);
				for (int i = 0; i < 10; i++)
				{
					com.quavanex.catjsystem.catjsyreplica.AttributeDef ad = ioReplica.getAttribute("pcinfo", com.quavanex.selveto.ipdwsconstants.IPDCPCInfo.names[i]);
					// Property i of the pcinfo is stored under the i-th IPDCPCInfo name after
					// conversion by Utilities.instVal.
					ioReplica.setValue(inst, com.quavanex.selveto.ipdwsconstants.IPDCPCInfo.names[i], Utilities.instVal(ad, pcInfo.getProperty(i)));
				}
				insts.addElement(inst);
			}

			int len = insts.size();
			com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance[] instarr = new com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance[len];
			for (int i = 0; i < instarr.Length; i++)
				instarr[i] = (com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance) insts.elementAt(i);

			return instarr;
		}
		/// <summary>
		/// Creates one instance of the pprrelation or pcrelation class def from a parent-child
		/// entry. A class def with exactly two attributes is taken as not yet extended, and the
		/// thirty IPDCParentChild attributes are then added once. The instance id is property 5 of
		/// the entry as a string, and each of the thirty properties is converted by
		/// Utilities.instVal and stored under its matching name.
		/// </summary>
		[JavaThrownExceptions( "2;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;com/quavanex/selveto/pprwebbrowser/exception/PPRReplicaAttributeNotFoundException;" )]
		private static com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance addPCRelation(com.quavanex.selveto.ipdif.IPDParentChild iPC, System.String iClassDef, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica ioReplica)
		{
			//First, create Attribute Definitions for the classdef, if none
			//previously existed
			com.quavanex.catjsystem.catjsyreplica.ClassDef classDef = ioReplica.getClassDef(iClassDef);
			if (2 == classDef.getAttributes().getCount())
			{
				for (int i = 0; i < 30; i++)
					ioReplica.createAttribute( iClassDef, com.quavanex.selveto.ipdwsconstants.IPDCParentChild.names[i], com.quavanex.selveto.ipdwsconstants.IPDCParentChild.types[i]);
			}

			//Now create an instance and set all the values
			com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance relationship = ioReplica.createIPDInstance(iClassDef, iPC.getProperty(5).ToString());
			for (int i = 0; i < 30; i++)
			{
				com.quavanex.catjsystem.catjsyreplica.AttributeDef ad = ioReplica.getAttribute( iClassDef, com.quavanex.selveto.ipdwsconstants.IPDCParentChild.names[i]);
				ioReplica.setValue(relationship, com.quavanex.selveto.ipdwsconstants.IPDCParentChild.names[i], Utilities.instVal(ad, iPC.getProperty(i)));
			}
			return relationship;
		}
		/// <summary>
		/// For each parent-child entry, builds its pcinfo instances first and then the relation
		/// instance, links them through "pcinfos", and finally stores all relation instances under
		/// iAttribute of the type instance. Example: two entries with three and zero pcinfos give
		/// two relation instances holding arrays of length three and zero. An empty enumeration
		/// stores an empty array rather than leaving the attribute unset.
		/// </summary>
		[JavaThrownExceptions( "2;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;com/quavanex/selveto/pprwebbrowser/exception/PPRReplicaAttributeNotFoundException;" )]
		private static void  addPCRelations(com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance ioTypeInstance, java.util.Enumeration iPCRelations, System.String iAttribute, System.String iClassDef, com.quavanex.selveto.pprwebbrowser.ipd.IPDReplica ioReplica)
		{
			java.util.Vector pcRelationInstances = new java.util.Vector();

			while (iPCRelations.hasMoreElements())
			{
				com.quavanex.selveto.ipdif.IPDParentChild pPC = (com.quavanex.selveto.ipdif.IPDParentChild) iPCRelations.nextElement();
				java.util.Enumeration pcInfoEnum = pPC.getPCInfoEnum();
				com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance[] pcInfos = addPCInfos(ioReplica, pcInfoEnum);
				com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance pcRelationship = addPCRelation(pPC, iClassDef, ioReplica);
				ioReplica.setValue(pcRelationship, "pcinfos", pcInfos);
				pcRelationInstances.addElement(pcRelationship);
			}

			//Instances of PPR or PC relation types in arrays are now available.
			//Set them as values to the respective attribute.
			int len = pcRelationInstances.size();
			com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance[] pcRelInstArr = new com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance[len];
			for (int i = 0; i < pcRelationInstances.size(); i++)
				pcRelInstArr[i] = (com.quavanex.selveto.pprwebbrowser.ipd.IPDInstance) pcRelationInstances.elementAt(i);
			ioReplica.setValue(ioTypeInstance, iAttribute, pcRelInstArr);
		}
	}
}
