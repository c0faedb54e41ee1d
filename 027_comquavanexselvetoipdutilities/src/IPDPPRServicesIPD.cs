using System;
using com.ms.vjsharp.lang;
using com.quavanex.selveto.ipdif;
using com.quavanex.selveto.pprwebbrowser.exception;
using com.quavanex.selveto.pprwebbrowser.ipd;
using com.quavanex.catjsystem.catjsyreplica;

namespace com.quavanex.selveto.ipdutilities
{
	
	/// <summary>
	/// Services implementation for generation of structure sent from PPR to IPD
	/// </summary>
	public partial class IPDPPRServicesIPD : Constants
	{
		public IPDPPRServicesIPD()
		{
		}
		//*************************
		//  Exposed services
		//*************************
		
		/// <summary>
		/// Provides the children of the given parent
		/// </summary>
		/// <param name="parent">the parent bdo</param>
		/// <param name="relationName">the link name between parent and the children</param>
		/// <returns> A vector of the IPD BDOs of the children</returns>
		/// <exception cref="PPRIPDException"> </exception>
		//@throws PPRIPDException
		public static java.util.Vector getChildren(IPDBaseDataObject parent, string relationName)
		{
			java.util.Vector children = new java.util.Vector();
			// Copies the lazy enumeration into a vector so callers can iterate or count it more
			// than once.
			java.util.Enumeration childrenEm = parent.getChildren(relationName);
			while (childrenEm.hasMoreElements())
			{
				children.addElement(childrenEm.nextElement());
			}
			return children;
		}
		
		/// <summary>
		/// Provides the object the relation points at
		/// </summary>
		/// <param name="ipdObject"> </param>
		/// <param name="ipdConnector"> </param>
		/// <returns> The referenced object in case of a relation, otherwise the base object </returns>
		/// <exception cref="PPRIPDException"> </exception>
		//@throws PPRIPDException
		public static IPDBaseDataObject getTargetObject(IPDBaseDataObject ipdObject, IPDConnector ipdConnector)
		{
			IPDBaseDataObject target = ipdObject;
			string type = ipdObject.getTypeName();
			// Only relationship_nodes objects are followed to their target; every other type is
			// returned unchanged.
			if (StringImpl.equals(type, "relationship_nodes"))
			{
				target = (IPDBaseDataObject) ipdObject.getAttribute("relationobjecttarget");
			}
			return target;
		}
		
		
		/// <summary>
		/// Provides the type name of the object to be displayed, including the type
		/// of the relationship in case the object is a relation.
		/// </summary>
		/// <param name="ipdObject"> </param>
		/// <param name="ipdConnector"> </param>
		/// <returns> A string containing type information </returns>
		/// <exception cref="PPRIPDException"> </exception>
		//@throws PPRIPDException
		public static string getTargetTypeName(IPDBaseDataObject ipdObject, IPDConnector ipdConnector)
		{
			string type = ipdObject.getTypeName();
			IPDBaseDataObject referencedObject = getTargetObject(ipdObject, ipdConnector);
			// Reference comparison: the type gets a "|target" suffix only for relations, for
			// example "relationship_nodes|part".
			if (ipdObject != referencedObject)
			{
				type = type + "|" + referencedObject.getTypeName(); //$NON-NLS-1$
			}
			return type;
		}
		
		/// <summary>
		/// Fills the metainformation Hashtable and sets the attributes of existing
		/// objects, creating error instances where this fails.
		/// </summary>
		/// <param name="oResult"> </param>
		/// <param name="parent"> </param>
		/// <exception cref="PPRIPDAttributeNotFoundException"> </exception>
		/// <exception cref="PPRIPDNoServerException"> </exception>
		/// <exception cref="PPRIPDObjectNotFoundException"> </exception>
		/// <exception cref="PPRReplicaException"> </exception>
		/// <exception cref="PPRReplicaInvalidAttributeValueException"> </exception>
		/// <exception cref="PPRReplicaInvalidStartObjectException"> </exception>
		/// <exception cref="PPRReplicaMultipleInstancesException"> </exception>
		/// <exception cref="PPRIPDException"> </exception>
		//@throws PPRIPDAttributeNotFoundException,PPRIPDNoServerException,PPRIPDObjectNotFoundException,PPRReplicaException,PPRReplicaInvalidAttributeValueException,PPRReplicaInvalidStartObjectException,PPRReplicaMultipleInstancesException,PPRIPDException
		public static void fillOmdHash(java.util.Hashtable omdHash, IPDObjectMetaData parent, IPDConnector ipdConnector, IPDReplica oResult)
		{
			java.util.Enumeration enu = parent.getChildren().elements();
			while (enu.hasMoreElements())
			{
				IPDInstance instance = (IPDInstance) enu.nextElement();
				string instanceId = oResult.getID(instance);
				// An instance reached through several parents is processed once; the first parent
				// seen becomes its metadata parent.
				if (!omdHash.containsKey(instanceId))
				{
					IPDObjectMetaData omd = new IPDObjectMetaData(instance, parent);
					omdHash.put(instanceId, omd);
					IPDBaseDataObject bdo = omd.getBdo();
					if (bdo != null)
					{
						try
						{
							// A failure to set attributes records an error instance and the walk
							// continues with the next sibling and the subtree.
							setBdoAttributesFromInstance(ipdConnector, instance, bdo); //$NON-NLS-1$
						}
						catch (PPRIPDException e)
						{
							// Error code 0 marks a general database failure, 4 an invalid
							// attribute value, matching the mapping in the exception overload.
							createErrorInstance(oResult, oResult.getID(instance), 0);
						}
						catch (PPRReplicaInvalidAttributeValueException e)
						{
							createErrorInstance(oResult, oResult.getID(instance), 4);
						}
					}
					// Recurses depth first; cycles stop because an id is added to the table before
					// its children are visited.
					fillOmdHash(omdHash, omd, ipdConnector, oResult);
				}
			}
		}
		
		//@throws PPRIPDException,PPRIPDNoServerException,PPRReplicaException,PPRReplicaInvalidAttributeValueException,PPRReplicaMultipleInstancesException
		public static void createRelation(IPDObjectMetaData omd, java.util.Hashtable omdHash, IPDConnector ipdConnector)
		{
			IPDObjectMetaData grandParent = omd.getParent();
			IPDBaseDataObject scntxParent = grandParent.getBdo();
			java.util.Vector child = omd.getChildIds();
			// A relation object must have exactly one child; its target must already have a
			// database object.
			if (1 != child.size())
				throw new PPRReplicaMultipleInstancesException("Multiple children assigned for creating a relation object."); //$NON-NLS-1$
			string childId = (string)child.elementAt(0);
			IPDObjectMetaData childOmd = (IPDObjectMetaData) omdHash.get(childId);
			IPDBaseDataObject scntxChild = childOmd.getBdo();
			if (scntxParent == null || grandParent.isRelation() || scntxChild == null || childOmd.isRelation())
				throw new PPRReplicaException("Parent is null or relation or child is null or relation."); //$NON-NLS-1$
			string linkType = omd.getType();
			// The relation is created under the parent object with the replica class name as link
			// type, before its own attributes are set.
			IPDBaseDataObject relation = scntxParent.addChild(linkType, scntxChild);
			setBdoAttributesFromInstance(ipdConnector, omd.getInstance(), relation);
			// Attribute errors above throw before this, so a failed relation stays without a bdo
			// in the metadata.
			omd.setBdo(relation);
		}
		
		/// <param name="instance"> with attribute KEY_BDO_ID set and attribs to be set if not NULL </param>
		/// <param name="bdo"> if not null it is used </param>
		/// <exception cref="PPRReplicaException"> </exception>
		/// <exception cref="PPRReplicaInvalidAttributeValueException"> </exception>
		/// <exception cref="PPRIPDException"> </exception>
		//@throws PPRReplicaException,PPRReplicaInvalidAttributeValueException,PPRIPDException
		public static void  setBdoAttributesFromInstance(IPDConnector ipdConnector, IPDInstance instance, IPDBaseDataObject bdo)
		{
			object[][] attributes = prepareSetAttributes(ipdConnector, instance);
			setBdoAttributes(bdo, attributes);
		}
		
		/// <summary>
		/// Sets some additional attributes of the BDO.
		/// 
		/// Skips 0-length attribute arrays that are typically BIO dirty attributes
		/// (such as olddescription, or oldname) In such cases, a PPRErrorPopup is
		/// generated by IPD although no actual value has been specified.
		/// 
		/// </summary>
		/// <param name="bdo"> The IPD bdo. </param>
		/// <param name="data"> The data to be set. </param>
		/// <exception cref="PPRReplicaException"> </exception>
		/// <exception cref="PPRReplicaInvalidAttributeValueException"> </exception>
		/// <exception cref="PPRIPDException"> </exception>
		//@throws PPRReplicaException,PPRReplicaInvalidAttributeValueException,PPRIPDException
		public static void  setBdoAttributes(IPDBaseDataObject bdo, object[][]data)
		{
			// Null or empty attribute lists skip the web service call altogether.
			if (data != null && data.Length > 0)
			{
				IPDArray result = IPDNETWebService.setAttributesObjectArray(bdo, data);
				// The service returns one row per requested attribute: column 0 is the name and
				// column 1 a status where 0 means success.
				if (data.Length != result.getLength())
					throw new PPRReplicaException("Dimensions of result differs from attribute array dimension."); //$NON-NLS-1$
				for (int i = 0; i < result.getLength(); i++)
					if (!((int) result.getValue(i, 1)).Equals(0))
						throw new PPRReplicaInvalidAttributeValueException("Invalid attribute value for " + (string)result.getValue(i, 0)); //$NON-NLS-1$
			}
		}
		
		//@throws PPRIPDException
		public static long getUserRights(IPDBaseDataObject theObject)
		{
			object attrVal;
			attrVal = theObject.getAttribute("userrights");
			return Utilities.getAttributeLong(attrVal);
		}
		
		//@throws PPRIPDException
		public static string getBitmap(IPDConnector ipdConnector, IPDBaseDataObject obj)
		{
			string bitmapName = ""; //$NON-NLS-1$
			string typeName = obj.getTypeName();
			
			if (StringImpl.equals(typeName , "archivroot") || StringImpl.equals(typeName , "projectroot") || StringImpl.equals(typeName , "systemelementsroot"))
			{
				// return a default bitmap
			}
			else if (obj.isDerivedFromClass2("XDORelationship") != 0)
			{
				obj = (IPDBaseDataObject) obj.getAttribute("relationobjecttarget");
			}
			bitmapName = getAttributebasedBitmap(ipdConnector, obj);
			// With no attribute-based bitmap the type-based bitmap is used.
			if (StringImpl.length(bitmapName) == 0)
			{
				bitmapName = getTypebasedBitmap(ipdConnector, obj.getTypeName());
			}
			return bitmapName;
		}
		
		//@throws PPRIPDCOMException
		private static string getAttributebasedBitmap(IPDConnector ipdConnector, IPDBaseDataObject obj)
		{
			return ""; //$NON-NLS-1$
		}
		
		//@throws PPRIPDException
		public static string getTypebasedBitmap(IPDConnector ipdConnector, string typename)
		{
			// The default bitmap is kept when reading the type property fails with a COM error.
			string result = "folder_15bit.bmp"; //$NON-NLS-1$
			IPDType type = ipdConnector.getConfigFactory().getType(typename, ""); //$NON-NLS-1$
			try
			{
				result = (string)type.getProperty(3);
			}
			catch (PPRIPDCOMException e)
			{
				// ignore and take default
			}
			return result;
		}
		
		public static void  createErrorInstance(IPDReplica ioResult, string iInstanceID, PPRIPDException iException)
		{
			int errorNumber = iException.getCode();
			// Maps server error codes onto the small numbers stored in errorstate; codes in none
			// of these ranges are passed on unchanged.
			if (Int32.Parse("80040300", System.Globalization.NumberStyles.AllowHexSpecifier) <= errorNumber && errorNumber <= Int32.Parse("8004030F", System.Globalization.NumberStyles.AllowHexSpecifier))
			{
				errorNumber = 1;
			}
			else if (errorNumber == Int32.Parse("80040450", System.Globalization.NumberStyles.AllowHexSpecifier))
			{
				errorNumber = 2;
			}
			else if (errorNumber == Int32.Parse("80040364", System.Globalization.NumberStyles.AllowHexSpecifier) || errorNumber == Int32.Parse("80040812", System.Globalization.NumberStyles.AllowHexSpecifier))
			{
				errorNumber = 3;
			}
			else if (errorNumber == Int32.Parse("8004035E", System.Globalization.NumberStyles.AllowHexSpecifier))
			{
				errorNumber = 4;
			}
			else if (errorNumber == Int32.Parse("80040838", System.Globalization.NumberStyles.AllowHexSpecifier))
			{
				errorNumber = 6;
			}
			createErrorInstance(ioResult, iInstanceID, errorNumber);
		}
		
		public static void  createErrorInstance(IPDReplica ioResult, string iInstanceID, int iErrorNum)
		{
			ClassDef def_error = ioResult.getClassDef("error");
			// The error class and its errorstate attribute are created on first use, so the
			// replica needs no preparation.
			if (def_error == null)
				def_error = ioResult.createClassDef("error");
			if (!ioResult.hasAttribute(def_error.getName(), "errorstate"))
				ioResult.createAttribute("error", "errorstate", AttributeType.Integer);
			IPDInstance errorInst = ioResult.createIPDInstance("error", iInstanceID);
			try
			{
				ioResult.setValue(errorInst, "errorstate", new java.lang.Integer(iErrorNum));
			}
			catch (PPRReplicaAttributeNotFoundException ignore)
			{
				// already tested by hasAttribute => exception should never be thrown
			}
		}
		
		/// <summary>
		/// Lock all IPD objects of the replica
		/// </summary>
		/// <param name="ipdConnector">  </param>
		/// <param name="ioReplica"> the replica to be locked </param>
		/// <exception cref="PPRIPDException"> </exception>
		/// <exception cref="PPRReplicaAttributeNotFoundException"> </exception>
		//@throws PPRIPDException,PPRReplicaAttributeNotFoundException
		public static void lockReplicaObjects(IPDConnector ipdConnector, IPDReplica ioReplica)
		{
			// Looks up every replica instance; an instance without a database object makes
			// findBdoById throw and stops the whole lock request.
			IPDInstance[] allReplicaElements = ioReplica.getAllIPDInstances(""); //$NON-NLS-1$
			java.util.Vector lockTargets = new java.util.Vector();
			for (int i = 0; i < allReplicaElements.Length; i++)
			{
				IPDBaseDataObject elem = ipdConnector.findBdoById(ioReplica.getID(allReplicaElements[i]));
				string objectId = elem.getInternalId();
				IPDLockData lockData = new IPDLockData(objectId, 1, 0);
				lockTargets.addElement(lockData);
			}
			// All locks are requested in one call; each returned entry names an object whose lock
			// failed and gets error code 0.
			java.util.Vector result = ipdConnector.updateObjectLocks(lockTargets, new java.util.Vector());
			java.util.Enumeration errEn = result.elements();
			while (errEn.hasMoreElements())
			{
				IPDLockInfo lockerInfo = (IPDLockInfo) errEn.nextElement();
				createErrorInstance(ioReplica, lockerInfo.getObjectId(), 0);
			}
		}
	}
}
