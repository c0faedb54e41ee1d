Option Strict Off
Option Explicit On

Imports Lassalle.Flow

Partial Friend Class CV_ProcessGraph
    Inherits CV_AbstractView


    '-----------------------------------------------------------------------------------------
    ' Konstante für Sicht
    '-----------------------------------------------------------------------------------------

    Private Const E_VIEW As enumView = enumView.V_VRG

    ''' <summary>
    ''' Created on first access and again after the user closes the window, so callers can use oForm
    ''' at any time without checking for a disposed form.
    ''' </summary>
    Public ReadOnly Property oForm() As frmProcessGraph
        Get
            ' A Static local in an instance member keeps its value between calls, once for each
            ' CV_ProcessGraph instance.
            Static internForm As frmProcessGraph

            '-----------------------------------------------------------------------------------------
            ' überprüft, ob die Instanz gültig ist. Wenn nicht, dann wird die Instanz neu erzeugt
            '-----------------------------------------------------------------------------------------
            If (internForm Is Nothing) OrElse internForm.IsDisposed Then
                internForm = New frmProcessGraph()
                ' Only a newly created form is centred, so a window the user has moved keeps its
                ' place on later calls.
                oCApp.gCenterForm(internForm)
            End If

            oForm = internForm
        End Get
    End Property

    ' ''' <summary>
    '''Busy-Flag
    ''' </summary>
    ''' <remarks></remarks>

    Private m_bLoading As Boolean

    ' ''' <summary>
    ''' Grid des Vorranggraphen 
    ''' </summary>
    ''' <remarks></remarks> 
    Private pRaster As typeLPoint

    ' ''' <summary>
    ''' Offset 
    ''' </summary>
    ''' <remarks></remarks> 

    Private pOffset As typeLPoint


    ''' <summary>
    ''' Set by Init. Node creation and lInitPVPosition pass these values through TwipsToPixels, so
    ''' they count as twips there. The width alone also drives pRaster and pOffset.
    ''' </summary>
    Private VRG_KNOTEN_HOEHE As Single

    Private VRG_KNOTEN_BREITE As Single


    'Bemerkung zum Design der Flowchart
    'Das Interface für einen Knoten sieht immer so aus:
    '
    'Ebene der Sicht (1 pro Sicht)                            :  enumView (z.B. V_VRG)
    'Verbindung zu dem Datenobjekt (n pro Sicht)              :  enumView + OID


    'KNOTEN_TEXTFORMAT
    Private m_bShowProcessNumber As Boolean
    ''' <summary>
    ''' Set by Init. They are passed to ProcessFormat_NET on every build and every reformat, so
    ''' changing them takes effect only after the next build or SwitchProcessHeightDisplay.
    ''' </summary>
    Private m_bShowProcessName As Boolean


    '**Methode*****************************************************************
    '* Formname :     Anzeigen
    '* Funktion :     zeigt die Form an
    '			voher notwendige Funktionen ausführen
    '**************************************************************************
    Public Sub Show(Optional ByVal strstate As String = "", Optional ByVal strtop As String = "", Optional ByVal strleft As String = "", Optional ByVal strheight As String = "", Optional ByVal strwidth As String = "")
        Dim bFirst As Boolean


        ' Read before oForm.Show(), so it is True only when the window was hidden or has just been
        ' recreated.
        bFirst = Not (oForm.Visible)

        If bFirst Then
            m_bLoading = True
        End If

        ' All four values must be given, or the window keeps its current bounds. With Option
        ' Strict Off the strings are converted implicitly, so a non-numeric value throws
        ' InvalidCastException.
        If strtop <> "" And strleft <> "" And strheight <> "" And strwidth <> "" Then
            ' The window is set to Normal first, so the given bounds apply to a restored window
            ' rather than a maximized or minimized one.
            oForm.WindowState = System.Windows.Forms.FormWindowState.Normal
            oForm.Top = strtop
            oForm.Left = strleft
            oForm.Height = strheight
            oForm.Width = strwidth
        End If

        oForm.Show()

        ' This must follow Show. Clear does nothing while the form is hidden, so building before
        ' Show would leave old nodes next to the new ones.
        UpdateView(Nothing)

        'Erzwingen des Redraws -> ficht ziemlich rum mit Invalidate
        oForm.AddFlowVRG.Visible = True

        ' This is reset on every call, including calls where the window was already visible.
        m_bLoading = False
    End Sub

    ' ''' <summary>
    ''' die unterstützte Sicht
    ''' </summary>
    ''' <remarks>
    ''' wird gebraucht, um im Settings-Fenster die Checkbox richtig belegen zu können
    ''' </remarks>
    Public Overrides ReadOnly Property eView() As enumView
        Get
            eView = enumView.V_VRG
        End Get
    End Property

    ' ''' <summary>
    ''' gibt zurück, ob diese Sicht geöffnet ist
    ''' </summary>
    ''' <value>neuer Wert</value>
    ''' <returns>aktueller Wert</returns>
    ''' <remarks></remarks>
    Friend Property Visible() As Boolean
        Get
            Visible = oForm.Visible
        End Get
        Set(ByVal Value As Boolean)
            oForm.Visible = Value
            ' Clear exits at once when the form is not visible.
            If Not Value Then Clear()
        End Set
    End Property


    ' ''' <summary>
    ''' erzeugt den Verbundvorranggraphen aller Produktvarianten
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub lCreateProcessGraph()

        Dim nodeProcess As Node
        Dim nodeModel As Node
        Dim iMaxY As Double
        Dim dOffset As Double

        dOffset = 0
        iMaxY = -1

        ' Clear and lInitPVPosition run for every mode. Frame sizes are therefore computed for all
        ' variants, even when only the active one is drawn.
        Clear()
        lInitPVPosition()

        'Auf Multiproduktvarianten
        Select Case oCV_Balancing.eViewModeMult

            ' Variants are stacked vertically. dOffset, in twips, is added to every Y of the
            ' current variant and grows after each one.
            Case enumViewMultMode.VMM_SHOWALLMODE
                '-----------------------------------------------------------------
                'allen Produktvarianten einen Graph erzeugen
                '-----------------------------------------------------------------

                For Each oProductVariant As CD_ProductVariant In oCDAta.colProductVariant

                    'Graph von allen echten Prozessen erzeugen - unabhängig von den relations
                    For Each oProcess As CD_Process In oProductVariant.collProcessGraph
                        With oProcess
                            ' Standard processes get no node. They are skipped again in every link
                            ' pass, so they never appear in the graph.
                            If .bIsStandardProcess = False Then  'nur auf normale Prozesse
                                lCreateProcessNode(nodeProcess, oProcess, dOffset)

                                'MaxY bestimmen
                                If .pProcessGraphPosition.Y + 600 > iMaxY Then
                                    ' The stored maximum includes a 600-twip margin below the
                                    ' lowest process, and later processes are compared against
                                    ' that stored value.
                                    iMaxY = .pProcessGraphPosition.Y + 600
                                End If
                            End If
                        End With
                    Next

                    lCreateProductVariantNode(nodeModel, oProductVariant, dOffset)
                    ' Example: iMaxY 3000 moves the next variant down by 3000 + 1000 = 4000 twips.
                    ' A variant with no normal process leaves iMaxY at -1, which still adds 999.
                    dOffset = dOffset + iMaxY + 1000
                    ' Without this reset, the height of one variant would carry over into the
                    ' spacing of the next.
                    iMaxY = -1

                Next

                'Relation zwischen allen Prozessen innerhalb einer Proudktvariante erzeugen
                For Each oProductVariant As CD_ProductVariant In oCDAta.colProductVariant

                    For Each oProcess As CD_Process In oProductVariant.collProcessGraph
                        With oProcess
                            If .bIsStandardProcess = False Then  'nicht auf std-Prozesse
                                For Each oProcessRelation As CDR_Process In .collProcessRelations
                                    ' Links are drawn only after the nodes of every variant exist.
                                    ' Only the process that is the relation's oOut draws the link,
                                    ' so a relation listed at both of its processes gives one
                                    ' link. This pass takes every relation type except
                                    ' REL_SameProcessInVariant and REL_IsAlternative.
                                    If oProcessRelation.oOut.sOID = .sOID And oProcessRelation.eRelationType <> enumRelation.REL_SameProcessInVariant And oProcessRelation.eRelationType <> enumRelation.REL_IsAlternative Then
                                        oCAddFlowView.CreateRelationLink_NET(oProcessRelation, Me)
                                    End If
                                Next
                            End If
                        End With
                    Next
                Next


                'Relation zwischen allen Prozessen innerhalb einer Produktvarianten erzeugen
                For Each oProductVariant As CD_ProductVariant In oCDAta.colProductVariant

                    For Each oProcess As CD_Process In oProductVariant.collProcessGraph
                        With oProcess
                            If .bIsStandardProcess = False Then  'nicht auf std-Prozesse
                                For Each oProcessRelation As CDR_Process In .collProcessRelations
                                    If oProcessRelation.oOut.sOID = .sOID And _
                                       oProcessRelation.eRelationType = enumRelation.REL_SameProcessInVariant Then
                                        ' REL_SameProcessInVariant links get their own pass, after
                                        ' all other relation links have been drawn.
                                        oCAddFlowView.CreateRelationLink_NET(oProcessRelation, Me)
                                    End If
                                Next
                            End If
                        End With
                    Next
                Next


                'Alternativ beziehungen auch einzeichnen
                'hier mit allen produktvarianten
                If oFeature.IsFeatureSet(enumFeature.F_ALTER_OPTION_PROC) Then
                    For Each oProductVariant As CD_ProductVariant In oCDAta.colProductVariant

                        For Each oProcess As CD_Process In oProductVariant.collProcessGraph
                            With oProcess
                                If .bIsStandardProcess = False Then  'nicht auf std-Prozesse
                                    For Each oProcessRelation As CDR_Process In .collProcessRelations
                                        If oProcessRelation.oOut.sOID = .sOID And _
                                           oProcessRelation.eRelationType = enumRelation.REL_IsAlternative Then
                                            oCAddFlowView.CreateRelationLink_NET(oProcessRelation, Me)
                                        End If
                                    Next
                                End If
                            End With
                        Next
                    Next
                End If

            Case enumViewMultMode.VMM_SHOWACTIVEMODE

                ' Only the active model is drawn, without an offset, so its processes keep their
                ' stored Y.
                For Each oProcess As CD_Process In oCDAta.GetActiveModel.collProcessGraph
                    With oProcess
                        If .bIsStandardProcess = False Then  'nur auf normale Prozesse
                            lCreateProcessNode(nodeProcess, oProcess)
                        End If
                    End With
                Next

                lCreateProductVariantNode(nodeModel, oCDAta.GetActiveModel)

                For Each oProcess As CD_Process In oCDAta.GetActiveModel.collProcessGraph
                    With oProcess
                        If .bIsStandardProcess = False Then  'nicht auf std-Prozesse
                            For Each oProcessRelation As CDR_Process In .collProcessRelations
                                ' In this mode every type except REL_SameProcessInVariant is
                                ' drawn, whatever F_ALTER_OPTION_PROC is set to.
                                If oProcessRelation.eRelationType <> enumRelation.REL_SameProcessInVariant Then
                                    If oProcessRelation.oOut.sOID = .sOID Then
                                        oCAddFlowView.CreateRelationLink_NET(oProcessRelation, Me)
                                    End If
                                End If
                            Next
                        End If
                    End With
                Next

        End Select

    End Sub

    ' ''' <summary>
    ''' Erzeugt einen Process-Node und trägt das Node im Dictionary ein
    ''' </summary>
    ''' <param name="oNode">erzeugter Prozess-Node</param>
    ''' <param name="oProcess">Process</param>
    ''' <returns>true, wenn erfolgreich</returns>
    ''' <remarks></remarks>
    Private Function lCreateProcessNode(ByRef oNode As Node, _
                                        ByRef oProcess As CD_Process, _
                                        Optional ByRef dOffset As Double = 0) As Boolean
        '----------------------------------------------------------------------
        'Bemerkung:
        'Es wird ein VRG-Prozessknoten mit allen nötigen Informationen erzeugt
        'Diese Knoten enthalten CV_ScreenObject
        '----------------------------------------------------------------------

        Dim oScreenObject As CV_ScreenObject

        With oProcess

            Dim dLeft As Double = Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsToPixelsX(.pProcessGraphPosition.X)
            ' dOffset is in twips and is added before the conversion to pixels.
            Dim dTop As Double = Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsToPixelsY((.pProcessGraphPosition.Y) + dOffset)

            oNode = oForm.AddFlowVRG.Nodes.Add(dLeft, dTop, Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsToPixelsX(VRG_KNOTEN_BREITE), Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsToPixelsY(VRG_KNOTEN_HOEHE))

            oScreenObject = New CV_ScreenObject

            'Daten holen
            oScreenObject.SetData_NET(oNode, -1, .sOID, oProcess, enumView.V_VRG, enumHint.H_NOTHING)

            'CV_ScreenObject dem Dictionary hinzufügen
            m_dictScreenObjects.Add(oScreenObject)

            'Prozess auf VRG formatieren
            oCAddFlowView.ProcessFormat_NET(oNode, oProcess, enumView.V_VRG, m_bShowProcessNumber, m_bShowProcessName)

            'Settings für diesen Node modifizieren - Standardschrift nach Vorgabe !
            oNode.Font = New System.Drawing.Font(C_Font.ArialNarrow, 12, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)

            oNode.ZOrder = 0

        End With

        'Alles OK

        lCreateProcessNode = True

    End Function

    ' ''' <summary>
    ''' Ermitteln des Node-Textes in Abhaengigkeit von den Checkboxen
    ''' </summary>
    ''' <param name="bNumber">true, wenn Prozessnummer gezeigt werden soll</param>
    ''' <param name="bName">true, wenn Prozessname gezeigt werden soll</param>
    ''' <remarks></remarks>
    Public Sub GetNodeText(ByRef bNumber As Boolean, ByRef bName As Boolean)
        bNumber = m_bShowProcessNumber
        bName = m_bShowProcessName
    End Sub

    ' ''' <summary>
    ''' Abfrage der Nodegrösse
    ''' </summary>
    ''' <param name="dWidth">Nodebreite in Pixel</param>
    ''' <param name="dHeigth">Nodehöhe in Pixel</param>
    ''' <remarks></remarks>
    Public Sub GetNodeSize(ByRef dWidth As Double, ByRef dHeigth As Double)
        dWidth = VRG_KNOTEN_BREITE
        dHeigth = VRG_KNOTEN_HOEHE
    End Sub

    ' ''' <summary>
    ''' gibt den Offset des VRGs (typeLPoint) zurück
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function GetOffset() As typeLPoint
        Return pOffset
    End Function

    ' ''' <summary>
    ''' gibt das Raster des VRGs (typeLPoint) zurück
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function GetRaster() As typeLPoint
        Return pRaster
    End Function

    ' ''' <summary>
    ''' initialisiert alle Member der Klasse Klasse neu,
    ''' so dass das Rendern eines neuen Vorranggraphinhaltes möglich wird
    ''' </summary>
    ''' <param name="lKnotenHoehe"></param>
    ''' <param name="KnotenBreite"></param>
    ''' <param name="bShowProcessNumber"></param>
    ''' <param name="bShowProcessName"></param>
    ''' <remarks></remarks>
    Public Sub Init(ByVal lKnotenHoehe As Integer, ByVal KnotenBreite As Integer, _
                    ByVal bShowProcessNumber As Boolean, ByVal bShowProcessName As Boolean)

        VRG_KNOTEN_HOEHE = lKnotenHoehe
        VRG_KNOTEN_BREITE = KnotenBreite

        'hängt also effektiv nur von der Knotenbreite ab
        pRaster.X = CInt(VRG_KNOTEN_BREITE * 2)

        'für die Y-Richtung ist also noch estwas Luft oberhalb und unterhalb des Flows (kein Zeichenfehler)
        pRaster.Y = CInt(VRG_KNOTEN_BREITE * 1.5)

        'Der "Ursprung" (links-oben)  hat also noch einen festen Abstand zum linken und oberen Bildrand, 
        'damit nicht alles so zusammengequetscht aussieht

        pOffset.X = CInt(VRG_KNOTEN_BREITE * 0.5)
        pOffset.Y = CInt(VRG_KNOTEN_BREITE * 0.5)

        m_bShowProcessNumber = bShowProcessNumber
        m_bShowProcessName = bShowProcessName

    End Sub

    '**Methode*****************************************************************
    '* Funktion :     Evtl. lokale Daten updaten 
    '**************************************************************************
    Public Sub UpdateView(ByRef dictChanges As CV_DataObjectDict)


        ' The title is refreshed on every call, even when the graph is not rebuilt.
        oForm.Text = gFPrint(modS_Language.TT("Precedence Graph [%1]"), Trim(oCDAta.oCSettings.oProject.sProcName))

        ' Nothing or an empty dictionary rebuilds everything. Otherwise the graph is rebuilt once,
        ' and only if at least one changed object is a CD_Data or a CD_Process. Any other change
        ' only refreshes the title.
        If IsSomething(dictChanges) Then
            'Nur bestimmte Knoten updaten

            If dictChanges.Count = 0 Then
                lCreateProcessGraph()
            Else
                For Each oElement As CV_DataObjectDict.C_Element In dictChanges
                    If TypeOf oElement.DataObject Is CD_Data Then
                        lCreateProcessGraph()
                        Exit For
                    ElseIf TypeOf oElement.DataObject Is CD_Process Then
                        lCreateProcessGraph()
                        Exit For
                    End If
                Next
            End If
        Else
            'Alles updaten
            lCreateProcessGraph()
        End If
    End Sub


    ' ''' <summary>
    ''' Löscht den Vorranggraphen, ohne Formzustand zu ändern. (außer Screenobjekt Dictionary)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Clear()

        Dim oScreenObject As CV_ScreenObject

        ' While the form is hidden, nodes and screen objects are left as they are.
        If oForm.Visible = False Then
            Exit Sub
        End If

        'ganze Flow löschen
        m_dictScreenObjects.Clear()
        oForm.AddFlowVRG.Nodes.Clear()

    End Sub

    Public Function SetSelectedNode(ByRef oScreenObject As CV_ScreenObject) As Node

        '------------------------------------------------------------------------
        'Bemerkung:
        'Markiert den Knoten auf den das ScreenObjekt zeigt als markiert
        '------------------------------------------------------------------------

        Dim oKnoten As Node = Nothing
        Dim oScreenObjectLocal As CV_ScreenObject


        If oForm.Visible = False Then Exit Function

        ' Only requests from other views are handled. A screen object that already belongs to
        ' V_VRG returns Nothing.
        If Not oScreenObject.eView = enumView.V_VRG Then

            ' The lookup uses the key from lCreateProcessNode, so it finds both process and
            ' variant nodes by their sOID.
            oScreenObjectLocal = m_dictScreenObjects.ItemByKey(CV_ScreenObject.buildKey(oScreenObject.sOID, enumView.V_VRG, enumHint.H_NOTHING))

            If IsSomething(oScreenObjectLocal) Then


                oForm.AddFlowVRG.SelectedItem = oScreenObjectLocal.oNode_NET

                ' The selection is read back from the control, so the node that is scrolled to and
                ' returned is the one the control actually selected.
                oKnoten = oForm.AddFlowVRG.SelectedItem


                ScrollNode(oKnoten)

            End If

        End If

        Return oKnoten

    End Function

    '**Function****************************************************************
    '* Formname :       SetScroll
    '* Aufgabe :        Setzt den scrollen und zoomen in der flow
    '* Parameter:       dXScroll    :Wert der in X-Richtung gescrollt werden soll
    '* 							     wenn gleich 0, dann keine Scrollung sondern Zoom
    '*                               wenn gleich -10000, dann keine Veränderung
    '                  dYSCroll    :Wert der in Y-Richtung gescrollt werden soll
    '* 							     wenn gleich 0, dann keine Scrollung sondern Zoom
    '*                               wenn gleich -10000, dann keine Veränderung
    '*                  dZoom :     Vergrösserungsfaktor
    '* 
    '**************************************************************************
    Public Sub SetScrollZoom(ByVal dXScroll As Double, ByVal dYScroll As Double, ByVal dZoom As Double)
        ' das Problem ist, das nicht klar ist, was die erwartetem Werte zum scrollen sind
        ' eventuell Abhängigkeit von Zoomfaktor

        If dXScroll <> -10000 Then
            oForm.AddFlowVRG.Zoom.X = CSng(dXScroll)
        End If

        If dYScroll <> -10000 Then
            oForm.AddFlowVRG.Zoom.Y = CSng(dYScroll)
        End If

        ' Both axes end at dZoom, and ZoomFaktor on the form is kept equal to the zoom just
        ' applied.
        oForm.AddFlowVRG.Zoom.X = CSng(dZoom)
        oForm.AddFlowVRG.Zoom.Y = CSng(dZoom)
        oForm.ZoomFaktor = oForm.AddFlowVRG.Zoom.X

        oForm.AddFlowVRG.Refresh()

    End Sub

    Public Sub ScrollNode(ByRef oKnoten As Node)
        '-------------------------
        'Scrollen auf Knoten
        '-------------------------

        'Muss auch mit Zoomen funktionieren

        Dim sSubName As String = "modMain.ScrollNode"

        Dim fXNeu, fYNeu, fZoomNeu As Single
        Dim p As System.Drawing.Point

        If oForm.Visible = False Then Exit Sub

        If IsSomething(oKnoten) Then
            fXNeu = oForm.AddFlowVRG.ScrollPosition.X
            fYNeu = oForm.AddFlowVRG.ScrollPosition.Y

            fZoomNeu = oForm.AddFlowVRG.Zoom.Y


            'Scroll so, dass der gesuchte Knoten oben und mittig
            'im dargestellten Ausschnitt ist.
            fXNeu = CSng(oKnoten.Location.X - (oForm.AddFlowVRG.Width - oKnoten.Size.Width) / 2)
            ' This happens only when the control is narrower than the node, and then the view
            ' scrolls to the left edge.
            If fXNeu > oKnoten.Location.X Then
                fXNeu = 0
            End If

            'Knoten ist unterhalb des Bildschirms
            If fZoomNeu * (CSng(oKnoten.Location.Y) + CSng(oKnoten.Size.Height)) > _
                           (oForm.AddFlowVRG.Height - 90) + oForm.AddFlowVRG.ScrollPosition.Y Then

                fYNeu = CSng(fZoomNeu * oKnoten.Location.Y) - _
                           ((oForm.AddFlowVRG.Height - 70) + CSng(oKnoten.Rect.Height))

            ElseIf oKnoten.Location.Y < oForm.AddFlowVRG.ScrollPosition.Y Then
                'Knoten ist oberhalb des Bildschirms
                fYNeu = CSng(oKnoten.Location.Y)

                If fYNeu > oKnoten.Location.Y Then
                    fYNeu = 0
                End If
            End If

            p = New System.Drawing.Point(CInt(fXNeu), CInt(fYNeu))
            oForm.AddFlowVRG.ScrollPosition = p

            'Scroll so, dass der gesuchte Knoten links im dargestellten
            'Ausschnitt ist, wenn nicht bereits im dargestellten Ausschnitt

            If Not oKnoten.IsInView Then
                If fZoomNeu <= 1 Then
                    fXNeu = CSng(fZoomNeu * Math.Abs(oKnoten.Location.X - oKnoten.Size.Width / 2) - _
                           (oForm.AddFlowVRG.Width - oKnoten.Size.Width) / 2 * fZoomNeu)
                Else
                    fXNeu = CSng(fZoomNeu * Math.Abs(oKnoten.Location.X - oKnoten.Size.Width / 2) - _
                           (oForm.AddFlowVRG.Width - oKnoten.Size.Width) / 2 / fZoomNeu)
                End If

                If oForm.AddFlowVRG.ScrollPosition.Y >= oKnoten.Location.Y Then
                    fYNeu = CSng(fZoomNeu * Math.Abs(oKnoten.Location.Y - oKnoten.Size.Height / 2))
                ElseIf oForm.AddFlowVRG.ScrollPosition.Y < oKnoten.Location.Y Then
                    fYNeu = CSng(fZoomNeu * Math.Abs(oKnoten.Location.Y + oKnoten.Size.Height / 2))
                End If


                p.X = CInt(fXNeu)
                p.Y = CInt(fYNeu)
                oForm.AddFlowVRG.ScrollPosition = p
            End If
        End If

        ' A hidden form exits before this point. A visible one is refreshed even when oKnoten is
        ' Nothing.
        oForm.AddFlowVRG.Refresh()
    End Sub

    '**Methode*****************************************************************
    '* Funktion :     Initialisiere Klasse
    '**************************************************************************
    Public Sub New()

        ' Only the form name is registered here. The form itself is created on the first access to
        ' oForm.
        formCollection.Add("frmProcessGraph")

    End Sub

    Public Sub SwitchProcessHeightDisplay()

        ' Zum Umschalten, ob Prozesshöhe oder Gesamthöhe eines Tages angezeigt wird
        Dim oNode As Node
        Dim oProcess As CD_Process
        Dim oScreenObject As CV_ScreenObject


        ' Existing nodes are reformatted in place, without rebuilding the graph. Only processes
        ' with a workplace and a registered screen object are touched.
        If Visible Then

            'Auf Multiproduktvarianten
            If oCV_Balancing.eViewModeMult = enumViewMultMode.VMM_SHOWALLMODE Then
                '-----------------------------------------------------------------
                'allen Produktvarianten einen Graph erzeugen
                '-----------------------------------------------------------------
                For Each oProductVariant As CD_ProductVariant In oCDAta.colProductVariant
                    For Each oProcess In oProductVariant.collProcessGraph
                        With oProcess

                            If IsSomething(.oWorkplace) Then
                                oScreenObject = m_dictScreenObjects.ItemByOID(oProcess.sOID)

                                If IsSomething(oScreenObject) Then
                                    oNode = oScreenObject.oNode_NET

                                    oCAddFlowView.ProcessFormat_NET(oNode, oProcess, enumView.V_VRG, m_bShowProcessNumber, m_bShowProcessName)
                                End If
                            End If
                        End With
                    Next
                Next
            Else
                For Each oProcess In oCDAta.GetActiveModel.collProcessGraph
                    With oProcess

                        If IsSomething(.oWorkplace) Then
                            oScreenObject = m_dictScreenObjects.ItemByOID(oProcess.sOID)

                            If IsSomething(oScreenObject) Then
                                oNode = oScreenObject.oNode_NET
                                oCAddFlowView.ProcessFormat_NET(oNode, oProcess, enumView.V_VRG, m_bShowProcessNumber, m_bShowProcessName)
                            End If
                        End If
                    End With
                Next
            End If
        End If

    End Sub

    ' ''' <summary>
    ''' Erzeugt einen ProductVariant-Node und trägt das Node im Dictionary ein
    ''' </summary>
    ''' <param name="oNode">erzeugter Prozess-Node</param>
    ''' <param name="oProductVariant">Produktvariante</param>
    ''' <returns>true, wenn erfolgreich</returns>
    ''' <remarks></remarks>
    Private Function lCreateProductVariantNode(ByRef oNode As Node, _
                                               ByRef oProductVariant As CD_ProductVariant, _
                                               Optional ByRef dOffset As Double = 0) As Boolean
        '----------------------------------------------------------------------
        'Bemerkung:
        'Es wird ein VRG-Model-Knoten mit allen nötigen Informationen erzeugt
        'Diese Knoten enthalten CV_ScreenObject
        '----------------------------------------------------------------------

        Dim oScreenObject As CV_ScreenObject

        ' Heigth holds the horizontal extent and Length the vertical one, both already in pixels
        ' from lInitPVPosition. Each gets a 50-pixel margin.
        oNode = oForm.AddFlowVRG.Nodes.Add(Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsToPixelsX(oProductVariant.pProcessGraphPosition.X), _
                                             Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsToPixelsY(oProductVariant.pProcessGraphPosition.Y + dOffset), _
                                             CInt(oProductVariant.pProcessGraphPosition.Heigth) + 50, _
                                             CInt(oProductVariant.pProcessGraphPosition.Length) + 50)

        oScreenObject = New CV_ScreenObject

        'Daten holen
        oScreenObject.SetData_NET(oNode, -1, oProductVariant.sOID, oProductVariant, enumView.V_VRG, enumHint.H_NOTHING)

        'CV_ScreenObject dem Dictionary hinzufügen
        m_dictScreenObjects.Add(oScreenObject)

        'Produktvariante auf VRG formatieren
        oCAddFlowView.ProductVariantFormat_NET(oNode, oProductVariant)

        lCreateProductVariantNode = True

    End Function



    Public Sub lInitPVPosition()

        ' maxL spans all variants, so every frame has the same width. maxh is taken per variant.
        Dim maxh As Double
        Dim maxL As Double

        Dim oProc As CD_Process

        'Auf Multiproduktvarianten

        maxh = -1
        maxL = -1
        For Each oProductVariant As CD_ProductVariant In oCDAta.colProductVariant

            For Each oProc In oProductVariant.collProcessGraph
                With oProc
                    If .bIsStandardProcess = False Then
                        If .pProcessGraphPosition.X > maxL Then
                            maxL = .pProcessGraphPosition.X
                        End If
                    End If
                End With
            Next
        Next
        For Each oProductVariant As CD_ProductVariant In oCDAta.colProductVariant

            With oProductVariant

                ' Each frame is anchored at the origin, and each variant is moved down only
                ' through dOffset.
                .pProcessGraphPosition.Y = 0
                .pProcessGraphPosition.X = 0

                For Each oProc In oProductVariant.collProcessGraph
                    With oProc
                        If .bIsStandardProcess = False Then
                            If .pProcessGraphPosition.Y > maxh Then
                                maxh = .pProcessGraphPosition.Y
                            End If
                        End If
                    End With
                Next

                ' Example at 15 twips per pixel: lowest process at Y 6000 with node height 1500
                ' gives 7500 twips = 500 px. A variant without normal processes gets one node
                ' height minus one twip.
                .pProcessGraphPosition.Length = CInt(Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsToPixelsY(maxh + VRG_KNOTEN_HOEHE))
                .pProcessGraphPosition.Heigth = CInt(Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsToPixelsX(maxL + VRG_KNOTEN_BREITE))

                ' maxh lives outside the loop, so without this reset a later variant would inherit
                ' a taller frame.
                maxh = -1

            End With

        Next

    End Sub

End Class
