Option Explicit On
Option Strict On

''' <summary>
''' One pending move: the process, the process it replaces, the target workplace, and whether it
''' goes first or last there.
''' </summary>
Friend Class C_MoveProcess
    'UPGRADE_NOTE: Public wurde aktualisiert auf Public. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
    Public oProcess As CD_Process
    'UPGRADE_NOTE: Public wurde aktualisiert auf Public. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
    Public oReplacedProcess As CD_Process
    'UPGRADE_NOTE: Public wurde aktualisiert auf Public. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
    Public oNewWorkplace As CD_Workplace
    'UPGRADE_NOTE: Public wurde aktualisiert auf Public. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
    Public bInsertAsFirst As Boolean
    'UPGRADE_NOTE: Public wurde aktualisiert auf Public. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
    Public bInsertAsLast As Boolean

    ''' <summary>
    ''' The ByRef flags are only read. Their values are copied into the fields, and the caller's
    ''' variables are not written.
    ''' </summary>
    Sub SetData(ByVal oProc As CD_Process, ByVal oReplacedProc As CD_Process, ByVal oNewWP As CD_Workplace, ByRef bInsAsFirst As Boolean, ByRef bInsAsLast As Boolean)
        oProcess = oProc
        oReplacedProcess = oReplacedProc
        'UPGRADE_WARNING: Objekteigenschaft oNewWorkplace kann  das Standardmember des Standards eines Objekts auflösen. Klicken Sie hier, um weitere Informationen zu erhalten: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        oNewWorkplace = oNewWP
        bInsertAsFirst = bInsAsFirst
        bInsertAsLast = bInsAsLast
    End Sub
End Class
