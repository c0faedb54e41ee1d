' Shows a statistics window for the balanced line and fills its labels from either one product
' variant or all models. oForm creates the form lazily and recreates it if disposed, so Visible,
' Show and UpdateView work on a live instance. Show displays the form, positions or centers it and
' then calls UpdateView; any error in that sequence is reported and the form hidden. UpdateView
' walks every station and workplace once, collecting utilisation spread, ergonomic class counts
' and station type counts, then writes them to the form.
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility

Class CV_Statistics

    Private internForm As frmStatistik
    Friend ReadOnly Property oForm() As frmStatistik
        Get
            ' A disposed form cannot be shown again, so a new one is created and owned by the main
            ' form.
            If internForm Is Nothing OrElse internForm.IsDisposed Then
                internForm = New frmStatistik
                oCApp.frmmain.AddOwnedForm(internForm)
            End If
            Return internForm
        End Get
    End Property
    Friend Property Visible() As Boolean
        Get
            Return oForm.Visible
        End Get
        Set(ByVal value As Boolean)
            oForm.Visible = value
        End Set
    End Property

    Public Sub Show(Optional ByVal strstate As String = "", Optional ByVal strtop As String = "", Optional ByVal strleft As String = "", Optional ByVal strheight As String = "", Optional ByVal strwidth As String = "")

        On Error GoTo errExit

        oForm.Show()
        Me.PositionMDIChild(strstate, strtop, strleft, strheight, strwidth)
        Me.UpdateView()

errExit:
        ' errExit is also reached on success; Err.Number is then 0 and nothing is reported.
        If Err.Number <> 0 Then
            gReportError(gFPrint("CV_Statistics::Show"), Err.Number, Err.Description, False, 16, "")
            Me.Visible = False
        End If
    End Sub
    Private Sub PositionMDIChild(ByVal strstate As String, ByVal strtop As String, ByVal strleft As String, ByVal strheight As String, ByVal strwidth As String)
        ' Bounds are set only when all four strings are given, with the window forced to Normal so
        ' they take effect; strstate is not used here. Otherwise the form is centered.
        If strtop <> "" And strleft <> "" And strheight <> "" And strwidth <> "" Then
            With oForm
                .WindowState = FormWindowState.Normal
                .Top = CInt(strtop)
                .Left = CInt(strleft)
                .Height = CInt(strheight)
                .Width = CInt(strwidth)
            End With
        Else
            oCApp.gCenterForm(oForm)
        End If

    End Sub
    Public Sub UpdateView()
        On Error GoTo errExit

        Dim oCD_ProductVariant As CD_ProductVariant
        Dim MaxAuslastung As Double
        Dim MinAuslastung As Double
        Dim dAvgAuslastung As Double
        Dim AuslastungsGrad As Double
        Dim dAuslSum As Double
        Dim dAuslastung As Double
        Dim dStdAbw As Double
        Dim sProcPlan As String
        Dim sProcGraph As String
        Dim iAP As Short
        Dim iErgoA As Short
        Dim iErgoB As Short
        Dim iErgoC As Short
        Dim iStationsTypMa As Short
        Dim iStationsTypAu As Short

        Dim oCSt As CD_Station
        Dim oCStPrev As CD_Station
        Dim oCWP As CD_Workplace
        Dim oCWPOld As CD_Workplace
        Dim bKeepResource As Boolean

        oCD_ProductVariant = Nothing
        dAvgAuslastung = 0
        iAP = 0

        ' An empty strPVKey means all models. A key that matches no variant leaves the net time,
        ' the worker count and AuslastungsGrad at 0.
        If Me.oForm.strPVKey <> "" Then
            oCD_ProductVariant = oCDAta.colProductVariant.Item(Me.oForm.strPVKey)
            If IsSomething(oCD_ProductVariant) Then
                dAvgAuslastung = oCD_ProductVariant.GetTotalNetTime(enumTimeSumType.TST_WEIGHTED, False)
                AuslastungsGrad = oCD_ProductVariant.GetEfficiency(enumTimeSumType.TST_WEIGHTED, False, False)
                iAP = CShort(oCD_ProductVariant.GetWorkerNumber(False))
            End If
        Else
            dAvgAuslastung = oCDAta.GetTotalNetTimeForAllModel(enumTimeSumType.TST_WEIGHTED, False)
            AuslastungsGrad = oCDAta.GetEfficiency(enumTimeSumType.TST_WEIGHTED, False)
            iAP = CShort(oCDAta.GetTotalWorkerNumber)
        End If

        ' Min starts at Double.MaxValue so the first utilisation always replaces it; Max starts at
        ' 0.
        MinAuslastung = Double.MaxValue
        MaxAuslastung = 0
        dAuslSum = 0
        iErgoA = 0
        iErgoB = 0
        iErgoC = 0
        iStationsTypAu = 0
        iStationsTypMa = 0

        'Min- und Max-Auslasung in derLinie
        For Each oCSt In oCDAta.oLine.collStations
            For Each oCWP In oCSt.collWorkPlace
                ' Only workplaces of manual stations that have a process count toward utilisation
                ' and ergonomics.
                If oCWP.oStation.Processtype = enumStationType.ST_MANU And oCWP.HasProcess(True, "") Then
                    ' for product variant
                    If IsSomething(oCD_ProductVariant) Then
                        dAuslastung = oCWP.GetUtilisation(oCD_ProductVariant, enumTimeSumType.TST_WEIGHTED, False)
                    Else
                        dAuslastung = oCWP.GetTotalUtilization(enumTimeSumType.TST_WEIGHTED, False)  'för alla modeller!!
                    End If

                    If dAuslastung < MinAuslastung Then MinAuslastung = dAuslastung
                    If dAuslastung > MaxAuslastung Then MaxAuslastung = dAuslastung
                    ' Squared deviation from the overall efficiency, not from the mean
                    ' utilisation; e.g. utilisations 0.9 and 0.7 with efficiency 0.8 add 0.01
                    ' each, so dAuslSum is 0.02.
                    dAuslSum = dAuslSum + (dAuslastung - AuslastungsGrad) ^ 2

                    'Ergonomie
                    If (oCWP.GetActiveRelWPList().GetErgomicValue() / oCWP.GetGrossCapacityTime()) < 0.25 Then
                        iErgoA = CShort(iErgoA + Int(oCWP.GetGrossCapacityTime() / oCDAta.GetActiveModel.dDefaultCylceTime))
                    ElseIf (oCWP.GetActiveRelWPList().GetErgomicValue() / oCWP.GetGrossCapacityTime()) < 0.5 Then
                        iErgoB = CShort(iErgoB + Int(oCWP.GetGrossCapacityTime() / oCDAta.GetActiveModel.dDefaultCylceTime))
                    Else
                        iErgoC = CShort(iErgoC + Int(oCWP.GetGrossCapacityTime() / oCDAta.GetActiveModel.dDefaultCylceTime))
                    End If

                End If

            Next oCWP

            Select Case oCSt.Processtype
                Case enumStationType.ST_MANU
                    iStationsTypMa += 1S
                Case enumStationType.ST_AUTO
                    iStationsTypAu += 1S
                ' Stations of type ST_NOTHING are counted under a real type. If any of their
                ' workplaces is locked SS_MULTICYCLE, the station takes the type of the nearest
                ' earlier station that is not ST_NOTHING; otherwise it counts as manual.
                Case enumStationType.ST_NOTHING
                    ' Stelle Überlappungsstation auf das richter um
                    bKeepResource = False
                    ' Kennzeichen für bereichübergreifende überlappung von Arbeitsplätzen

                    ' Suche nach überlappungs-Arbeitspltzen in der Station
                    For Each oCWPOld In oCSt.collWorkPlace
                        If oCWPOld.LockStatus = enumLockStatus.SS_MULTICYCLE Then
                            bKeepResource = True
                            Exit For
                        End If
                    Next oCWPOld

                    If bKeepResource Then
                        oCStPrev = oCSt.GetPreviousStation()
                        ' Suche nach erster Station vor Station mit Überlappung
                        While oCStPrev.Processtype = enumStationType.ST_NOTHING

                            oCStPrev = oCStPrev.GetPreviousStation
                        End While
                        If oCStPrev.Processtype = enumStationType.ST_MANU Then
                            iStationsTypMa = iStationsTypMa + 1
                        Else
                            iStationsTypAu = iStationsTypAu + 1
                        End If

                    Else
                        ' für alle ohne Überlappung
                        iStationsTypMa = iStationsTypMa + 1
                    End If

            End Select
        Next oCSt
        ' With no counted workplace the minimum is shown as 1 (100.00%) and the maximum as 0.
        If MinAuslastung = Double.MaxValue Then MinAuslastung = 1

        ' Standardabweichung
        If iAP > 0 Then
            ' Divides by the worker count, not by the number of workplaces summed; continuing the
            ' example with iAP 2, Sqrt(0.02 / 2) = 0.1, shown as 10.00%.
            dStdAbw = Math.Sqrt(dAuslSum / iAP)
        Else
            dStdAbw = 0
        End If

        ' Produktvarainte für Text
        If Me.oForm.strPVKey <> "" Then
            oCD_ProductVariant = oCDAta.colProductVariant.Item(Me.oForm.strPVKey)
            sProcGraph = oCD_ProductVariant.sName
            sProcPlan = oCD_ProductVariant.sProcGraphName
        Else
            ' IIf evaluates both arms, so the first variant is read even when more than one exists
            ' and the text becomes the translated Total; with no variant at all this raises an
            ' error handled at errExit.
            sProcGraph = IIf(oCDAta.colProductVariant.Count > 1, TT("Total"), oCDAta.colProductVariant.Item(1).sName)
            sProcPlan = IIf(oCDAta.colProductVariant.Count > 1, TT("Total"), oCDAta.colProductVariant.Item(1).sProcGraphName)
        End If


        ' Ausgabe

        With Me.oForm

            .lblPlanung.Text = oCDAta.oCSettings.oProject.sName
            .lblALB.Text = oCDAta.oCSettings.oBalancing.sName

            .lblTakt.Text = VB6.Format(oCDAta.GetActiveModel.dDefaultCylceTime(), "0.000")
            ' lblProcPlan receives the variant name and lblProcGraph its process-graph name.
            .lblProcPlan.Text = sProcGraph
            .lblProcGraph.Text = sProcPlan

            .lblStationen.Text = oCDAta.oLine.collStations.Count
            ' Str$ prefixes non-negative numbers with a space.
            .lblMan.Text = Str$(iStationsTypMa) ' Manuel Stations
            .lblAuto.Text = Str$(iStationsTypAu) ' Auto Stations

            .lblAP.Text = Str$(iAP)
            ' The 0.00% format multiplies by 100, so 0.8 appears as 80.00%.
            .lblAusl.Text = VB6.Format(AuslastungsGrad, "0.00%")
            .lblAuslMax.Text = VB6.Format(MaxAuslastung, "0.00%")
            .lblAuslMin.Text = VB6.Format(MinAuslastung, "0.00%")
            .lblAuslSigma.Text = VB6.Format(dStdAbw, "0.00%")

            .lblErgoA.Text = Str$(iErgoA)
            .lblErgoB.Text = Str$(iErgoB)
            .lblErgoC.Text = Str$(iErgoC)
        End With

errExit:
        If Err.Number <> 0 Then
            gReportError("::UpdateView", Err.Number, Err.Description, False, 16, "")
        End If
    End Sub

    Public Sub New()
        ' Adds the form name to formCollection when the view object is constructed.
        formCollection.Add("frmStatistik")
    End Sub
End Class
