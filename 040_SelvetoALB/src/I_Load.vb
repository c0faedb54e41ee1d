#Region " I_Load "
''' <summary>
''' Steps for loading a project into the data objects. Arguments passed ByRef may be changed by
''' an implementation.
''' </summary>
Friend Interface I_Load
    ''' <summary>
    ''' The data object is ByRef but the variant is ByVal, so an implementation can replace the
    ''' caller's data object reference but not its variant reference.
    ''' </summary>
    Function GetAllProcesses(ByRef oNewData As CD_Data, ByVal oPV As CD_ProductVariant) As Boolean
    ''' <summary>
    ''' Leaving out bOnlyTheFirst passes False; a value written back to it then reaches only a
    ''' temporary, not any variable of the caller.
    ''' </summary>
    Function LoadStations(Optional ByRef bOnlyTheFirst As Boolean = False) As Boolean
    Function LoadProjectData() As Boolean
    Function LoadWorkplaceAssignment() As Boolean
    ''' <summary>
    ''' Leaving out the product variant passes Nothing.
    ''' </summary>
    Function LoadProcessGraph(Optional ByRef oProductVariant As CD_ProductVariant = Nothing) As Boolean
    ''' <summary>
    ''' Both arguments are ByRef, so the caller's data object and variant references can each be
    ''' replaced.
    ''' </summary>
    Function LoadProcessRelations(ByRef oDataObject As CD_Data, ByRef oPV As CD_ProductVariant) As Boolean
    Function LoadManufacturingConcept() As Boolean
    Function LoadProcesses() As Boolean
    Function LoadProcessMaterialAndTools(ByRef bLoadOnStartUp As Boolean) As Boolean
    Function LoadTSARelations() As Boolean
    Function UpdateWPWithChangedProcTimes() As Boolean
    Function AddProductVariant(ByRef oProductVariant As CD_ProductVariant) As Boolean
    ''' <summary>
    ''' The new variant comes first and the old one second; since both have the same type, swapping
    ''' them still compiles.
    ''' </summary>
    Function AddDuplicateProductVariant(ByRef oNewProductVariant As CD_ProductVariant, _
                                                ByRef oOldProductVariant As CD_ProductVariant) As Boolean
    Function LoadProductVariants() As Boolean
    ''' <summary>
    ''' sError lets an implementation hand a string back to the caller alongside the Boolean result.
    ''' </summary>
    Function LoadShelfLibrary(ByRef sError As String) As Boolean
    Function LoadShelfTemplates(ByRef bOnlyStandardShelves As Boolean) As Boolean
    Function LoadShelves() As Boolean
    Sub UpdateProcessGraphCheckSum()
    ''' <summary>
    ''' Leaving out the variant passes Nothing.
    ''' </summary>
    Function InitAfterLoad(Optional ByRef oOnlyThisPV As CD_ProductVariant = Nothing) As Boolean
    Function InitAfterLoadAndBackupIsStored() As Boolean
    Function InitMaterialPlanningAttributesForSamePartsModeInStation() As Boolean
    Function InitMaterialPlanningAttributesForSamePartsModeInMaterialArea() As Boolean
    Function InitMaterialPlanningAttributesForSameProcsMode( _
                                                ByRef oProcess As CD_Process) As Boolean
    Function InitMaterialPlanningAttributesForSamePartsMode() As Boolean
    ''' <summary>
    ''' Unlike the loading steps, this returns the variants themselves rather than a Boolean.
    ''' </summary>
    Function GetAdditionalProductVariants() As List(Of CD_ProductVariant)
    ''' <summary>
    ''' This returns nothing and takes every argument ByVal, so only changes made to the passed
    ''' objects themselves reach the caller.
    ''' </summary>
    Sub CreateStandardProcess(ByVal bdoProcess As ERGOPLANDOIMPLLib.DOProjectRoot, _
                              ByVal oProcess As CD_Process, _
                              ByVal lRelationPVNumber As Integer)

    ''' <summary>
    ''' The client this loader belongs to, read-only.
    ''' </summary>
    ReadOnly Property oParent() As C_Client


End Interface

#End Region
