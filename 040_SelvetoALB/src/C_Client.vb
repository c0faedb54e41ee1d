' Declares the abstract client operations: connecting and disconnecting; loading project data,
' stations and shelves; locking, unlocking, saving, committing and rolling back DOProjectRoot
' objects; reading attributes and session data; and exposing the loaded root objects and status
' flags. Every member except LockObject_New is MustOverride, so a concrete subclass supplies all
' of this behaviour. The I_Load and I_Save objects are handed in through the write-only oLoad and
' oSave properties.
Imports ERGOPLANDOIMPLLib
Imports EPIPDCLIENTLib
Friend MustInherit Class C_Client

    ''' <summary>
    ''' Write-only: the client receives its I_Load object here but has no getter that gives it back.
    ''' </summary>
    Public MustOverride WriteOnly Property oLoad() As I_Load

    Public MustOverride WriteOnly Property oSave() As I_Save

    Public MustOverride Sub SetUpAndInitialize()

    Public MustOverride Sub Disconnect()

    Public MustOverride Function DeleteBandDeep(ByVal sOIDReal As String) As Boolean

    ''' <summary>
    ''' Because sError is ByRef, an implementation can pass error text back to the caller alongside
    ''' the Boolean result.
    ''' </summary>
    Friend MustOverride Function DetectCreateResType(ByRef sError As String) As Boolean

    ''' <summary>
    ''' bOnlyTheFirst defaults to False and, being ByRef, can be changed by the implementation in a
    ''' way the caller sees.
    ''' </summary>
    Public MustOverride Function LoadProjectData(Optional ByRef bOnlyTheFirst As Boolean = False) As Boolean

    Public MustOverride Function LoadStations(Optional ByRef bOnlyTheFirst As Boolean = False) As Boolean

    Public MustOverride Function UpdateWPWithChangedProcTimes() As Boolean

    ''' <summary>
    ''' Returns an enumReturnValue instead of the Boolean that SaveProject returns.
    ''' </summary>
    Public MustOverride Function ProjectSaveAs() As enumReturnValue

    Public MustOverride Function GetProjectAttribute(ByVal sAttName As String) As String

    Public MustOverride Function GetAttributeByObjectID(ByVal sOID As String, ByVal sAttName As String) As String

    Public MustOverride Function GetVialeVersionFromDB() As String

    Public MustOverride Function GetConfigFactory() As EPConfigFactory

    Public MustOverride Sub SetData(ByRef oBDO_Line As DOProjectRoot, ByRef oBDO_ManuConcept As DOProjectRoot)

    ''' <summary>
    ''' bAskToContinue defaults to True; eLockMode is passed ByRef, so an implementation may change
    ''' the mode the caller holds.
    ''' </summary>
    Friend MustOverride Function LockObject(ByRef oBDOObject As DOProjectRoot, ByRef eLockMode As EPLockMode, Optional ByRef bAskToContinue As Boolean = True) As Boolean

    Friend MustOverride Function UnlockObject(ByRef bdoObject As DOProjectRoot, ByRef eLockMode As EPLockMode) As Boolean

    Public MustOverride Function UnlockAllObjects(ByRef bSaveAs As Boolean) As Boolean

    ''' <summary>
    ''' Both parameters are optional: sLineName defaults to an empty string and bCopyProcessGraph
    ''' defaults to False.
    ''' </summary>
    Friend MustOverride Function SaveProject(Optional ByRef sLineName As String = "", Optional ByRef bCopyProcessGraph As Boolean = False) As Boolean

    Friend MustOverride Function Commit() As Boolean

    Friend MustOverride Function Rollback() As Boolean

    Public MustOverride Function SetProjectFilters() As Boolean

    Public MustOverride Function LoadProject() As Boolean

    Public MustOverride Function UpdateProject(ByRef oNewData As CD_Data, ByRef collNewProcs As CD_ProcessColl) As Boolean

    Public MustOverride Function GetAllLines() As Collection

    Public MustOverride Function AddProductVariant(ByRef oProductVariant As CD_ProductVariant) As Boolean

    Public MustOverride Function AddDuplicateProductVariant(ByRef oNewProductVariant As CD_ProductVariant, ByRef oOldProductVariant As CD_ProductVariant) As Boolean

    Public MustOverride Function LoadShelfLibrary() As Boolean

    Public MustOverride Function LoadAllShelves() As Boolean

    Public MustOverride Function InitMaterialPlanningAttributesForSameProcsMode(ByRef oProcess As CD_Process) As Boolean

    Public MustOverride Function InitMaterialPlanningAttributesForSamePartsModeInStation() As Boolean

    Public MustOverride Function InitMaterialPlanningAttributesForSamePartsModeInMaterialArea() As Boolean

    Public MustOverride Function InitMaterialPlanningAttributesForSamePartsMode() As Boolean

    ''' <summary>
    ''' Both SDM getters deliver the requested value through ByRef oValue, separately from their
    ''' Boolean return.
    ''' </summary>
    Public MustOverride Function GetSDMObjectDataVB(ByVal iSessionDataType As Integer, ByVal sSDMPath As String, ByVal sKey As String, ByRef oValue As Object) As Boolean

    Public MustOverride Function GetSDMDataVB(ByVal iSessionDataType As Integer, ByVal sKey As String, ByVal sValue As String, ByRef oValue As Object) As Boolean

    Public MustOverride Function GetDirectoryPathForPictures() As String

    Public MustOverride ReadOnly Property IsStdProcessLibLoaded() As Boolean

    Public MustOverride Function GetAdditionalProductVariants() As List(Of CD_ProductVariant)

    Public MustOverride ReadOnly Property oQueryMachine() As EPGenericQuery

    Public MustOverride ReadOnly Property oBDO_ManuConcept() As DOProjectRoot

    Public MustOverride ReadOnly Property oBDO_Line() As DOProjectRoot

    Public MustOverride ReadOnly Property oBDO_Proc() As DOProjectRoot

    Public MustOverride ReadOnly Property oBDO_ProcGraph() As DOProjectRoot

    Public MustOverride ReadOnly Property oSDMSession() As IEP_SessionDataMng

    Public MustOverride Property oBDO_Plant() As DOProjectRoot

    Public MustOverride Property oBDO_Project() As DOProjectRoot

    Public MustOverride ReadOnly Property bdoServerSideBDO_Project() As DOProjectRoot

    Public MustOverride Property oBDO_ShelfLibrary() As DOProjectRoot

    Public MustOverride ReadOnly Property lClientID() As Integer

    Public MustOverride ReadOnly Property sManuConceptOID() As String

    Public MustOverride ReadOnly Property collMovedMatRelsInLayout() As CD_MaterialRelationColl

    Public MustOverride Property SaveIsPossible() As Boolean

    Public MustOverride Property SaveAsIsPossible() As Boolean

    Public MustOverride Property eE5Status() As enumE5ConnectionStatus

#Region "Diverses"
    ''' <summary>
    ''' Overridable rather than MustOverride: this base version locks nothing and always returns
    ''' True, so a subclass that does not override it reports every lock as granted.
    ''' </summary>
    Friend Overridable Function LockObject_New(ByRef oBDOObject As DOProjectRoot, ByRef eLockMode As EPLockMode, Optional ByRef bAskToContinue As Boolean = True) As Boolean

        LockObject_New = True
    End Function

#End Region

End Class
