' Holds the program-wide constants, the enumerations shared across the code, and one global
' instance each of the application, data, balancing, undo-stack, settings and view objects, plus
' the process entry point. The `New` fields are created when the module is first used, so they
' exist before `Main` calls `oCApp.InitApp`. They then live for the whole process, and every form
' or class that reads them sees the same instance. `Main` runs the startup routine first and only
' then starts the Windows Forms message loop.
Imports Microsoft.VisualBasic.Compatibility
Imports System.Reflection
Imports System
Imports System.Runtime.InteropServices
Imports System.Diagnostics
Imports Microsoft.Win32
Imports Selveto.ALB.DSupport
''' <summary>
''' As a VB module, every member is Shared and can be named anywhere in the project without the
''' module prefix, and each field exists exactly once per process.
''' </summary>
Module modMain
    ' Constants
#Region "Constants"
    ''' <summary>
    ''' Grid step in pixels for snapping containers while they are moved.
    ''' </summary>
    Public Const CONTAINER_MOVE_SNAPIN_GRID As Short = 150 'pixel
    ''' <summary>
    ''' Pi written to 14 decimal places, so it differs from Math.PI in the last digits of a Double;
    ''' mixing the two in one calculation can give tiny differences in angles.
    ''' </summary>
    Public Const Pi As Double = 3.14159265358979
    Public Const EP5VERSION_MAJOR_MINOR As String = "5.21"
    ''' <summary>
    ''' With ZWISCHENRAUM_X at 0, views placed side by side touch horizontally, while ZWISCHENRAUM_Y
    ''' leaves 10 pixels between views stacked vertically.
    ''' </summary>
    Public Const ZWISCHENRAUM_X As Short = 0 'Abstand zwischen Sichten (Pixel)
    Public Const ZWISCHENRAUM_Y As Short = 10 'Abstand zwischen Sichten (Pixel)
    Public Const RAND_X As Short = 60 'Abstand zu Fensterrand (Pixel)
    Public Const RAND_Y As Short = 60 ' Abstand zu Fensterrand (Pixel)
    Public Const SCROLLBARWIDTH As Short = 265
    ''' <summary>
    ''' Axis selectors, 0 for X and 1 for Y; the two values must stay distinct.
    ''' </summary>
    Public Const T2P_X As Short = 0
    Public Const T2P_Y As Short = 1

#End Region

    ' Types
#Region "Types"
    ''' <summary>
    ''' Members without an explicit value count on from the previous one, so ST_MANU is 1 and
    ''' ST_AUTO is 2; the same VB rule numbers the implicit members of every enum below.
    ''' </summary>
    Public Enum enumStationType
        ST_NOTHING = 0
        ST_MANU
        ST_AUTO
    End Enum

    ''' <summary>
    ''' Starts at 1, so an unset variable of this type holds 0, which is not any member.
    ''' </summary>
    Public Enum enumWalkwayPoint
        WWP_WAYPOINT = 1
        WWP_PROCESS_START = 2
        WWP_PROCESS_END = 3
    End Enum

    Public Enum enumProcessMode
        PM_NOTHING = 0
        PM_WORKAREA
        PM_HEIGHT
    End Enum

    Public Enum enumAlignment
        AL_LEFT = 1
        AL_CENTER = 2
        AL_RIGHT = 3
    End Enum

    Public Enum enumBalancing2DScaleModes
        SB_NONE = 0
        SB_WORKPLACES_ONLY
        SB_BALANCING2D_WHOLEVIEW
    End Enum

    Public Enum enumBalancing2DZoomModes
        ZM_STANDARD = 0
        ZM_INDIVIDUAL
        ZM_WITH_MATERIAL_AREA
        ZM_WITHOUT_MATERIAL_AREA
        ZM_WHOLE_WIDTH
        ZM_ALL
    End Enum

    ''' <summary>
    ''' TSA_AskForTSAs sits between saving and not creating, with explicit values 0, 1 and 2.
    ''' </summary>
    Public Enum enumTSAOptions
        TSA_SaveTSAs = 0
        TSA_AskForTSAs = 1
        TSA_NoTSA = 2
    End Enum

    ''' <summary>
    ''' Numbered 0 to 5 in declared order, with SS_SAVE_AS at 5; these are plain states, not
    ''' combinable bits.
    ''' </summary>
    Public Enum enumE5ConnectionStatus
        SS_NO_E5_CONNECTION = 0
        SS_LOAD
        SS_ADD_MODEL
        SS_UPDATE
        SS_SAVE
        SS_SAVE_AS
    End Enum

    Public Enum enumDlgProjectOpenAction
        DLG_PO_SELECT = 0
        DLG_PO_OPEN
        DLG_PO_SAVEAS
        DLG_PO_DELETE
    End Enum

    Public Enum enumDisplayWPValue
        WPV_TOTAL_WORKTIME = 1
        WPV_UTILIZATION_TOTAL
        WPV_UTILIZATION_VALUE_ADDING
        WPV_IDLE_TIME
    End Enum

    ''' <summary>
    ''' Values start at 100 rather than 0, so a default or zero integer matches no member.
    ''' </summary>
    Public Enum enumIsUniqueReturnValue
        IU_IS_UNIQUE = 100
        IU_IS_NOT_UNIQUE = 200
        IU_IS_MISSING = 300
    End Enum

    Public Enum enumHint
        H_NOTHING = 0
        H_UPDATE
        H_DELETE
        H_INSERT
    End Enum

    Public Enum enumViewModeMixMode
        VG_NOTHING = 0
        VG_AVERAGE
        VG_SEPERATED
    End Enum

    Public Enum enumPlanningMode
        PM_WORKPLANS = 0
        PM_VARIANT_MATRIX
        PM_GPLIB
    End Enum

    'defines views
    Public Enum enumView
        V_NOTHING = 0
        V_ALB
        V_VRG
        V_WORKPLACE
        V_WALKWAY
        V_WALKWAY2D
        V_WALKWAYCON
        V_MATRIX
        V_PROCESSLIST
        V_BALANCINGLIST
        V_BARGRAPH
        V_RESOURCEBARGRAPH
        V_RES_LIST
        V_WORKPLACETOOLLIST
        V_MULTI_RELATION
    End Enum

    Public Enum enumViewMode
        VM_NOTHING = 0
        VM_MAXTIME
        VM_TIME
        VM_FIXEDLENGTH
    End Enum

    ''' <summary>
    ''' PDS_UPDATE is 0, so a freshly declared variable or field of this type reads as PDS_UPDATE,
    ''' not PDS_NOTHING (2).
    ''' </summary>
    Public Enum enumProDirtyState
        PDS_UPDATE = 0
        PDS_INSERTED
        PDS_NOTHING
    End Enum


    ''' <summary>
    ''' Bit flags: each member after SS_NOTHING is a distinct power of two, so states combine with
    ''' Or and are tested with And. For example, SS_LOCKED Or SS_MANUALLYLOCKED gives 24, and (24
    ''' And SS_LOCKED) &lt;&gt; 0 is true. SS_NOTHING (0) means no flag is set.
    ''' </summary>
    Public Enum enumLockStatus
        SS_NOTHING = 0
        SS_OPEN = 1
        SS_DRIFT = 2
        SS_MULTICYCLE = 4
        SS_LOCKED = 8
        SS_MANUALLYLOCKED = 16
        SS_MANUAL_DRIFT = 32
        SS_NOWORKINGUNIT = 64
        SS_LOCKEDBYLOCKEDCA = 128
        SS_PREPAREDFORDRIFT = 256
        SS_PREPAREDFORMC = 512
        SS_NO_DRIFT = 1024
    End Enum

    ''' <summary>
    ''' Bit flags like enumLockStatus: for example, CCT_CONTAINER_NEW Or CCT_CONTAINER_NEW_LOGISTIC
    ''' gives 9, and CCT_CONTAINER_NOCHANGE (0) is the empty set.
    ''' </summary>
    Public Enum enumContainerChangeType
        CCT_CONTAINER_NOCHANGE = 0
        CCT_CONTAINER_NEW = 1
        CCT_CONTAINER_REMOVED = 2
        CCT_CONTAINER_CHANGED = 4
        CCT_CONTAINER_NEW_LOGISTIC = 8
        CCT_CONTAINER_REMOVED_LOGISTIC = 16
        CCT_CONTAINER_CHANGED_LOGISTIC = 32
    End Enum

    ''' <summary>
    ''' BT_ERROR is 0, so an uninitialised value of this type reads as BT_ERROR.
    ''' </summary>
    Public Enum enumBalancingType
        BT_ERROR = 0
        BT_NOTHING = 1
        BT_THREE_WORKPLACES = 2
        BT_FREE_WORKPLACES = 3
    End Enum

    ''' <summary>
    ''' After the explicit REL_AssemblyRelation = 5, the last three members continue implicitly as
    ''' BUFFER_PROC 6, INVENT_PROC 7 and BS_PROCESS 8.
    ''' </summary>
    Public Enum enumRelation
        REL_Normalrelation = 0
        REL_MehrMann = 1
        REL_Adjacent = 2
        REL_SameProcessInVariant = 3
        REL_IsAlternative = 4
        REL_AssemblyRelation = 5
        BUFFER_PROC
        INVENT_PROC
        BS_PROCESS
    End Enum

    Public Enum enumProcessPoolMode
        PPM_ALL = 0
        PPM_BALANCED
        PPM_UNBALANCED
        PPM_STANDARDLIBRARY
    End Enum

    Public Enum enumAppearance
        APP_NORMAL = 0
        APP_HIGHLIGHTED
    End Enum

    ''' <summary>
    ''' The numbering differs from enumBodyDirection: right is 1 here but 0 there. The two enums
    ''' cannot be converted into each other by value.
    ''' </summary>
    Public Enum enumDirection
        DT_LEFT = 0
        DT_RIGHT = 1
        DT_TOP = 2
        DT_BOTTOM = 3
    End Enum

    ''' <summary>
    ''' RV_TRUE and RV_FALSE equal the integer forms of VB True (-1) and False (0), so CInt of a
    ''' Boolean lands on one of them. RV_UNDO and RV_BACK continue implicitly from 0 as 1 and 2.
    ''' </summary>
    Public Enum enumReturnValue
        RV_TRUE = -1
        RV_TRUE_NO_DATA_CHANGE = -2
        RV_FALSE = 0
        RV_UNDO
        RV_BACK
    End Enum

    ''' <summary>
    ''' The declaration order is not the value order: the values run 0 right, 1 down, 2 left, 3 up,
    ''' so consecutive values are successive quarter turns in one sense. Adding 2 modulo 4 gives the
    ''' opposite direction; for example, BD_LEFT (2) + 2 = 4, and 4 Mod 4 = 0, which is BD_RIGHT.
    ''' </summary>
    Public Enum enumBodyDirection
        BD_RIGHT = 0
        BD_UP = 3
        BD_LEFT = 2
        BD_DOWN = 1
    End Enum

    ''' <summary>
    ''' Numbered by position from A_INFO = 0 up to ACT_COPY at 54. Each *_NEW member sits directly
    ''' after its older counterpart, e.g. A_SHELF_REMOVE 37 and A_SHELF_REMOVE_NEW 38. Inserting a
    ''' member anywhere but the end shifts every value after it.
    ''' </summary>
    Public Enum enumAction
        A_INFO = 0
        A_EDIT
        A_INSERT
        A_CHANGE
        A_DELETE
        A_LOCK
        A_UN_LOCK
        A_UN_LOCK_ALL
        A_SHOW_LOCKED_AREAS
        A_ROTATEPARTBINS
        A_DRIFT
        A_OPEN
        A_SUPPRESS_MULTICYCLE
        A_PROCESSMOVE
        A_PROCESSESMOVE
        A_REMOVE_PROCESSES
        A_AUTOREBALANCE
        A_STATIONMANAGEMENT
        A_BASEDATASET
        A_BODYDIRECTION
        A_WALKWAY_OPTIONS
        A_ADDPROCESSGRAPH
        A_CHANGE_PRODUCT_VARIANT_DATA
        A_CHANGEMULTMODEVIEW
        A_REMOVEPRODUCTVARIANT
        A_CONTAINER_SWITCH_SIDE
        A_CONTAINERS_TO_LEFT_SIDE
        A_CONTAINERS_TO_LEFT_SIDE_NEW
        A_CONTAINERS_TO_RIGHT_SIDE
        A_CONTAINERS_TO_RIGHT_SIDE_NEW
        A_CONTAINERMOVE
        A_CONTAINER_SWITCH_FIXPOSFLAG
        A_CONTAINER_SWITCH_FIXSIDEFLAG
        A_ADD_CONTAINER_TO_SHELF
        A_ADD_CONTAINER_TO_SHELF_NEW
        A_CONTAINER_REMOVE_FROM_SHELF
        A_CONTAINER_REMOVE_FROM_SHELF_NEW
        A_SHELF_REMOVE
        A_SHELF_REMOVE_NEW
        A_SHELF_REPLACE
        A_SHELF_REPLACE_NEW
        A_IN_NEW_SHELF
        A_IN_NEW_SHELF_NEW
        A_SAVE_TO_E5
        A_SAVEAS_TO_E5
        A_DELETE_IN_E5
        A_UPDATE_FROM_E5
        A_SET_WORKPLACE_SIDE
        A_SET_WORKPLACE_SIDE_NEW
        A_INSERT_STANDARD_PROCESSES
        A_ASSIGN_WORKINGUNIT_TO_STATION
        A_DIRECTION_CLICK
        A_REARRANGE_MATAREA
        A_TOOLS_VIEW
        ACT_COPY
    End Enum

    ''' <summary>
    ''' The single member has the implicit value 0.
    ''' </summary>
    Public Enum enumShelfUndoRedo
        SUR_UNDO_REDO
    End Enum

    ''' <summary>
    ''' SRV_OK is 0 and each failure kind is nonzero (1 to 4), so a result can be checked against
    ''' SRV_OK alone.
    ''' </summary>
    Public Enum enumShelfReturnValue
        SRV_OK = 0
        SRV_FULL
        SRV_DOESNTFIT
        SRV_ERROR
        SRV_SHELFALREADYEXISTS
    End Enum


    ''' <summary>
    ''' CT_NOTHING is 0 and the remaining members are numbered by position, from CT_PROCESS at 1 to
    ''' CT_STORE at 32.
    ''' </summary>
    Public Enum enumClassType
        CT_NOTHING = 0

        CT_PROCESS
        CT_WORKPLACE
        CT_WORKSTATIONTITLE
        CT_WORKINGUNIT
        CT_WORKER
        CT_MACHINE
        CT_CONTAINER
        CT_CONTAINER_AREA
        CT_LOCKED_AREA
        CT_LINE 'Construction Line
        CT_STATION
        CT_PROCESSRELATION
        CT_PROCESS_WP_RELATION
        CT_MATERIALRELATION
        CT_BODY
        CT_PRODUCTVARIANT
        CT_WORKPLACE_COMMAND
        CT_GRAPHICINFO
        CT_OUTSIDECORNER
        CT_DIRECTION
        CT_PAGEINFO
        CT_BARGRAPH
        CT_ANNOTATION
        CT_QUEUEAREA
        CT_RESOURCE
        CT_MATERIALFLOW
        CT_AGENTGROUP
        CT_MATERIALCONTROL
        CT_INCOMING
        CT_OUTGOING
        CT_CONTROL
        CT_CONNECTION
        CT_STORE
    End Enum

    ''' <summary>
    ''' Implicit members continue from the last explicit value, so the gaps at 13, 16, 17 and 23
    ''' come only from the explicit numbers. For example, counting from F_MATCONFIG_DC = 50,
    ''' F_LOCKED_AREAS comes out as 64, directly before the explicit F_ENHANCED_LOGISTICS = 65.
    ''' Adding a member inside an implicit run renumbers everything up to the next explicit value.
    ''' </summary>
    Public Enum enumFeature
        F_BODY_DIRECTION = 1
        F_WORKPLACE_CONFIGURATION
        F_WORKPLACE_VIEW
        F_WORKING_HEIGHT
        F_CONSISTENCY_CHECK
        F_WALKWAY_VIEW
        F_APPLICATION_TITLE
        F_AUTO_INSERT_DRIFT
        F_ERGONOMICS
        F_DC_CONFIG
        F_SWITCH_CONTAINER_SIDE
        F_MOVE_CONTAINER
        F_SHOW_PART_GRAPHIC = 14
        F_SHOW_WALKWAY_SIM = 15
        F_CHECK_STATIONHEIGHT = 18
        F_SHOW_EXTENDED_STATISTIC_VALUES
        F_CALCULATION_PERIOD
        F_MODELMIX
        F_MAXCAR
        F_ALTER_OPTION_PROC = 24
        F_MATCONFIG_DC = 50
        F_SHOW_PROC_NR_AND_AP_NAME
        F_RENAME_WORKPLACE
        F_50_WORKPLACES
        F_SHELVES
        F_SAME_PROC_IN_DIFFERENT_PG
        F_USE_PROCESS_COLOR_CONTRAST
        F_MATERIAL_PLANING_LOGISTIK
        F_SHOW_MOVING_CAR
        F_COPY_PROCESSGRAPH_ON_SAVEAS
        F_SHOW_OVERCLOCKED_MAXCAR
        F_UPDATE_PROCESSES_FROM_E5
        F_CREATE_DUMMY_CONTAINER_FOR_FIXED_AREAS
        F_SHELFLEVEL_ATTRIBUTES
        F_LOCKED_AREAS
        F_ENHANCED_LOGISTICS = 65
        F_PRODUCTIONLINE = 66
        F_ADD_SIMILAR_VARIANT_MODE = 67
        F_LOAD_PARTS_BY_INSTANCE_MODEL = 68
        F_CREATE_TSAS = 69
        F_PART_AND_MODULE_SUPPLIER = 70
        F_SHOW_USER_DEFINED_PROC_ATTRIBUTES_IN_PROCESSLIST = 71
        F_ADVANCED_MATERIAL_PLANNING = 72
        F_INDEPENDENT_LOCKED_AREA = 73
        F_INDEPENDENT_MERGE = 74

        ''' <summary>
        ''' The F_R members use explicit values with gaps of 10 or more (100, then 140 to 200 in
        ''' steps of 10), so they stay clear of the individual features numbered below 100.
        ''' </summary>
        F_R5 = 100
        F_R12 = 140
        F_R13 = 150
        F_R14 = 160
        F_R15 = 170
        F_R16 = 180
        F_R17 = 190
        F_R18 = 200
    End Enum

    Public Enum enumViewMultMode
        VMM_SHOWALLMODE = 0
        VMM_SHOWACTIVEMODE = 1
    End Enum

    Public Enum enumMaterialPlaningTab
        MPTAB_MONTAGE = 0
        MPTAB_MONTAGENEW
        MPTAB_LOGISTIK
        MPTAB_FIXEDAREA
        MPTAB_BRUTTO
        MPTAB_TRANSFERBELT
    End Enum


    ''' <summary>
    ''' All values are implicit, from LP_NONE = 0 to LogPlan_PartsPerSuperStation = 16;
    ''' LogPlan_PartsPerProcess is 14.
    ''' </summary>
    Public Enum enumLogisticsPlanning
        LP_NONE = 0
        LP_USE_MASTER_FOR_SAME_PROCS
        LP_USE_MASTER_FOR_SAME_PARTS
        LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION
        LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA
        LP_ADVANCED
        LP_AS_ASSEMBLY
        LP_INDIVIDUAL
        LP_NEW
        LP_USE_MASTER_FOR_NEW_MODE
        LP_USE_MASTER_FOR_ALL_PROCS_NEW
        LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION_AVAILABLE_SYSTEM
        LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_STATION_FLOW
        LP_USE_MASTER_FOR_SAME_PARTS_FOR_SAME_MATERIALAREA_FLOW
        LogPlan_PartsPerProcess
        LogPlan_PartsPerExtendedStation
        LogPlan_PartsPerSuperStation
    End Enum


    ''' <summary>
    ''' CP_ALL (3) equals CP_FIXED Or CP_FLOATING (1 Or 2), so a filter value of CP_ALL matches both
    ''' positions when tested with And.
    ''' </summary>
    Public Enum enumContainerPosition
        CP_FIXED = 1
        CP_FLOATING = 2
        CP_ALL = 3
    End Enum


    Public Enum enumStationHeight
        SH_UNDEFINED = 0
        SH_VERYLOW
        SH_LOW
        SH_MEDIUM
        SH_HIGH
        SH_VERYHIGH
    End Enum

    ''' <summary>
    ''' S_BOTH (3) equals S_LEFT Or S_RIGHT. The members after it continue sequentially as 4, 5, 6
    ''' and 7, so they are not separate bits; ST_Above (6), for example, equals S_RIGHT Or SD_TOP.
    ''' </summary>
    Public Enum enumSide
        S_NOTHING = 0
        S_LEFT = 1
        S_RIGHT = 2
        S_BOTH = 3
        SD_TOP
        SD_BOTTOM
        ST_Above
        ST_Below
    End Enum

    ''' <summary>
    ''' Uses the same 100/200/300 spacing as enumIsUniqueReturnValue, so a raw integer alone does
    ''' not tell which of the two enums it came from.
    ''' </summary>
    Public Enum enumTimeSumType
        TST_WEIGHTED = 100
        TST_UNWEIGHTED = 200
        TST_MAXCAR = 300
    End Enum

    Public Enum enumValidTimeType
        VTT_UNDEFINED = 0
        VTT_ESTIMATED
        VTT_CALCULATED
    End Enum

    ''' <summary>
    ''' The comparison operators 1 to 6 are plain values, while SO_CaseSensitive (8) is a separate
    ''' bit that can be added with Or. For example, SO_LessThan Or SO_CaseSensitive gives 11, and
    ''' masking with 7 gives the operator back as 3.
    ''' </summary>
    Public Enum tagSEARCHOPERATOR
        SO_Equal = 1
        SO_NotEqual = 2
        SO_LessThan = 3
        SO_LessThanOrEqual = 4
        SO_GreaterThan = 5
        SO_GreaterThanOrEqual = 6
        SO_CaseSensitive = 8
    End Enum

    ''' <summary>
    ''' Bit flags: for example, SC_And Or SC_OpenBracket gives 5. SC_NoCatenation (0) has no bit
    ''' set.
    ''' </summary>
    Public Enum tagSEARCHCATENATION
        SC_NoCatenation = 0
        SC_And = 1
        SC_Or = 2
        SC_OpenBracket = 4
        SC_CloseBracket = 8
        SC_ExclusiveOr = 16
        SC_OnlyInQueryBefore = 32
    End Enum

    Public Enum tagEPControlType
        EPCtrlCombo = 1
        'possible choices in combo are specified in EPCF_ATTRIBUTE_EXPRESSION_CHOICES
        'property. If EPCF_ATTRIBUTE_EXPRESSION_CHOICES is undefined
        'then combo is given free input (doesn't validate).  It
        'makes much more sense to use EPCF_ATTRIBUTE_RANGE property
        'to specify choices.
        EPCtrlListbox = 5
        'possible choices in list box are specified in
        'EPCF_ATTRIBUTE_EXPRESSION_CHOICES property.
    End Enum

    Public Enum tagEPCF_Attribute_Member
        'Common attribute properties
        EPCFA_controltype = 1
        'VT_I4 value set from tagEPControlType

        EPCFA_doublemax = 13
        'VT_R8 constrains max value if EPCF_ATTRIBUTE_RANGE is missing
        'default = unbounded, computed max for type
    End Enum

    Public Enum enumProcessingMode
        PROCESSINGMODE_FAL = 0
        PROCESSINGMODE_PMS = 1
    End Enum

    Public Enum enumTimeType
        TT_NET = 0
        TT_GROSS = 1
    End Enum

    Public Enum enumPageMode
        PG_GENERAL = 1
        PG_USERDEFINED = 2
        PG_NOTES = 3
    End Enum
    Public Enum enumBDSSource
        BDS_Unknown = 0
        BDS_E5Client = 1
        BDS_XMLFile = 2
    End Enum

    Public Enum enumPartLoadOptions
        PART_LOAD_REGULAR = 0
        PART_LOAD_BY_PARENT = 1
        PART_LOAD_USE_CHILD = 2
    End Enum
    Public Enum enumProcessType
        PT_PROCESS_TYPE = 0
        PT_TSA_TYPE = 1
        PT_STANDARD_PROCESS_TYPE = 2
    End Enum

    Public Enum enumProcessSelection
        SR_UNDEFINED = 0
        SR_WEIGHT_SUM
        SR_WEIGHT_MAX
        SR_RANDOM
    End Enum

    ''' <summary>
    ''' Numbered by position from PT_PROCESSPLAN = 0 to PT_PROC_ASSEMBLY_PROC = 40. Its PT_ prefix
    ''' also appears in enumProcessType, so members must be qualified by their enum name.
    ''' </summary>
    Public Enum enumConfiguration
        PT_PROCESSPLAN = 0
        PT_SHELF_LIBRARY
        PT_STD_PROC_LIBRARY
        PT_LINE
        PT_STATION
        PT_CONTAINER_AREA
        PT_WORKPLACE
        PT_WORKER
        PT_MACHINE
        PT_BEHAVIOR
        PT_PROCESS
        PT_TSA
        PT_PART
        PT_CONTAINER
        PT_LOGICAL_PARTSBIN
        PT_TOOL
        PT_SHELF
        PT_CALCMODEL
        PT_PROC_RUNNINGON_PLANT
        PT_PROCESS_MUSTPRECEDE_PROCESS
        PT_TSA_MUSTPRECEDE_TSA
        PT_PROC_FIRSTPROCESSES_PROD
        PT_TSA_FIRSTPROCESSES_PROD
        PT_TSA_RUNSBEFORE_TSA
        PT_TSA_USES_WORKER
        PT_PROC_UESESCONTAINERFROM_PROD
        PT_PROC_IMPLEMENTS_PROC
        PT_PROCPLAN_RUNNINGON_PLANT
        PT_PLANT_PROVIDES_PROD
        PT_PROC_USES_PLANT
        PT_PROC_ALIKE_PROC
        PT_PROC_USES_PROD
        PT_PARTSBIN_POSITIONED_IN_SHELF
        PT_PROC_ISALTERNATIVE_PROC
        PT_RELATION_FROM_CONTAINERAREA_TO_PARTSBIN
        PT_RELATION_WORKPLACE_TO_BEHAVIOR
        PT_RELATION_BEHAVIOR_TO_BEHAVIOR
        PT_RELATION_PROC_TO_CALCMODEL
        PT_RELATION_LINE_TO_CALCMODEL
        PT_LOCKED_AREA
        PT_PROC_ASSEMBLY_PROC
    End Enum

    ''' <summary>
    ''' Values 0 to 6 by position. EPRT_UNSPECIFIED is 6, numerically above EPRT_FULLACCESS at 5, so
    ''' a plain numeric comparison of rights places it at the top.
    ''' </summary>
    Public Enum enumEPObjectRights
        EPRT_NOACCESS = 0
        EPRT_READ
        EPRT_EXECUTE
        EPRT_CHANGE
        EPRT_WRITE
        EPRT_FULLACCESS
        EPRT_UNSPECIFIED
    End Enum

    Public Enum enumMsgBoxIcon
        MBI_CRITICAL = 0
        MBI_EXCLAMATION
        MBI_INFORMATION
        MBI_QUESTION
        MBI_NONE
    End Enum

    ''' <summary>
    ''' Buttons and the check box are separate bits, so a result can carry a button and the check
    ''' box together. For example, MBR_BUTTON2 Or MBR_CHECKBOX1 gives 34, and (34 And MBR_CHECKBOX1)
    ''' &lt;&gt; 0 shows the box was ticked.
    ''' </summary>
    Public Enum enumMsgBoxResult
        MBR_NO_BUTTON_PRESSED = 0
        MBR_BUTTON1 = 1
        MBR_BUTTON2 = 2
        MBR_BUTTON3 = 4
        MBR_BUTTON4 = 8
        MBR_BUTTON5 = 16
        MBR_CHECKBOX1 = 32
    End Enum

    Public Enum EnumWPSelection
        WPS_UNDEFINED = 0
        WPS_RANDOM
        WPS_USE_MINLOAD
        WPS_USE_MAXLOAD
        WPS_ENUMERATE_MINIMUM
    End Enum

    ''' <summary>
    ''' Each attribute is its own power of two, from gaMATRIX = 1 to gaCHILDRENEDITABLE = 262144, so
    ''' several attributes can be requested together with Or. For example, gaMATRIX Or gaRGB Or
    ''' gaVISIBLE gives 13.
    ''' </summary>
    Public Enum EPGraphicAttributeType
        gaMATRIX = 1
        gaBBOX = 2
        gaRGB = 4
        gaVISIBLE = 8
        gaEDITABLE = 16
        gaNAME = 32
        gaGRAPHICNAME = 64
        gaGRAPHICTYPE = 128
        gaVISIONFIELDANGLE = 256
        gaDELETED = 512
        gaVIEWRATIO = 1024
        gaUSERVISIBLE = 2048
        gaALPHA = 4096
        gaFLOORHEIGHT = 8192
        gaREALOBJECTID = 16384
        gaOBJECTID = 32768
        gaTIMESTAMP = 65536
        gaISEGRIMFILENAME = 131072
        gaCHILDRENEDITABLE = 262144
    End Enum

    ''' <summary>
    ''' CP_UNDEFINED is 0, so an unset connection point is undefined rather than CP_BEGIN.
    ''' </summary>
    Public Enum Connectionpoint
        CP_UNDEFINED = 0
        CP_BEGIN = 1
        CP_END = 2
    End Enum
#End Region

    ' Variables
#Region "Variables"
    ''' <summary>
    ''' These shared instances are created once, at module initialisation, and never replaced here.
    ''' Every caller uses the same data, balancing, undo-stack and settings objects for the whole
    ''' process.
    ''' </summary>
    Public oCApp As New C_App
    Public oCDataMan As New CE5_DataManager
    Public oCDAta As New CD_Data 'Workplan Datasets
    Public oCBalancing As New C_LineBalance
    Public oActionStack As New C_ActStack
    Public oCCallStack As New C_CallStackColl
    Public oCMPASupport As New CMPASupport
    Public oFeature As New C_Feature
    Public oConfig As New C_Configuration
    Public oGlobalSettings As New C_GlobalSettings
    Public oTimer As New C_Timer
    Public oTemplateLibrary As New CD_Library
    ''' <summary>
    ''' A Microsoft.VisualBasic.Collection is indexed from 1 and accepts an optional string key;
    ''' adding a key that is already present raises an error.
    ''' </summary>
    Public formCollection As New Collection 'Stores Forms without modal = True temporarily

    'Stores Forms allready loaded
    Public oCViewController As New CV_ViewController

    'Views
    Public oCV_Balancing As New CV_Balancing2D
    ''' <summary>
    ''' Each view object is a single shared instance, so state left in it by one caller is seen by
    ''' every later one.
    ''' </summary>
    Public oCV_ProcGraph As New CV_ProcessGraph
    Public oCV_Statistics As New CV_Statistics
    Public oCV_ProcList As New CV_ProcessList
    Public oCV_WPList As New CV_WorkplaceList
    Public oCV_WalkwayList As New CV_WalkwayList
    Public oCAddFlowView As New CV_ViewSupport
    Public oCV_Walkway2D As New CV_Walkway2D
    Public oCV_ListBalancing As New CV_ListBalancing
    Public oCV_BarGraph As New CV_BarGraph
    Public oCV_ResourceBarGraph As New CV_ResourceBarGraph
    Public oCV_RessourceList As New CV_RessourceList
    Public oCV_WorkplaceToolList As New CV_WorkplaceToolList

    ' VARIABLES UAD EXCEL EXPORT
    Public oExcelApp As Microsoft.Office.Interop.Excel.Application

    ' variables uad timer
    Public glElapsedTime As Long
    ''' <summary>
    ''' Long is 64-bit in VB.NET, so these elapsed-time totals have far more headroom than the
    ''' Integer counters below.
    ''' </summary>
    Public glElapsedTimeTotal As Long
    Public sElapsedTextTotal As String
    Public sInvokedFunction As String

    Public g_lPixelsPerInchX As Integer 'for b/w and color printing
    Public g_lPixelsPerInchY As Integer 'for b/w and color printing

    ''' <summary>
    ''' A SortedList keeps its keys ordered, and Add throws on a key that is already present. A
    ''' value recorded again for the same key has to go through the indexer instead.
    ''' </summary>
    Public sortListGetAttr As New SortedList
    Public sortListGetAttrs As New SortedList
    Public glGetAttr As Integer 'used for counting EP_GetAttr calls
    Public glGetAttrs As Integer 'used for counting EP_GetAttrs calls

    ''' <summary>
    ''' A Stopwatch created with New starts stopped, so its elapsed readings stay zero until Start
    ''' or Restart is called.
    ''' </summary>
    Public oStopwatch As New System.Diagnostics.Stopwatch
    Public glMilisecond As Integer 'used for calculating some times in AssignWorkinguntsToStation; just for debug; called at the beginning before calling the next method

    Public bShelfInconsistencyCheck As Boolean = True ' if set to true there will be a inconsistency check when setting attributes

    ''' <summary>
    ''' These flags start as False, the Boolean default, so each warning is shown until something
    ''' sets its flag. Once set, a flag keeps its value for the rest of the process.
    ''' </summary>
    Public bCCBDoNotShowDiffAnglesMsg As Boolean 'used to show warning message when container area bodydirection != bodydirection
    Public bCCBDoNotShowRotatedMsg As Boolean 'used to show warning message when container or container area gets rotated
    Public bCCBDoNotShowOldCoordMsg As Boolean 'used to show warning message when container or container area is in 3D sim and gets rotated (coordinates will be lost then)
    Public bCCBDoNotShowIncShelfMsg As Boolean 'used to show warning message when incovinient shelf dimensions
#End Region

    ''' <summary>
    ''' InitApp must return before the message loop starts. Windows shown modelessly during start-up
    ''' are only serviced once Run begins.
    ''' </summary>
    Sub Main()
        'load and start Application
        'load kernel data
        oCApp.InitApp()
        ' Run is given no main form, so closing a window does not end the program. The loop ends
        ' only when Application.Exit or ExitThread is called.
        System.Windows.Forms.Application.Run()
    End Sub

    ''' <summary>
    ''' Station popup entries of the 2D view; the values are the Index cases of frmBalancing2D.DoStationAction.
    ''' </summary>
    Public Enum enumStationAction
        STA_INSERT = 1
        STA_DELETE = 2
        STA_LOCK_WP = 4
        STA_INSERT_DRIFT = 5
        STA_RELEASE_WP = 6
        STA_DEL_MULTICYCLE = 8
        STA_RECREATE_MULTICYCLE = 9
        STA_EDIT_WORKPLACE = 11
        STA_RENAME_WORKPLACE = 12
        STA_SHOW_WALKWAYS = 14
        STA_TOOL_EDIT = 15
    End Enum

    ''' <summary>
    ''' Container area popup entries of the 2D view; the values are the Index cases of frmBalancing2D.DoContainerAreaAction.
    ''' </summary>
    Public Enum enumContainerAreaAction
        CAA_LOCK_ALL = 1
        CAA_RELEASE = 2
        CAA_RELEASE_ALL = 3
        CAA_EDIT_RESTRICTED_AREAS = 5
        CAA_SHOW_CONTAINERS = 6
        CAA_ROTATE_PARTBINS = 7
        CAA_REARRANGE_MATAREA = 8
    End Enum

    ''' <summary>
    ''' Zoom entries of the bar chart combos: 100%, whole height, all.
    ''' </summary>
    Public Enum enumZoom
        Z_SetActual = 0
        Z_FitVertically = 1
        Z_ZoomIn = 2
    End Enum

    ''' <summary>
    ''' The rLevel values of the data objects, from a process (1) up to the objects outside the line (8).
    ''' </summary>
    Public Enum enumDataChangedLevel
        DC_PROCESS = 1
        DC_CONTAINER_BUNCH = 2
        DC_CONTAINER_AREA = 3
        DC_LOCKEDAREA = 4
        DC_WORKPLACE = 5
        DC_STATION = 6
        DC_MODEL = 7
        DC_EXTERNALSHAPECHANGES = 8
    End Enum

    ''' <summary>
    ''' Snap setting of the container menu; the order follows CheckState Unchecked, Checked, Indeterminate.
    ''' </summary>
    Public Enum eSnap
        snapNone = 0
        yes = 1
        no = 2
    End Enum

End Module
