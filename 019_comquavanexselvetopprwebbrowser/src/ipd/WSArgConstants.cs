/*
 * Holds the shared constants of the web-service layer: expression names, dispatcher method names,
 * attribute keys, error-state codes, model names, environment keys, trace names and status
 * replies. There is no behaviour, only fields: the string and int values are compile-time
 * constants, while the Integer and Status values are built once when the type is initialised.
 * Because const values are copied into every assembly compiled against them, changing one requires
 * rebuilding those callers, whereas the static readonly values are read at run time.
 */
using System;
using com.quavanex.selveto.pprwebbrowser.exception;
using com.ms.vjsharp.cor;
using com.ms.vjsharp.lang;
using java.lang;
using java.util;

using Status = com.quavanex.pprgenericws.Status;

namespace com.quavanex.selveto.pprwebbrowser.ipd
{
	/// <summary>
	/// Every member is public and static or const, so callers reach them through the type name and
	/// an instance carries no state.
	/// </summary>
	public class WSArgConstants
	{
		/**
		 * Message catalogs.
		 */
		[JavaFlags(8)]
		public const string MSGCATALOG = "PPRGenericWS";
		/**
		 * Expression constants.
		 */
		[JavaFlags(8)]
		public const string GET_PROJECT_LIST_EXPRESSION = "GET_PROJECT_LIST";
		[JavaFlags(8)]
		public const string GET_PROJECT_ROOT_EXPRESSION = "GET_PROJECT_ROOT";
		/// <summary>
		/// For the child expressions the value inserts PROJECT_ that the field name omits, so
		/// GET_CHILDRENSHORT_EXPRESSION holds GET_PROJECT_CHILDRENSHORT; search by value, not by
		/// field name.
		/// </summary>
		[JavaFlags(8)]
		public const string GET_CHILDRENSHORT_EXPRESSION = "GET_PROJECT_CHILDRENSHORT";
		[JavaFlags(8)]
		public const string GET_CHILDRENOLD_EXPRESSION = "GET_PROJECT_CHILDRENOLD";
		[JavaFlags(8)]
		public const string GET_CHILDREN_EXPRESSION = "GET_PROJECT_CHILDREN";
		[JavaFlags(8)]
		public const string GET_RELATIONS_EXPRESSION = "GET_RELATIONS";
		[JavaFlags(8)]
		public const string GET_OBJECT_CLAUSE = "GET_OBJECT_PROPERTIES";
		/**
		 * Method names for the generic dispatcher.
		 */
		[JavaFlags(8)]
		public const string CHANGEORDERBEGIN_RELATION = "changeorderbegin";
		/// <summary>
		/// The dispatcher names are all lowercase, with changeorderbegin and changeorderend as a
		/// pair and parent-child and child-parent using a hyphen.
		/// </summary>
		[JavaFlags(8)]
		public const string CHANGEORDEREND_RELATION = "changeorderend";
		[JavaFlags(8)]
		public const string IMPACTEDPROCS_RELATION = "impactedprocesses";
		[JavaFlags(8)]
		public const string IMPACTEDMBOMS_RELATION = "impactedmboms";
		[JavaFlags(8)]
		public const string IMPACTEDACTIONPROXIES_RELATION = "impactedactionproxies";
		[JavaFlags(8)]
		public const string CONSUMEDRELATIONS_RELATION = "consumedrelations";
		/// <summary>
		/// The field name ends in OBJECT and the value is consumedobjects, a different string from
		/// consumedrelations just above.
		/// </summary>
		[JavaFlags(8)]
		public const string CONSUMEDRELATIONS_OBJECT = "consumedobjects";
		[JavaFlags(8)]
		public const string PARENT_CHILD_RELATION = "parent-child";
		[JavaFlags(8)]
		public const string CHILD_PARENT_RELATION = "child-parent";
		/// <summary>
		/// The three createobject_ keys share one prefix, and getattributes_childlistnames below
		/// has the same word_word shape.
		/// </summary>
		[JavaFlags(8)]
		public const string ATTRIBUTE_FATHERID = "createobject_fatherid";
		[JavaFlags(8)]
		public const string ATTRIBUTE_FATHERRELATION = "createobject_fatherrelation";
		[JavaFlags(8)]
		public const string ATTRIBUTE_OBJECTTYPE = "createobject_objecttype";
		[JavaFlags(8)]
		public const string ATTRIBUTE_CHILDLISTNAMES = "getattributes_childlistnames";
		/// <summary>
		/// Same string as GENERIC_RELATION further down, so a lookup on pprrelations cannot tell
		/// which of the two constants was meant.
		/// </summary>
		[JavaFlags(8)]
		public const string ATTRIBUTE_PPRRELATIONS = "pprrelations";
		[JavaFlags(8)]
		public const string ATTRIBUTE_PCRELATIONS = "pcrelations";
		[JavaFlags(8)]
		public const string ATTRIBUTE_PCINFOS = "pcinfos";
		/// <summary>
		/// Both values end in an underscore and backrelation_ contains relation_, so a starts-with
		/// test for relation_ rejects backrelation_x while a contains test accepts it.
		/// </summary>
		[JavaFlags(8)]
		public const string ATTRIBUTE_RELATION_PREPOSITION = "relation_";
		[JavaFlags(8)]
		public const string ATTRIBUTE_BACKRELATION_PREPOSITION = "backrelation_";
		[JavaFlags(8)]
		public const string ATTRIBUTE_RELATION_LHS = "relationobjectsource";
		[JavaFlags(8)]
		public const string ATTRIBUTE_RELATION_RHS = "relationobjecttarget";
		[JavaFlags(8)]
		public const string ATTRIBUTE_LOCKMODE = "lockmode";
		/// <summary>
		/// The double leading underscore sets this key apart from the other attribute keys; the
		/// UPDATEMODE_ values just below match it by name.
		/// </summary>
		[JavaFlags(8)]
		public const string ATTRIBUTE_UPDATEMODE = "__updatemode";
		/**
		 * WARNING !!!
		 * <p>
		 * These addtibutes must remain synchronized with the definitions in
		 * PPRWebBrowserC.
		 * </p>
		 */
		[JavaFlags(25)]
		public static readonly Integer UPDATEMODE_UPDATE = new Integer(0);
		/// <summary>
		/// Integer objects cannot be C# const, so these are static readonly and created once at
		/// type initialisation; compare them by value, since two Integer instances holding 1 need
		/// not be one reference.
		/// </summary>
		[JavaFlags(25)]
		public static readonly Integer UPDATEMODE_DELETE = new Integer(1);
		[JavaFlags(8)]
		public const string ATTRIBUTE_ID = "id";
		[JavaFlags(8)]
		public const string INSTANCE_ID = "instanceid";
		[JavaFlags(8)]
		public const string ATTRIBUTE_ERRORSTATE = "errorstate";
		/// <summary>
		/// The error-state codes are plain ints, unlike the Integer objects above; they run from 0
		/// to 8, no constant has the value 9, and they resume at 10.
		/// </summary>
		[JavaFlags(8)]
		public const int ERROR_UNKNOWN = 0;
		[JavaFlags(8)]
		public const int ERROR_RIGHTS = 1;
		[JavaFlags(8)]
		public const int ERROR_LOCKED = 2;
		[JavaFlags(8)]
		public const int ERROR_RELATION = 3;
		[JavaFlags(8)]
		public const int ERROR_ATTRIBUTE = 4;
		[JavaFlags(8)]
		public const int ERROR_OBJECTNOTFOUND = 5;
		[JavaFlags(8)]
		public const int ERROR_MODSTATEMENTINUSE = 6;
		[JavaFlags(8)]
		public const int ERROR_USER_EXIT_WARNING = 7;
		[JavaFlags(8)]
		public const int ERROR_USER_EXIT_ERROR = 8;
		[JavaFlags(8)]
		public const int ERROR_FILTER_CODERULES = 10;
		[JavaFlags(8)]
		public const int ERROR_RELATION_ALREADY_EXISTS = 11;
		[JavaFlags(8)]
		public const int ERROR_NO_PLANNING_STATE = 12;
		[JavaFlags(8)]
		public const int ERROR_NO_EFFECTIVITY = 13;
		[JavaFlags(8)]
		public const int ERROR_IN_PROMOTION = 14;
		[JavaFlags(8)]
		public const int ERROR_TIMEOUT = 15;
		[JavaFlags(8)]
		public const int ERROR_MCM_CONSISTENCEY_CHECK = 16;
		[JavaFlags(8)]
		public const int ERROR_IPDSERVER = 17;
		/// <summary>
		/// Written in hexadecimal: 0x12 is 18, so it follows ERROR_IPDSERVER (17) in the same
		/// sequence.
		/// </summary>
		[JavaFlags(8)]
		public const int ERROR_CLIENT_MODULE_AUTHENTICATION = 0x12;
		[JavaFlags(8)]
		public const string ATTRIBUTE_AF_COMPTYPE = "componenttype";
		[JavaFlags(8)]
		public const string ATTRIBUTE_AF_FILTER = "filterstring";
		[JavaFlags(8)]
		public const string ATTRIBUTE_AF_CALCMODEL = "calculationmodel";
		[JavaFlags(8)]
		public const string ATTRIBUTE_AF_MODE = "filtermode";
		[JavaFlags(8)]
		public const string ATTRIBUTE_AF_MINDATE = "mindate";
		[JavaFlags(8)]
		public const string ATTRIBUTE_AF_MAXDATE = "maxdate";
		[JavaFlags(8)]
		public const string ATTRIBUTE_AF_NUMBER = "number";
		/// <summary>
		/// The value label is the same string as MODELNAME_AF_LABEL, so one literal serves both as
		/// an attribute key and as a model name.
		/// </summary>
		[JavaFlags(8)]
		public const string ATTRIBUTE_AF_LABEL = "label";
		/// <summary>
		/// Component types are Integer objects: 1 for product, 2 for process and 0 for resource, so
		/// declaration order does not follow numeric order.
		/// </summary>
		[JavaFlags(25)]
		public static readonly Integer COMPONENT_AF_PRODUCT = new Integer(1);
		[JavaFlags(25)]
		public static readonly Integer COMPONENT_AF_PROCESS = new Integer(2);
		[JavaFlags(25)]
		public static readonly Integer COMPONENT_AF_RESOURCE = new Integer(0);
		/**
		 * URI names
		 */
		[JavaFlags(8)]
		public const string MODELNAME_STARTOBJECTS = "startobjects";
		[JavaFlags(8)]
		public const string MODELNAME_ERROR = "error";
		/// <summary>
		/// Named as an instance id though it sits among the URI names; like Stream and
		/// AttributeProperties it is mixed case, while the other model names are lowercase.
		/// </summary>
		[JavaFlags(8)]
		public const string DEFAULT_INSTANCE_ID = "DefaultSettings";
		[JavaFlags(8)]
		public const string MODELNAME_STREAM = "Stream";
		[JavaFlags(8)]
		public const string MODELNAME_ATTRPROPS = "AttributeProperties";
		/// <summary>
		/// These model names are singular, pprrelation, pcrelation and pcinfo, while the matching
		/// attribute keys above are plural, pprrelations, pcrelations and pcinfos.
		/// </summary>
		[JavaFlags(8)]
		public const string MODELNAME_PPRRELATION = "pprrelation";
		[JavaFlags(8)]
		public const string MODELNAME_PCRELATION = "pcrelation";
		[JavaFlags(8)]
		public const string MODELNAME_PCINFO = "pcinfo";
		[JavaFlags(8)]
		public const string MODELNAME_AF_PROJECT = "ergoproject";
		[JavaFlags(8)]
		public const string MODELNAME_AF_COMPONENT = "component";
		[JavaFlags(8)]
		public const string MODELNAME_AF_EXTEFF = "extended-effectivity";
		[JavaFlags(8)]
		public const string MODELNAME_AF_DATEFF = "date-effectivity";
		[JavaFlags(8)]
		public const string MODELNAME_AF_LINE = "line-number";
		[JavaFlags(8)]
		public const string MODELNAME_AF_LABEL = "label";
		/**
		 * Environment entries.
		 */
		[JavaFlags(8)]
		public const string ENVKEY_USEPOETID = "usepoetid";
		[JavaFlags(8)]
		public const string ENVKEY_HASHEDPWD = "loginwithsha1pwd";
		/// <summary>
		/// The profiler keys are dot-separated and share the profiler. prefix, unlike the
		/// single-word keys above them.
		/// </summary>
		[JavaFlags(8)]
		public const string ENVKEY_PERFLOG = "profiler.switch";
		[JavaFlags(8)]
		public const string ENVKEY_PERFLOGDETAIL = "profiler.logfile";
		[JavaFlags(8)]
		public const string ENVKEY_PERFMETHODSUMMARY = "profiler.method.summary";
		[JavaFlags(8)]
		public const string ENVKEY_PERFMETHODLOGFILE = "profiler.method.logfile";
		[JavaFlags(8)]
		public const string ENVKEY_FINDBYID_LCAOID = "findbyid.lcaoid";
		/**
		 * Common Ids
		 */
		[JavaFlags(8)]
		public const string ID_SYSTEMELEMENTSROOT = "systemelementsroot";
		[JavaFlags(8)]
		public const string ID_PROJECTROOT = "projectroot";
		[JavaFlags(8)]
		public const string ID_ARCHIVROOT = "archivroot";
		/**
		 * Trace
		 */
		[JavaFlags(8)]
		public const string IPDWEBSERVICE_TRACE = "IPDWebService";
		/// <summary>
		/// Trace names all begin with IPD; IPDWebService is the only one not ending in Trace.
		/// </summary>
		[JavaFlags(8)]
		public const string IPDDATA_TRACE = "IPDDataTrace";
		[JavaFlags(8)]
		public const string IPDQUERY_TRACE = "IPDQueryTrace";
		[JavaFlags(8)]
		public const string IPDREPLICA_TRACE = "IPDReplicaTrace";
		/**
		 * Status constants.
		 */
		[JavaFlags(25)]
		public static readonly Status STATUSOK = new Status(200, "eOK");
		/// <summary>
		/// The numbers are the HTTP status codes whose meanings match the texts: 200 with eOK, 500
		/// for a method error, 501 for not implemented; being objects, they are static readonly and
		/// one instance is shared.
		/// </summary>
		[JavaFlags(25)]
		public static readonly Status STATUSFAIL = new Status(500, "Method error.");
		[JavaFlags(25)]
		public static readonly Status STATUSNOTIMPL = new Status(501, "Method not implemented.");
		/**
		 * Other.
		 */
		// typename1|title1^typename2|typename3^typename4|title4
		[JavaFlags(8)]
		public const string TYPENAME_DELIMITER = "|";
		/// <summary>
		/// A single-character prefix, unlike PREFIX_POETID below, which is the four-character
		/// string $id$ with a dollar sign at each end.
		/// </summary>
		[JavaFlags(8)]
		public const string PREFIX_INSTANCEID = "+";
		[JavaFlags(8)]
		public const string PREFIX_POETID = "$id$";
		/**
		 * Modes (readonly clauses) (case insensitive!)
		 */
		[JavaFlags(8)]
		public const string MODECLAUSE_READ = "READ";
		[JavaFlags(8)]
		public const string MODECLAUSE_CREATE = "CREATE";
		[JavaFlags(8)]
		public const string MODECLAUSE_MODIFY = "MODIFY";
		[JavaFlags(8)]
		public const string MODECLAUSE_RELATIONS = "RELATIONS";
		[JavaFlags(8)]
		public const string MODECLAUSE_RELATIONNAMES = "RELATIONNAMES";
		[JavaFlags(8)]
		public const string MODECLAUSE_QUERY = "QUERY";
		/// <summary>
		/// EASY QUERY is the only mode containing a space, so splitting a clause on whitespace
		/// would break it into EASY and QUERY.
		/// </summary>
		[JavaFlags(8)]
		public const string MODECLAUSE_EASYQUERY = "EASY QUERY";
		/**
		 * Keywords in URI expressions (case insensitive!)
		 */
		[JavaFlags(8)]
		public const string DIRENUM_TO = "To";
		/// <summary>
		/// Unlike the uppercase modes, these keywords are written capitalised as To and From, while
		/// nodes is lowercase.
		/// </summary>
		[JavaFlags(8)]
		public const string DIRENUM_FROM = "From";
		[JavaFlags(8)]
		public const string NODES_RELATION = "nodes";
		/**
		 * Relation context
		 */
		[JavaFlags(8)]
		public const string GENERIC_RELATION = "pprrelations";
		/**
		 * Mode for MethodHandling
		 */
		[JavaFlags(8)]
		public const string MODE_RELATION_TABS = "RelationTabs";
		/// <summary>
		/// RelationTabs and PropertyTabs are the two method-handling mode values, both written in
		/// Pascal case.
		/// </summary>
		[JavaFlags(8)]
		public const string MODE_PROPERTY_TABS = "PropertyTabs";
	}
}
