/*
 * Reads type, relation, attribute, group and page configuration through an IPDConnector's config
 * factory and turns it into names and display definitions for a browser. Several lookups go
 * through getType, which can return null for an unknown type; callers then fall back to a default
 * or skip the work. The child-list methods pick a browser id and pass a parent-child enumeration
 * to createChildListNames. That method turns each entry into either an '@'-joined key or a plain
 * list name. fillVisualCharacteristics builds attribute, group and page definitions in three
 * passes and stores the result in the caller's holder.
 */
namespace com.quavanex.selveto.ipdutilities
{
	using System;

	using com.ms.vjsharp.cor;
	using com.ms.vjsharp.lang;

	[JavaInterfaces("1;com/quavanex/selveto/ipdutilities/Constants;")]
	public class IPDConfigurationManager: Constants
	{
		private const int PAGENUMBER_LIST = 987123;
		private const int PAGENUMBER_ATTACHMENT = 987124;
		private const System.String GROUPNUMBER_LIST = "987121";
		private const System.String GROUPNUMBER_ATTACHMENT = "987122";

		/// <summary>
		/// Trace writer shared by all instances; fillVisualCharacteristics writes its
		/// missing-groups warning here.
		/// </summary>
		private static com.quavanex.catjsystem.CATTrace _trace = IPDUtilities.getTrace(typeof(IPDConfigurationManager));

		[JavaThrownExceptions("1;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;")]
		public virtual System.String getIconName(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, System.String typeName)
		{
			// Used when the type is unknown, so a type name with no configuration gives
			// 'default_tree_icon.gif'.
			System.Object iconName = "default_tree_icon";
			com.quavanex.selveto.ipdif.IPDType ipdType = getType(ipdConnector, typeName);
			if (ipdType != null)
				iconName = ipdType.getProperty(3);
			// The .gif suffix is added to whichever value was chosen, so a property value 'folder'
			// becomes 'folder.gif'.
			return iconName.ToString() + ".gif";
		}

		[JavaThrownExceptions("1;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;")]
		public virtual com.quavanex.selveto.ipdif.IPDType getType(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, System.String typeName)
		{
			// Resolves the type within the connector's own configuration name; the result can be
			// null, and each caller in this class checks for that before using it.
			return ipdConnector.getConfigFactory().getType(typeName, ipdConnector.getConfigName());
		}

		[JavaThrownExceptions("1;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;")]
		public virtual System.String getBaseclassTypeName(com.quavanex.selveto.ipdif.IPDConnector connector, System.String typename)
		{
			com.quavanex.selveto.ipdif.IPDType type = getType(connector, typename);
			// A type the server does not know has no base class, like a root type.
			return type == null ? "" : ((System.String)type.getProperty(17)).ToString();
		}

		[JavaThrownExceptions("1;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;")]
		public virtual com.quavanex.selveto.ipdif.IPDParentChild getPPRRelation(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, com.quavanex.selveto.ipdif.IPDBaseDataObject anObject, System.String aChildListname)
		{
			// Stays null when no relation matches, which is what the caller receives for 'not
			// found'.
			com.quavanex.selveto.ipdif.IPDParentChild targetPPRRelation = null;
			java.util.Enumeration pprRelations = ipdConnector.getConfigFactory().getPPRRelationsEnum(anObject, ipdConnector.getConfigName());
			while (pprRelations.hasMoreElements())
			{
				com.quavanex.selveto.ipdif.IPDParentChild pprRelation = (com.quavanex.selveto.ipdif.IPDParentChild) pprRelations.nextElement();
				System.String pprRelationListname = Utilities.getAttributeString(pprRelation.getProperty(0));
				// The first match wins: the loop stops at the first relation whose property-0 name
				// equals aChildListname, so later relations with the same name are never returned.
				if (StringImpl.equals(pprRelationListname, aChildListname))
				{
					targetPPRRelation = pprRelation;
					break;
				}
			}
			return targetPPRRelation;
		}

		[JavaThrownExceptions("1;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;")]
		public virtual java.util.Vector getPPRRelationListNames(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, com.quavanex.selveto.ipdif.IPDBaseDataObject anObject)
		{
			java.util.Vector pprRelationListNames = new java.util.Vector();
			java.util.Enumeration pprRelations = ipdConnector.getConfigFactory().getPPRRelationsEnum(anObject, ipdConnector.getConfigName());
			while (pprRelations.hasMoreElements())
			{
				com.quavanex.selveto.ipdif.IPDParentChild pprRelation = (com.quavanex.selveto.ipdif.IPDParentChild) pprRelations.nextElement();
				System.String pprRelationListname = Utilities.getAttributeString(pprRelation.getProperty(0));
				// Names keep enumeration order and duplicates are not removed.
				pprRelationListNames.addElement(pprRelationListname);
			}
			return pprRelationListNames;
		}

		[JavaThrownExceptions("1;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;")]
		public virtual java.util.Vector getChildListNamesOfObject(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, com.quavanex.selveto.ipdif.IPDBaseDataObject anObject, System.String iBrowserID, short target)
		{
			// The browser id is chosen in this order: the default, then a non-empty iBrowserID,
			// then the forced library id for an 'archivroot' object, which overrides even an
			// explicit caller value.
			System.String browserID = getBrowserId();
			if (!StringImpl.equals(iBrowserID, ""))
				browserID = iBrowserID;
			System.String objectType = anObject.getTypeName();
			if (StringImpl.equals(objectType, "archivroot"))
				browserID = "ergoexplorer-library";
			// For a relationship node, its target object takes its place. Both the type sent to
			// the factory and the parent id in the result then come from the target. Without a
			// target, the node itself is used.
			if (StringImpl.equals(objectType, "relationship_nodes"))
			{
				System.Object o = anObject.getAttribute("relationobjecttarget");
				if (o != null)
				{
					anObject = (com.quavanex.selveto.ipdif.IPDBaseDataObject)o;
					objectType = anObject.getTypeName();
				}
			}
			// Bit 8 is always added to the caller's filter: target 1 gives 9, and target 8 stays
			// 8.
			int combinedFilter = target | 8;
			java.util.Enumeration lPCEnum = ipdConnector.getConfigFactory().getPCEnum2(anObject, objectType, browserID, combinedFilter);
			System.String pID = anObject.getId();
			return createChildListNames(pID, lPCEnum, browserID);
		}

		[JavaThrownExceptions("1;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;")]
		public virtual java.util.Vector getChildListNamesOfType(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, System.String iObjectType, short iFilter)
		{
			System.String browserID = getBrowserId();
			// An empty parent id is passed, so encoded entries from this method start with '@', as
			// in '@ergoexplorer-projects@...'.
			java.util.Enumeration lPCEnum = ipdConnector.getConfigFactory().getParentChildEnum(iObjectType, "");
			return createChildListNames("", lPCEnum, browserID);
		}

		[JavaThrownExceptions("1;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;")]
		public virtual java.util.Vector getChildListNamesOfFolder(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, System.String iLastObjectID, System.String iFolderType, System.String iBrowserId, short iFilter)
		{
			java.util.Enumeration lPCEnum = ipdConnector.getConfigFactory().getParentChildEnum(iFolderType, "");
			// The browser id can be overridden after the enumeration is fetched because that
			// enumeration does not depend on it; only createChildListNames uses it.
			if (StringImpl.equals(iFolderType, "projectlibraryfolder"))
				iBrowserId = "ergoexplorer-projectlibrary";
			return createChildListNames(iLastObjectID, lPCEnum, iBrowserId);
		}

		[JavaThrownExceptions("1;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;")]
		public virtual java.util.Enumeration getAttributeList(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, System.String typeName)
		{
			// Returns null, not an empty enumeration, for an unknown type, so callers must test
			// before iterating.
			java.util.Enumeration attributesEnum = null;
			com.quavanex.selveto.ipdif.IPDType type = getType(ipdConnector, typeName);
			if (type != null)
			{
				attributesEnum = type.getAttributeEnum();
			}
			return attributesEnum;
		}

		[JavaThrownExceptions("1;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;")]
		public virtual java.util.Vector getAttributeList2(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, System.String typeTokenHolder)
		{
			java.util.Vector attributesHolder = new java.util.Vector();
			// Type names are separated by '|', and StringTokenizer skips empty tokens, so 'a||b'
			// looks up only a and b.
			java.util.StringTokenizer tokens = new java.util.StringTokenizer(typeTokenHolder, "|");
			while (tokens.hasMoreTokens())
			{
				System.String typeName = tokens.nextToken();
				com.quavanex.selveto.ipdif.IPDType type = getType(ipdConnector, typeName);
				// Unknown type names are skipped. The attributes of all known types are joined in
				// token order, duplicates included.
				if (type != null)
				{
					java.util.Enumeration attributesEnum = type.getAttributeEnum();
					while (attributesEnum.hasMoreElements())
						attributesHolder.addElement(attributesEnum.nextElement());
				}
			}
			return attributesHolder;
		}

		[JavaThrownExceptions("1;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;")]
		public virtual void fillVisualCharacteristics(com.quavanex.selveto.ipdif.IPDConnector ipdConnector, System.String typeName, System.String mode, com.quavanex.pprgenericws.pprvisualdef.PPRDisplayDefinitionHolder oDisplayCharacteristics)
		{
			// This mode returns before any lookup and leaves the holder untouched.
			if (StringImpl.equals(mode, "RelationTabs"))
			{
				return ;
			}
			// An unknown type also leaves the holder untouched.
			com.quavanex.selveto.ipdif.IPDType type = getType(ipdConnector, typeName);
			if (type != null)
			{
				java.util.Hashtable attVisDefHashtable = new java.util.Hashtable();
				// Cannot be null here because the type was just found, although getAttributeList
				// looks it up a second time.
				java.util.Enumeration attEnum = getAttributeList(ipdConnector, typeName);
				while (attEnum.hasMoreElements())
				{
					com.quavanex.selveto.ipdif.IPDAttribute attr = (com.quavanex.selveto.ipdif.IPDAttribute) attEnum.nextElement();
					// Mode filter: CREATE and MODIFY drop attributes whose property 28 is true.
					// QUERY and EASY QUERY keep only attributes whose property 9 is true. Any
					// other mode keeps them all.
					if (StringImpl.equals(mode, "CREATE") || StringImpl.equals(mode, "MODIFY"))
					{
						if (Utilities.getAttributeBoolean(attr.getProperty(28)))
						{
							continue;
						}
					}
					else if ((StringImpl.equals(mode, "QUERY") || StringImpl.equals(mode, "EASY QUERY")) && !Utilities.getAttributeBoolean(attr.getProperty(9)))
					{
						continue;
					}
					System.String attName = Utilities.getAttributeString(attr.getProperty(0));
					// An attribute with an invalid name, or with no type mapping for its property
					// 3 (checked below), produces no definition at all.
					if (!Utilities.isAttributeNameValid(attName))
					{
						continue;
					}
					System.Object em = attr.getProperty(3);
					com.quavanex.catjsystem.catjsyreplica.AttributeType at = Utilities.getTypeMapping(em);
					if (at != null)
					{
						// The page index set here is provisional; the group pass below replaces it
						// with the page number of the group the attribute lands in.
						int pageNumber = Utilities.getAttributeInt(attr.getProperty(16));
						System.String helpTitle = Utilities.getAttributeString(attr.getProperty(4));
						bool isVisible = Utilities.getAttributeBoolean(attr.getProperty(8));
						int gnum = Utilities.getAttributeInt(attr.getProperty(11));
						com.quavanex.pprgenericws.pprvisualdef.AttVisualDef attVis = new com.quavanex.pprgenericws.pprvisualdef.AttVisualDef(attName, gnum, true);
						attVis.setHelpValues(new System.String[]{helpTitle});
						attVis.setIsVisible(isVisible);
						attVis.setLocation(new com.quavanex.pprgenericws.pprvisualdef.AttributeLocation(- 1, pageNumber, gnum));
						// Definitions are bucketed by the attribute's group number, which the group
						// loop below uses to look buckets up.
						java.util.Vector ha_groups = (java.util.Vector) attVisDefHashtable.get(System.Convert.ToString(gnum));
						if (ha_groups == null)
						{
							ha_groups = new java.util.Vector();
							attVisDefHashtable.put(System.Convert.ToString(gnum), ha_groups);
						}
						ha_groups.addElement(attVis);
					}
				}
				// Second pass: group definitions are bucketed by page number string, and each
				// holds the definitions of its surviving attributes.
				java.util.Hashtable groupHashTable = new java.util.Hashtable();
				java.util.Enumeration groupEnum = type.getGroupEnum();
				while (groupEnum.hasMoreElements())
				{
					com.quavanex.selveto.ipdif.IPDGroup group = (com.quavanex.selveto.ipdif.IPDGroup) groupEnum.nextElement();
					System.String pageNumberValue = Utilities.getAttributeString(group.getProperty(5));
					System.String groupNumberValue = Utilities.getAttributeString(group.getProperty(2));
					System.String groupNameValue = Utilities.getAttributeString(group.getProperty(0));
					// The key must match Convert.ToString(gnum) from the first pass; group number
					// 3, for example, is found under '3'. Groups with no surviving attributes are
					// skipped, and attributes whose group number matches no group are dropped.
					java.util.Vector attVisDefs = (java.util.Vector) attVisDefHashtable.get(groupNumberValue);
					if (attVisDefs == null)
					{
						continue;
					}
					java.util.Enumeration attDefEnum = attVisDefs.elements();
					com.quavanex.pprgenericws.pprvisualdef.AttVisualDef[] attDefArray = new com.quavanex.pprgenericws.pprvisualdef.AttVisualDef[attVisDefs.size()];
					int i = 0;
					while (attDefEnum.hasMoreElements())
					{
						com.quavanex.pprgenericws.pprvisualdef.AttVisualDef avd = (com.quavanex.pprgenericws.pprvisualdef.AttVisualDef) attDefEnum.nextElement();
						com.quavanex.pprgenericws.pprvisualdef.AttributeLocation loc = avd.getLocation();
						// Int32.Parse throws FormatException if the group's page number is not a
						// plain integer string. If two groups share a number, they share the same
						// definition objects, and the later group's page wins.
						loc.setPageIndex(System.Int32.Parse(pageNumberValue));
						attDefArray[i++] = avd;
					}
					com.quavanex.pprgenericws.pprvisualdef.PPRGroupDefinition groupDef = new com.quavanex.pprgenericws.pprvisualdef.PPRGroupDefinition(groupNumberValue, groupNameValue, true, true, attDefArray);
					java.util.Vector ha_pages = (java.util.Vector) groupHashTable.get(pageNumberValue);
					if (ha_pages == null)
					{
						ha_pages = new java.util.Vector();
						groupHashTable.put(pageNumberValue, ha_pages);
					}
					ha_pages.addElement(groupDef);
				}
				// Third pass: only visible pages are kept, keyed by page number, and a later page
				// with the same number replaces the earlier one.
				java.util.Hashtable pageHashTable = new java.util.Hashtable();
				java.util.Enumeration pageEnum = type.getPageEnum();
				while (pageEnum.hasMoreElements())
				{
					com.quavanex.selveto.ipdif.IPDPage page = (com.quavanex.selveto.ipdif.IPDPage) pageEnum.nextElement();
					bool isVisible = Utilities.getAttributeBoolean(page.getProperty(5));
					if (isVisible)
					{
						System.String pageNumberValue = Utilities.getAttributeString(page.getProperty(7));
						System.String pageNameValue = Utilities.getAttributeString(page.getProperty(0));
						java.util.Vector groupDefinitions = (java.util.Vector) groupHashTable.get(pageNumberValue);
						// A visible page that has no groups is logged and left out of the result.
						if (groupDefinitions == null)
						{
							_trace.println("Warning: no groups defined for page " + pageNumberValue);
							continue;
						}
						java.util.Enumeration grpEnum = groupDefinitions.elements();
						com.quavanex.pprgenericws.pprvisualdef.PPRGroupDefinition[] grpDefArray = new com.quavanex.pprgenericws.pprvisualdef.PPRGroupDefinition[groupDefinitions.size()];
						int i = 0;
						while (grpEnum.hasMoreElements())
						{
							com.quavanex.pprgenericws.pprvisualdef.PPRGroupDefinition gd = (com.quavanex.pprgenericws.pprvisualdef.PPRGroupDefinition) grpEnum.nextElement();
							grpDefArray[i++] = gd;
						}
						com.quavanex.pprgenericws.pprvisualdef.PPRPageDefinition pagedef = new com.quavanex.pprgenericws.pprvisualdef.PPRPageDefinition(pageNumberValue, pageNameValue, true, true, grpDefArray);
						pageHashTable.put(pageNumberValue, pagedef);
					}
				}
				// Pages come out in Hashtable enumeration order, not in the order the type lists
				// them.
				com.quavanex.pprgenericws.pprvisualdef.PPRPageDefinition[] pd = new com.quavanex.pprgenericws.pprvisualdef.PPRPageDefinition[pageHashTable.size()];
				java.util.Enumeration pages = pageHashTable.elements();
				int index = 0;
				while (pages.hasMoreElements())
				{
					com.quavanex.pprgenericws.pprvisualdef.PPRPageDefinition pd_e = (com.quavanex.pprgenericws.pprvisualdef.PPRPageDefinition) pages.nextElement();
					pd[index++] = pd_e;
				}
				com.quavanex.pprgenericws.pprvisualdef.PPRDisplayDefinition d = new com.quavanex.pprgenericws.pprvisualdef.PPRDisplayDefinition(pd);
				// The type name serves as both the class identifier and the name of the result.
				d.setClassIdentifier(typeName);
				d.setName(typeName);
				oDisplayCharacteristics.setValue(d);
			}
		}

		private System.String getUniquePageNumber(int pageNumber)
		{
			// Offsets the page number by one million, so 5 gives '1000005'.
			return System.Convert.ToString(pageNumber + 1000000);
		}

		[JavaThrownExceptions("1;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;")]
		public virtual java.util.Vector getRelationNamesOfType(com.quavanex.selveto.ipdif.IPDConnector conn, System.String type)
		{
			java.util.Vector v = new java.util.Vector();
			// Uses the overload that takes a type name rather than a data object.
			java.util.Enumeration relationsEnum = conn.getConfigFactory().getPPRRelationsEnum(type, conn.getConfigName());
			while (relationsEnum.hasMoreElements())
			{
				com.quavanex.selveto.ipdif.IPDParentChild pprRelation = (com.quavanex.selveto.ipdif.IPDParentChild) relationsEnum.nextElement();
				// Adds the raw property-0 value, while getPPRRelationListNames converts it with
				// getAttributeString first.
				v.addElement(pprRelation.getProperty(0));
			}
			return v;
		}

		private System.String getBrowserId()
		{
			// Default browser id, used whenever a caller supplies none.
			return "ergoexplorer-projects";
		}

		[JavaThrownExceptions("1;com/quavanex/selveto/pprwebbrowser/exception/PPRIPDException;")]
		private java.util.Vector createChildListNames(System.String iParentID, java.util.Enumeration iPCEnum, System.String iBrowserID)
		{
			System.String cName;
			System.Text.StringBuilder sb;
			java.util.Vector pcNames = new java.util.Vector();
			while (iPCEnum.hasMoreElements())
			{
				com.quavanex.selveto.ipdif.IPDParentChild pc = (com.quavanex.selveto.ipdif.IPDParentChild) iPCEnum.nextElement();
				// Relations with no info for this browser id add nothing to the result.
				com.quavanex.selveto.ipdif.IPDPCInfo pcInfo = pc.getPCInfo(iBrowserID);
				if (pcInfo != null)
				{
					System.Object cObj = pcInfo.getProperty(3);
					// A non-empty property 3 produces an encoded key
					// parent@browser@property1@property3, such as
					// '42@ergoexplorer-projects@docs@x'; otherwise the plain property-0 name is
					// added.
					if (!cObj.Equals(""))
					{
						sb = new System.Text.StringBuilder();
						sb.Append(iParentID);
						sb.Append("@");
						sb.Append(iBrowserID);
						sb.Append("@");
						sb.Append(Utilities.getAttributeString(pc.getProperty(1)));
						sb.Append("@");
						sb.Append(cObj);
						pcNames.addElement(sb.ToString());
					}
					else
					{
						cName = Utilities.getAttributeString(pc.getProperty(0));
						pcNames.addElement(cName);
					}
				}
			}
			return pcNames;
		}

		[JavaThrownExceptions("1;java/lang/CloneNotSupportedException;")]
		[JavaFlags(4227077)]
		public virtual Object MemberwiseClone()
		{
			ObjectImpl.clone(this);
			return base.MemberwiseClone();
		}

		[JavaFlags(4227073)]
		public override System.String ToString()
		{
			return ObjectImpl.jloToString(this);
		}
	}
}
