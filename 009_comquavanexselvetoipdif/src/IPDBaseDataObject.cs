using System;
namespace com.quavanex.selveto.ipdif
{
	public interface IPDBaseDataObject
	{
		[Obsolete]
		String getTableName();
		/// <summary>
		/// These strings are attribute names for getAttribute and setAttribute. Changing a value
		/// breaks every caller that passes the old name.
		/// </summary>

		/// <summary>
		/// These delete options are bit masks passed to delete. NONE is zero, so it sets no bit,
		/// and FLAT, DEEP and ALL each use a separate bit.
		/// </summary>

		/// <returns> 
		///  returns internal type name
		/// </returns>
		String getTypeName();
		/// This method returns a an attribut object. Some attributes are reserved.
		/// To get all possible attributes use getAttributeEnum
		/// of IPDType
		/// 
		/// <param name="attrname">name of an attribute object</param>
		/// 
		/// <returns> IPDAtributeObject</returns>
		Object getAttribute(String attrname);

		// sets the value of the attribute iName with the data iValue.
		// Attributes can be any object. If there are special types
		// expected, they will be documented.
		// 
		// method arguments:
		// @param iName name of the attribute
		// @param iValue new value
		void setAttribute(String iName, Object iValue);

		/// <summary>
		/// getId and getInternalId are separate identifiers, and the interface does not require
		/// them to be equal.
		/// </summary>
		String getId();

		String getInternalId();

		// This method write all changes of this object to the database.

		void commitTransaction();//throws PPRIPDException;

		// This method discards all changes of this objects.

		void rollbackTransaction();//throws PPRIPDException;
		// This method deletes this object depending on an option.
		// The options are specified as masks.
		// EPDO_DELETE_NONE     no other objets are passively deleted
		// EPDO_DELETE_FLAT     only this object and its "independent" children
		// EPDO_DELETE_DEEP     only this object and "independent" objects in the tree
		// EPDO_DELETE_ALL      object in the tree and all accosiated objects
		// (e.g. FeatureLibrary, Documents)

		void delete(int deleteOptions);

		// This method returns an enumeration of child objects. Each call
		// to the enumeration's method nextElement() returns the next child
		// (cast it to IPDBaseDataObject
		// is valid). If you pass an empty string, all children are
		// contained in the enumeration. If you pass a valid childlist the
		// children in the specified one are contained. (In the PPR example
		// "Activity.Children", "Functions.Children")

		java.util.Enumeration getChildren(String type);

		// This method creates a child object.
		// Pass name of the childlist, if you know it.
		// Otherwise pass an empty string.
		// The type ist mandatory.

		IPDBaseDataObject newChild(String childlistname, String type);

		// This method creates a parent child relationship. The own type
		// of this object has to be compatible with the relationship, too.

		// You pass a valid bdo, which will be added to the relationship.

		IPDBaseDataObject addChild(String type, IPDBaseDataObject child);

		/// This method returns an enumeration over all objects which "cite"
		/// this object. This are usages like
		/// ... -- "Brep" -> ... -> "Shape" -> "Solid" -> "Part" -> ...
		/// or
		/// ... -- "Activity" -> ... -> "Equipment" -> ...
		/// 
		/// <returns> java.util.Enumeration</returns>
		java.util.Enumeration findUsage();

		/// This method gives more then one attribute value of this PDO at once.
		/// If anyone of the named attributes are not to "associated"
		/// (read type) with this object a security excepiton will be raised.
		/// 
		/// <param name="attrnames"> attribute names to read attributes for.</param>
		System.Array getAttributes(System.Array attrnames);

		// This method give attribute-associations
		// to set more than only one attribute at once. If anyone of the attributes
		// are not accociated with this PDO a security exepiton will be raised.

		System.Array setAttributes(System.Array associations);

		/// Derived from  IDL, more effective than isDerivedFrom
		/// <param name="xdotable"> table name of the derived from object
		///                  must be one of the following strings:</param>
		///  PPRWORKPLAN_OBJPARTGROUP_L
		///  PPRWORKPLAN_OBJECT_L
		///  PPRWORKPLAN_B_L
		///  PPRWORKPLAN_DFSES_L
		///  PPRWORKPLAN_ERM_L
		///  PPRWORKPLAN_OBJPART_L
		///  PPRWORKPLAN_OBJUSAGE_L
		///  PPRWORKPLAN_OBJPARTUSAGE_L
		///  PPRWORKPLAN_LINE_L
		///  PPRWORKPLAN_OBJPSHP_L
		///  PPRWORKPLAN_OBJSOLIDBSET_L
		///  PPRWORKPLAN_OBJPARTGROUP_L
		///  PPRWORKPLAN_OBJBREP_L
		///  PPRWORKPLAN_OBJOPENLINE_L
		///  PPRWORKPLAN_OBJPLANE_L
		///  PPRWORKPLAN_OBJSHAPE_L
		///  PPRWORKPLAN_OBJSOLID_L
		///  PPRWORKPLAN_OBJSURFACE_L
		///  PPRWORKPLAN_OBJITEMINST_L
		///  PPRWORKPLAN_OBJACTIVITY_L
		///  PPRWORKPLAN_OBJBOX_L
		///  PPRWORKPLAN_OBJEQUIPMENT_L
		///  PPRWORKPLAN_OBJFUNCTION_L
		///  PPRWORKPLAN_OBJMFGGOALGPOUP_L
		///  PPRWORKPLAN_OBJMFGGOAL_L
		///  PPRWORKPLAN_OBJPROCESS_L
		///  PPRWORKPLAN_OBJRESOURCE_L
		///  PPRWORKPLAN_OBJMFGFEATPARTGROUP_L
		///  PPRWORKPLAN_OBJMFGFEATURE_L
		int isDerivedFromClass2(String xdotable); //throws PPRIPDException;

		/// <summary>
		/// The copy options are an int mask, like the delete options, and the copy is attached
		/// under iNewParent.
		/// </summary>
		IPDBaseDataObject Copy(int iCopyOptions, IPDBaseDataObject iNewParent);
	}

	/// <summary>The constants of IPDBaseDataObject (interface constants do not compile on net48).</summary>
	public static class IPDBaseDataObject_Fields
	{
		public const String ATTACHMENT = "attachment";
		public const String CONFIGTYPENAME              = "configtypename";
		public const String ERGOCOMPBASE                = "ergocompbase";
		public const String DODEFAULTIMPL               = "dodefaultimpl";
		public const String ERGOCOMPBASE_PARENT         = "ergocompbase_parent";
		public const String ERGOCOMPORGPLANT            = "ergocomporgplant";
		public const String ERGOCOMPORGPROCESS          = "ergocomporgprocess";
		public const String ERGOCOMPORGPRODUCT          = "ergocomporgproduct";
		public const String ERGOPROJECT                 = "ergoproject";
		public const String LCAUSERID					 = "lcauserid";
		public const String MASTER                      = "master";
		public const String MBOM                        = "mbom";
		public const String NAME						 = "name";
		public const String OBJECTUUID                  = "objectuuid";
		public const String RELATIONSHIP_NODES			 = "relationship_nodes";
		public const String RELATION                    = "relationship";
		public const String USERRIGHTS					 = "userrights";
		public const int EPDO_DELETE_NONE  = 0x00000000; /* without sons/father     */
		public const int EPDO_DELETE_FLAT  = 0x00000001; /* with sons               */
		public const int EPDO_DELETE_DEEP  = 0x00000002; /* with sons/father        */
		public const int EPDO_DELETE_ALL   = 0x00000004; /* deep and all Usages     */
	}
}
