/*
 * Collects the fixed strings, flag bits and status objects shared across the utilities: attribute
 * keys, type names, child list names, relation names, request names and delimiters. Several
 * constants with different names hold the same string, so code that compares against them by value
 * cannot tell them apart; the context of the lookup decides. The const fields are copied into each
 * compiled caller, so changing one means rebuilding the callers, while the static readonly fields
 * (the target array and the Status objects) are read at run time.
 */
using com.quavanex.pprgenericws;

namespace com.quavanex.selveto.ipdutilities
{
    /// <summary>
    /// Holds only static members, so instances would carry no state.
    /// </summary>
    public class Constants
    {
        public const string ATTRIBUTEKEY_TYPENAME = "typename";
        public const string ATTRIBUTEKEY_ERGOCOMPBASE = "ergocompbase";
        public const string ATTRIBUTEKEY_ERGOCOMPBASE_PARENT =
            "ergocompbase_parent";
        public const string ATTRIBUTEKEY_BASECLASSTYPENAME = "baseclasstypename";
        public const string ATTRIBUTEKEY_NAME = "name";
        public const string ATTRIBUTEKEY_NAMESHORT = "nameshort";
        public const string ATTRIBUTEKEY_ICONNAME = "iconname";
        public const string ATTRIBUTEKEY_CREATIONDATE = "creationdate";
        public const string ATTRIBUTEKEY_MODIFICATIONDATE = "modificationdate";
        public const string ATTRIBUTEKEY_ATTRIBUTENAME = "attributename";
        public const string ATTRIBUTEKEY_ATTRIBUTEPROMPT = "prompt";
        public const string ATTRIBUTEKEY_ATTRIBUTEDEFAULT = "defaultvalue";
        public const string ATTRIBUTEKEY_ATTRIBUTEDATATYPE = "datatype";
        public const string ATTRIBUTEKEY_ATTRIBUTECTRL = "controltype";
        public const string ATTRIBUTEKEY_ATTRIBUTE_DISPLAY_IN_BROWSER =
            "displayinbrowser";
        public const string ATTRIBUTEKEY_ATTRIBUTE_DISPLAY_IN_EDITOR =
            "displayineditor";
        /// <summary>
        /// Same value as ATTRIBUTEKEY_GROUP_GROUPNUMBER, so attribute and group entries share this
        /// key.
        /// </summary>
        public const string ATTRIBUTEKEY_ATTRIBUTE_GROUPNUMBER = "groupnumber";
        public const string ATTRIBUTEKEY_ATTRIBUTE_DISPLAYORDERGROUP =
            "displayordergroup";
        public const string ATTRIBUTEKEY_ATTRIBUTE_UNIT = "unit";
        public const string ATTRIBUTEKEY_ATTRIBUTE_DISPLAYORDER_IN_EDITOR =
            "displayorderineditor";
        public const string ATTRIBUTEKEY_BITMAP_NAME = "bitmapname";
        public const string ATTRIBUTEKEY_BITMAP = "bitmap";
        public const string ATTRIBUTEKEY_CHILD_NAME = "childname";
        public const string ATTRIBUTEKEY_CHILDLIST_NAME = "childlistname";
        /// <summary>
        /// A one-element array; being static readonly rather than const, it is created when the
        /// class is initialised instead of being copied into callers.
        /// </summary>
        public static readonly string[] ATTRIBUTEKEY_CHILDLIST_TARGETS = { "" };
        /// <summary>
        /// ATTRIBUTEKEY_GROUP_CAPTION and ATTRIBUTEKEY_PAGE_CAPTION are both "caption", and the
        /// group and page page-number keys are both "pagenumber"; the kind of entry, not the key,
        /// tells them apart.
        /// </summary>
        public const string ATTRIBUTEKEY_GROUP_CAPTION = "caption";
        public const string ATTRIBUTEKEY_GROUP_GROUPNUMBER = "groupnumber";
        public const string ATTRIBUTEKEY_GROUP_PAGENUMBER = "pagenumber";
        public const string ATTRIBUTEKEY_PAGE_CAPTION = "caption";
        public const string ATTRIBUTEKEY_PAGE_PAGENUMBER = "pagenumber";
        public const string ATTRIBUTEKEY_PAGE_INBROWSER = "inbrowser";
        public const string ATTRIBUTEKEY_ATTACHMENT_LOCATION = "location";
        public const string ATTRIBUTEKEY_ATTACHMENT_TYPE = "attachmenttype";
        /// <summary>
        /// "ergoproject" is also the value of TYPENAME_PROJECT and CHILDLISTNAME_ERGOPROJECT.
        /// </summary>
        public const string ATTRIBUTEKEY_ERGOPROJECT = "ergoproject";
        public const string ATTRIBUTEKEY_USERRIGHTS = "userrights";
        public const string ATTRIBUTEKEY_FILTER_PROCESS = "filter_process";
        public const string ATTRIBUTEKEY_FILTER_PRODUCT = "filter_product";
        public const string ATTRIBUTEKEY_FILTER_RESOURCE = "filter_resource";
        public const string ATTRIBUTEKEY_FILTER_EXTENDED = "filter_exteffectivity";
        public const string ATTRIBUTEKEY_FILTER_BEGINDATE =
            "effectivityfilter_begindate";
        public const string ATTRIBUTEKEY_FILTER_ENDDATE =
            "effectivityfilter_enddate";
        public const string ATTRIBUTEKEY_FILTER_MODE = "effectivityfiltermode";
        public const string ATTRIBUTEKEY_FILTER_TAILNUMBER = "tailnumber";
        public const string ATTRIBUTEKEY_FILTER_LABEL = "label";
        public const string TYPENAME_PROJECT = "ergoproject";
        /// <summary>
        /// TYPENAME_ATTACHMENT and CHILDLISTNAME_ATTACHMENT share the value "attachment".
        /// </summary>
        public const string TYPENAME_ATTACHMENT = "attachment";
        public const string TYPENAME_ERGOCOMPORGPLANT = "ergocomporgplant";
        public const string TYPENAME_ERGOCOMPORGPROCESS = "ergocomporgprocess";
        public const string TYPENAME_ERGOCOMPORGPRODUCT = "ergocomporgproduct";
        public const string TYPENAME_RELATION = "relationship";
        /// <summary>
        /// The trailing underscore in this value and in the next two is part of the string, so a
        /// name built by appending text keeps it.
        /// </summary>
        public const string BASICOBJECT_CLASSNAME = "BasicObject_";
        public const string STARTOBJECT_CLASSNAME = "StartObject_";
        public const string VIRTUAL_ATTRIBUTE_ATTACHMENT = "virtual_attachment_";
        public const string CHILDLISTNAME_ATTACHMENT = "attachment";
        public const string CHILDLISTNAME_ERGOPROJECT = "ergoproject";
        public const string CHILDLISTNAME_ERGOCOMPBASE_TOP = "ergocompbase_top";
        public const string CHILDLISTNAME_NODES = "nodes";
        public const string CHILDLISTNAME_MODSTATEMENTS = "modstatement";
        public const string CHILDLISTNAME_PLANTYPESET = "ergoplantypeset";
        public const string CHILDLISTNAME_PROJECTLIBRARY = "projectlibraryfolder";
        /// <summary>
        /// Relation values follow no single prefix: most start with proc_, the two process ordering
        /// ones start with process_, and the change order ones have none, so derive no value from a
        /// constant's name.
        /// </summary>
        public const string RELATIONNAME_PROC_FIRST_PROD =
            "proc_firstprocesses_prod";
        public const string RELATIONNAME_PROC_PROC_PROD = "proc_processes_prod";
        public const string RELATIONNAME_PROC_CREATES_PROD = "proc_creates_prod";
        public const string RELATIONNAME_PROC_USES_PLANT = "proc_uses_plant";
        public const string RELATIONNAME_PROC_RUNON_PLANT =
            "proc_runningon_plant";
        public const string RELATIONNAME_PROC_RUNBEFORE_PROC =
            "process_runsbefore_process";
        public const string RELATIONNAME_PROC_MUSTPRECEDEPROC =
            "process_mustprecede_process";
        public const string RELATIONNAME_PROC_CHANGEORDERBEGIN =
            "changeorderbegin";
        public const string RELATIONNAME_PROC_CHANGEORDEREND = "changeorderend";
        public const string RELATIONNAME_CMC_AFFECTED_MFG_OBJECT =
            "cmc_affected_manufacturing_object";
        public const string RELATIONNAME_CMC_CONSUMED_RELATION =
            "cmc_consumed_relation";
        /// <summary>
        /// Request names are upper case with underscores, but REPLICANAME_QUERYOBJECTSILLEGAL is
        /// "ILLEGAL_QUERY", not built from its name, and the two document stream names differ only
        /// by the trailing 1.
        /// </summary>
        public const string REPLICANAME_GETUSERINFO = "GET_USERINFO";
        public const string REPLICANAME_GETCLASSDEFINITION = "GET_CLASSDEF";
        public const string REPLICANAME_GETATTRIBUTESDEFINITION = "GET_ATTRDEF";
        public const string REPLICANAME_GETATTRIBUTES = "GET_ATTRIBUTES";
        public const string REPLICANAME_GETOBJECT = "GET_OBJECT";
        public const string REPLICANAME_GETOBJECTS = "GET_OBJECTS";
        public const string REPLICANAME_QUERYOBJECTS = "QUERY_OBJECTS";
        public const string REPLICANAME_DELETEOBJECTS = "DELETE_OBJECTS";
        public const string REPLICANAME_QUERYOBJECTSILLEGAL = "ILLEGAL_QUERY";
        public const string REPLICANAME_EXPANDOBJECT = "EXPAND_OBJECT";
        public const string REPLICANAME_EXPANDOBJECTS = "EXPAND_OBJECTS";
        public const string REPLICANAME_GETDOCUMENTSTREAM = "GET_DOCUMENTSTREAM";
        public const string REPLICANAME_GETDOCUMENTSTREAM1 = "GET_DOCUMENTSTREAM1";
        public const string REPLICANAME_GETATTRIBUTESDEFINITIONS = "GET_ATTRSDEFS";
        public const string REPLICANAME_GETATTRIBUTESDISPLAYDEFINITION =
            "GET_ATTRSDISPLAYDEF";
        public const string REPLICANAME_GETATTRIBUTESDISPLAYDEFINITIONS =
            "GET_ATTRSDISPLAYDEFS";
        public const string REPLICANAME_UPDATELOCKS = "UPDATE_LOCKS";
        /// <summary>
        /// EPPC values are zero and the distinct powers of two from 1 to 32, so they combine with
        /// bitwise OR and are tested with AND; EPPC_All sets no bit, so ANDing with it always gives
        /// zero. Combining short constants in C# yields an int, which needs a cast back to short.
        /// </summary>
        public const short EPPC_All = 0;
        public const short EPPC_InList = 1;
        public const short EPPC_InTree = 2;
        public const short EPPC_NewOnly = 4;
        public const short EPPC_WithPlantypes = 8;
        public const short EPPC_PPR = 16;
        public const short EPPC_Internal = 32;
        /// <summary>
        /// A one-character string rather than a char, so it is used in string operations.
        /// </summary>
        public const string CHILDLISTNAMEDELIMITER = "@";
        public const string FOLDERMODEL = "FOLDERS";
        public const string DATAKEYNAME_CADFILE = "graphic_editor";
        public const string DATAVALNAME_CADFILE = "product_cadpath";
        /// <summary>
        /// The backslashes are escaped C# characters; the value at run time is
        /// Selveto\ErgoPlan\Graphic.
        /// </summary>
        public const string DATAKEYNAME_GRAPHIC = "Selveto\\ErgoPlan\\Graphic";
        public const string DATAVALNAME_GRAPHIC = "xbofgraph_koerper";
        /// <summary>
        /// Each Status is a single shared instance built at class initialisation, so every caller
        /// receives the same object; the first argument is a string: "0", "1", "2" or "999".
        /// </summary>
        public static readonly Status STATUS_OK = new Status("0",
            "Object: Query completed successfully");
        public static readonly Status STATUS_FAIL = new Status("1", "Object: Query terminated");
        public static readonly Status STATUS_ILLEGAL_SELECT = new Status("2",
            "Object: Illegal SELECT field");
        public static readonly Status STATUS_OBJECT_NOT_FOUND = new Status("999",
            "Object not found");
        /// <summary>
        /// Both this and UNUSED_RANGE are -1, so a value of -1 alone does not show which of the two
        /// was meant.
        /// </summary>
        public const int ERR_VALUE_COUNT_METHODS = -1;
        public const int UNUSED_RANGE = -1;
        public const string ENCODING = "UTF16";
        public const string HASHINGALG = "SHA";
        /// <summary>
        /// Three characters: a space, an underscore and a space, so splitting on "_" alone would
        /// leave the spaces on both parts.
        /// </summary>
        public const string CLASSNAME_DELIMITER = " _ ";
    }
}
