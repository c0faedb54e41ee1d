''' <summary>
''' Collects the check results for one process as public flags, with the checked process held in
''' oProcess. HasError combines most of the flags into one answer. Reset clears every flag and drops
''' the process reference.
''' </summary>
Friend Class C_Error

    Public bTyp As Boolean
    Public bWorkarea As Boolean
    Public bStationLinkeage As Boolean
    Public bSequenceIn As Boolean
    Public bSequenceOut As Boolean
    Public bSequenceInside As Boolean
    Public bMaterial As Boolean
    Public bMaterialPlanning As Boolean
    Public bWorkplaceLock As Boolean
    Public bMehrmann As Boolean
    Public bHeight As Boolean
    Public bSameProcessInVariant As Boolean
    Public bAlternativeProc As Boolean
    Public bDuplicatePartsForSameProc As Boolean

    Private m_oProcess As New CD_Process

    Public Property oProcess() As CD_Process
        Get
            oProcess = m_oProcess

        End Get
        Set(ByVal Value As CD_Process)
            m_oProcess = Value
        End Set
    End Property

    ''' <summary>
    ''' Only bMaterialPlanning depends on bConsistencyCheck; bSameProcessInVariant, bAlternativeProc
    ''' and bDuplicatePartsForSameProc never affect the result.
    ''' </summary>
    Public Function HasError(ByVal bConsistencyCheck As Boolean) As Boolean
        If bTyp = True _
            Or bWorkarea = True _
            Or bStationLinkeage = True _
            Or bSequenceIn = True _
            Or bSequenceOut = True _
            Or bSequenceInside = True _
            Or bMaterial = True _
            Or bWorkplaceLock = True _
            Or bMehrmann = True _
            Or bWorkplaceLock = True _
            Or bHeight = True Then

            HasError = True
        Else
            HasError = False
            If bConsistencyCheck Then
                If bMaterialPlanning = True Then HasError = True
            End If
        End If

    End Function

    Public Sub Reset()

        bTyp = False
        bWorkarea = False
        bStationLinkeage = False
        bSequenceIn = False
        bSequenceOut = False
        bSequenceInside = False
        bMaterial = False
        bMaterialPlanning = False
        bWorkplaceLock = False
        bMehrmann = False
        bHeight = False

        bSameProcessInVariant = False
        bAlternativeProc = False
        bDuplicatePartsForSameProc = False

        ' After Reset, oProcess returns Nothing until a process is assigned, whereas a fresh
        ' instance starts with a new CD_Process.
        m_oProcess = Nothing

    End Sub

End Class
