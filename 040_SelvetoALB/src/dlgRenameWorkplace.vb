Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

''' <summary>
''' Renames either the work area of a workplace and the workplaces of its multi-cycle, or a working
''' unit. Call LoadData before showing the form and SaveData after "OK".
''' </summary>
Friend Class dlgRenameWorkplace
	Inherits System.Windows.Forms.Form

    Private m_oDataObject As _CDDataObject

    Private Sub cmdAbbruch_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAbbruch.Click
        Me.Tag = ("CANCEL")
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Only records the choice; the rename happens when the caller calls SaveData.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        Me.Tag = ("OK")
        Me.Hide()
    End Sub

    Private Sub dlgRenameWorkplace_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        oCApp.gCenterForm(Me)

        ' set langugage...
        TW(Me, Me.ToolTip1)

    End Sub

    Public Sub LoadData(ByRef oDataObject As _CDDataObject)

        ' man kann hier ja auch ein CD_Workarea hineinreichen!!
        '
        m_oDataObject = oDataObject

        If TypeOf oDataObject Is CD_Workplace Then

            Dim oWerkTeil As CD_Workplace

            oWerkTeil = oDataObject

            ' wir kommen hier nur durch den Bereichsnamen!!!!
            ' Also muss die "echte" vorhergehende Workarea gesucht werden.
            '
            Do While oWerkTeil.LockStatus = enumLockStatus.SS_LOCKED
                ' Locked workplaces are walked back to the first unlocked one, using the drift
                ' link where there is no regular predecessor. Running off the chain raises error
                ' 999.
                If oWerkTeil.GetPreviousWorkplace Is Nothing Then
                    oWerkTeil = oWerkTeil.GetPreviousWorkplaceforDrift
                Else
                    oWerkTeil = oWerkTeil.GetPreviousWorkplace()
                End If
                If oWerkTeil Is Nothing Then
                    Err.Raise(999, "CD_Workplace::IsOverclocked", TT("Preceding workplace was not found!"))
                End If
            Loop
            ' SaveData renames from this unlocked workplace on.
            m_oDataObject = oWerkTeil

            ' wenn der Name einer Workarea geaendert wird, wird nur die Workarea des aktuellen Arbeitsteils
            ' umbenannt - kein Kaskadieren!!! *-*
            '
            Me.Text = TT("Workplace:") & " " & oWerkTeil.oWorkArea.GetName
            ' Title and text show the work area name of that unlocked workplace.
            Me.txtName.Text = oWerkTeil.oWorkArea.GetName

        Else
            ' ohne Kontext -> Name selber
            '
            Me.Text = TT("Rename") & " " & m_oDataObject.sName
            Me.txtName.Text = m_oDataObject.sName

        End If

        ' The whole name is selected so that typing replaces it.
        Call lSelectAll(txtName)

    End Sub

    ''' <summary>
    ''' Returns RV_FALSE only when a workplace's new name is already taken; every other path returns
    ''' RV_TRUE.
    ''' </summary>
    Public Function SaveData() As enumReturnValue

        If TypeOf m_oDataObject Is CD_Workplace Then

            ' man kann hier ja auch ein CD_Workarea hineinreichen!!
            '
            '
            ' Bei Planung in Einzelstation gibt der View "dlgRenameWorkplace" den Namen 
            ' der Workplace an. Da es bei der Druckbogendarstellung jetzt aber nur den Namen
            ' der Workarea gibt, muss hier gerichtet werden:
            '
            SaveData = SaveData_Workplace()
            Exit Function

        Else
            SaveData = SaveData_DataObject()

        End If

    End Function

    Private Function SaveData_DataObject() As enumReturnValue

        ' An unchanged name is skipped. Only a CD_WorkingUnit is renamed; any other type returns
        ' RV_TRUE unchanged.
        If (m_oDataObject.sName <> txtName.Text) Then

            If TypeOf m_oDataObject Is CD_WorkingUnit Then

                Dim oWE As CD_WorkingUnit
                oWE = m_oDataObject
                oWE.Name = txtName.Text

                ' statt einer neuen DoEvents-Prozeduere einfach oViews.Submit!!
                '
                oCViewController.Submit(oWE, enumHint.H_UPDATE)

            End If

        End If

        SaveData_DataObject = enumReturnValue.RV_TRUE

    End Function

    ''' <summary>
    ''' Starts from the unlocked workplace whose name LoadData showed. Names are compared exactly,
    ''' and only when identical work areas are required.
    ''' </summary>
    Private Function SaveData_Workplace() As enumReturnValue

        Dim oARTheoretischerFolgeTeil As CD_Workplace
        Dim oWerkTeil As CD_Workplace
        Dim coARZurUmbenennung As VB.Collection
        Dim lAnzahlArbeitsteilBetroffen As Integer
        Dim oAvail As CD_Workplace

        ' man kann hier ja auch ein CD_Workarea hineinreichen!!
        '
        oARTheoretischerFolgeTeil = m_oDataObject
        If oARTheoretischerFolgeTeil.oWorkArea.GetName(False) = txtName.Text Then
            Return enumReturnValue.RV_TRUE
        End If

        ' der Meldungskontext ist hier die WORKAREA: 
        ' Also muss geprueft/aenderbar werden, ob eine WORKAREA denselben Namen hat:
        ' entweder innerhalb so wie 27TP oder beliebig
        '
        If oCDAta.bIdenticalWorkAreasForWorkplaces = True Then
            For Each oWerkTeil In oARTheoretischerFolgeTeil.oStation.collWorkPlace
                If oWerkTeil.oWorkArea.GetName(False) = txtName.Text Then
                    ' *-* Meldung alter Bereich existiert schon -> kein umbenennen moeglich *-*
                    MsgBox(gFPrint(TT("In this station already exists a workplace with the same name: %1"), txtName.Text))
                    ' Returns before anything is renamed.
                    Return enumReturnValue.RV_FALSE
                End If
            Next
        End If

        ' *-* Variante: wenn es bis hier geht, beginnt das umbenennen
        '
        coARZurUmbenennung = New VB.Collection
        oWerkTeil = oARTheoretischerFolgeTeil
        coARZurUmbenennung.Add(oWerkTeil)

        ' *-* ersten Bereich finden *-*
        For lAnzahlArbeitsteilBetroffen = 1 To oARTheoretischerFolgeTeil.lMultiCycleCount - 1

            ' Collects the lMultiCycleCount - 1 following workplaces, falling back to the drift
            ' link. A count of 3 gives the workplace plus two successors; a count of 1 gives only
            ' the workplace.
            If oWerkTeil.GetNextWorkplace Is Nothing Then
                oWerkTeil = oWerkTeil.GetNextWorkplaceforDrift
            Else
                oWerkTeil = oWerkTeil.GetNextWorkplace
            End If
            If oWerkTeil Is Nothing Then
                ' Raised before any rename, so a missing successor leaves all names unchanged.
                Err.Raise(999, "dlgRenameWorkplace::SaveData()", TT("Following workplace of multi-cycle workplace could not be found!"))
            End If

            ' Multicycle
            ' SaveData_Workplace <- wkpTheor Folgearbeitsteil Verwaltung
            '

            If oCDAta.bIdenticalWorkAreasForWorkplaces = True Then
                For Each oAvail In oWerkTeil.oStation.collWorkPlace
                    If oAvail.oWorkArea.GetName(False) = txtName.Text Then
                        ' *-* Meldung alter Bereich existiert schon -> kein umbenennen moeglich *-*
                        MsgBox(gFPrint(TT("In this station already exists a workplace with the same name: %1"), txtName.Text))
                        Return enumReturnValue.RV_FALSE
                    End If
                Next
            End If

            ' Renaming waits until every workplace is collected and checked, so a failure leaves
            ' no partial rename.
            coARZurUmbenennung.Add(oWerkTeil)

        Next

        ' Arbeitsbereiche editieren
        For Each oWerkTeil In coARZurUmbenennung

            ' Each collected workplace sorts, dirties and refreshes its station again, even when
            ' several share one station.
            oWerkTeil.oWorkArea.SetName(txtName.Text)
            oWerkTeil.oStation.SortWorkplaces()
            oWerkTeil.oStation.SetDirty(True)
            oWerkTeil.SetDirty(True)
            oCViewController.Submit(oWerkTeil.oStation, enumHint.H_UPDATE)

        Next

        SaveData_Workplace = enumReturnValue.RV_TRUE

    End Function

    Private Sub lSelectAll(ByRef oText As System.Windows.Forms.TextBox)

        oText.SelectionStart = 0
        oText.SelectionLength = Len(oText.Text)

    End Sub

End Class
