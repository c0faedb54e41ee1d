' Lets the user choose one shelf library from the templates passed in. InitDialog must run first:
' it finds the shelf-library plantype from configuration and lists only the templates that have
' children of that type. It keeps each template's OID in a Collection that runs in parallel with
' the list box. Choosing a template reloads it by OID and lists its shelf libraries, with their
' OIDs, in the second list box. OK loads the selected shelf library by OID into m_bdoShelfLib,
' which bdoShelfLib exposes, and hides the form with Tag set to OK; Cancel hides it with Tag set
' to CANCEL.
Option Strict Off
Option Explicit On

Friend Class dlgSelectShelfLibrary
	Inherits System.Windows.Forms.Form

    '--------------------------------
    ' private variables
    '--------------------------------
    ' Holds the ids of the objects in the list boxes
    Private m_collTemplateIDList As New Collection
    Private m_collShelfLibIDList As New Collection

    ' holds the selected shelfLibrary Object
    Private m_bdoTemplate As ERGOPLANDOIMPLLib.DOProjectRoot
    ''' <summary>
    ''' m_bdoShelfLib is set by InitDialog when exactly one shelf library exists, or by the OK
    ''' handler; m_bdoTemplate is set whenever a template is picked.
    ''' </summary>
    Private m_bdoShelfLib As ERGOPLANDOIMPLLib.DOProjectRoot

    '--------------------------------
    ' public properties
    '--------------------------------

    Public ReadOnly Property bdoShelfLib() As ERGOPLANDOIMPLLib.DOProjectRoot
        Get
            ' Nothing until InitDialog stores a single shelf library or OK loads the chosen one.
            bdoShelfLib = m_bdoShelfLib
        End Get
    End Property

    '--------------------------------
    ' public methods
    '--------------------------------
    Function InitDialog(ByRef bdoTemplateEnum As ERGOPLANDOIMPLLib.IEPEnumBaseDataObject) As Boolean

        ' this function fills the dialog with values
        ' and checks if there is only one shelflibrary

        Dim bdoShelfLib As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim bdoShelfLibEnum As ERGOPLANDOIMPLLib.IEPEnumBaseDataObject

        Dim bdoTemplate As ERGOPLANDOIMPLLib.DOProjectRoot

        ' bBoolFound records that an earlier template already had a shelf library, and bBoolMore
        ' becomes True once a second one turns up anywhere.
        Dim bBoolFound As Boolean
        Dim bBoolMore As Boolean
        Dim bdoShelfLibMem As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim lIndex As Integer

        Dim sName As String
        Dim sID As String
        Dim sShelfLibNodeName As String

        Dim sShelfLibAttribute As String
        Dim sShelfLib As String
        Dim sShelfLibType As String


        ' get the Plantype of the shelf library
        sShelfLibAttribute = oConfig.GetPTAtt(enumConfiguration.PT_SHELF_LIBRARY, "name")
        ' The plantype is found by comparing this configured value with the configured attribute
        ' of each plantype under the project; the matching plantype's name then serves as the
        ' child type to search templates for.
        sShelfLib = oConfig.GetPTValue(enumConfiguration.PT_SHELF_LIBRARY, "Shelf Library")

        bdoShelfLibEnum = oCDataMan.oCE5_Client.oBDO_Project.GetChildren("ergoplantype")
        bdoShelfLib = bdoShelfLibEnum.GetSingleNext()

        Do While IsSomethingBDO(bdoShelfLib)
            If bdoShelfLib.GetAttribute(sShelfLibAttribute) = sShelfLib Then
                ' we found it
                sShelfLibType = bdoShelfLib.GetAttribute("name")
                Exit Do
            End If
            bdoShelfLib = bdoShelfLibEnum.GetSingleNext()
        Loop
        ' Leaving here returns the default False and leaves the list boxes, collections and stored
        ' objects as they were.
        If bdoShelfLib Is Nothing Then
            MsgBox(tt("The plantype of the shelf library does not exist. Maybe the shelf library is configured incorrect in the balancing configuration."), MsgBoxStyle.Exclamation)
            Exit Function
        End If

        lbTemplates.Items.Clear()
        lIndex = m_collTemplateIDList.Count
        ' Removing from the last index downward keeps the 1-based indices valid while the
        ' Collection shrinks.
        Do While lIndex > 0
            m_collTemplateIDList.Remove(lIndex)
            lIndex = lIndex - 1
        Loop

        lbShelfLibs.Items.Clear()
        lIndex = m_collShelfLibIDList.Count
        Do While lIndex > 0
            m_collShelfLibIDList.Remove(lIndex)
            lIndex = lIndex - 1
        Loop

        ' Both are cleared so that a value read after this run comes only from this run.
        m_bdoTemplate = Nothing
        m_bdoShelfLib = Nothing

        bdoTemplate = bdoTemplateEnum.GetSingleNext()

        Do While IsSomethingBDO(bdoTemplate)

            ' Each template is checked only for children of the shelf-library plantype; templates
            ' without any are not listed.
            bdoShelfLibEnum = bdoTemplate.GetChildren(sShelfLibType)
            If Not bdoShelfLibEnum Is Nothing Then

                bdoShelfLib = bdoShelfLibEnum.GetSingleNext()

                ' was there an child and is it from the correct plantype?
                If IsSomethingBDO(bdoShelfLib) Then

                    ' so found ?
                    bBoolMore = bBoolFound
                    ' Example: the first template has one child, so bBoolMore stays False and
                    ' bBoolFound becomes True; the second template has one child, so bBoolMore
                    ' takes the earlier True. Two single-library templates therefore also count as
                    ' more than one.
                    bBoolFound = True

                    ' save it
                    bdoShelfLibMem = bdoShelfLib

                    ' check if there is more than one
                    bdoShelfLib = bdoShelfLibEnum.GetSingleNext()

                    If IsSomethingBDO(bdoShelfLib) Then
                        bBoolMore = True
                    End If

                    sName = bdoTemplate.GetAttribute("name")
                    sID = bdoTemplate.GetAttribute("OID")

                    ' fill it into the arrays
                    lbTemplates.Items.Add(sName)
                    ' The OID is added in the same step as the list row, so a row's index maps to
                    ' the collection index.
                    m_collTemplateIDList.Add(sID)

                End If

            End If

            bdoTemplate = bdoTemplateEnum.GetSingleNext()
        Loop

        ' True means the user has to choose. False means zero or one shelf library was found; with
        ' one, it is stored directly below, and with zero, m_bdoShelfLib stays Nothing.
        InitDialog = bBoolMore

        If Not bBoolMore Then
            m_bdoShelfLib = bdoShelfLibMem
        End If


    End Function

    '--------------------------------
    ' Events
    '--------------------------------
    Private Sub btnCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCancel.Click

        ' The form is hidden rather than closed, and Tag tells the caller which button ended it.
        Me.Tag = "CANCEL"
        Me.Hide()

    End Sub

    Private Sub btnOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnOK.Click

        Const sMETHOD As String = "btnOK_Click"

        ' is something selected
        Dim i As Integer
        Dim iItemCount As Integer
        Dim bBoolFound As Boolean
        Dim sBDOID As String

        ' if the user made a klick
        oCApp.SetHourglass(True)

        '-- get the chosen shelf library
        For i = 1 To lbShelfLibs.Items.Count

            ' GetSelected takes a 0-based row while i stays 1-based for the Collection; for
            ' example, selecting row 2 exits with i = 3, which reads collection item 3.
            If lbShelfLibs.GetSelected(i - 1) Then
                bBoolFound = True
                Exit For
            End If

        Next i

        If bBoolFound Then
            sBDOID = m_collShelfLibIDList.Item(i)
            ' The shelf library is reloaded by its OID; if loading fails, the form stays open so
            ' another choice can be made.
            m_bdoShelfLib = oCDataMan.oCE5_Client.oQueryMachine.GetObjectById(sBDOID)
            If IsSomethingBDO(m_bdoShelfLib) Then
                Me.Tag = "OK"
                Me.Hide()
            Else
                MsgBox(tt("Chosen template could not be loaded!") & vbCrLf & tt("Please try again."))
            End If
        Else
            MsgBox(tt("No shelf library selected!"), MsgBoxStyle.Exclamation)
        End If

        ' The hourglass is reset on every path through this handler.
        oCApp.SetHourglass(False)

    End Sub

    Private Sub dlgSelectShelfLibrary_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim oControl As System.Windows.Forms.Control
        oCApp.gCenterForm(Me)
        TW(Me, ToolTip1)
        Me.Icon = oCApp.frmmain.Icon

    End Sub

    Private Sub lvTemplates_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lbTemplates.SelectedIndexChanged

        Const sMETHOD As String = "lvTemplates_SelectedIndexChanged"

        ' Fills the shelf libraries of the selected template

        Dim i As Integer
        Dim iItemCount As Integer
        Dim bBoolFound As Boolean

        Dim sTemplateName As String
        Dim sTemplateID As String
        Dim bdoTemplate As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim bdoShelfLib As ERGOPLANDOIMPLLib.DOProjectRoot
        Dim bdoShelfLibEnum As ERGOPLANDOIMPLLib.IEPEnumBaseDataObject
        Dim bdoTemplateEnum As ERGOPLANDOIMPLLib.IEPEnumBaseDataObject

        Dim sShelfLibAttribute As String
        Dim sShelfLib As String
        Dim sShelfLibType As String


        ' get the Plantype of the shelf library
        sShelfLibAttribute = oConfig.GetPTAtt(enumConfiguration.PT_SHELF_LIBRARY, "name")
        ' The same plantype lookup as in InitDialog runs on every selection change, because
        ' sShelfLibType is needed as the child type below.
        sShelfLib = oConfig.GetPTValue(enumConfiguration.PT_SHELF_LIBRARY, "Shelf Library")

        bdoTemplateEnum = oCDataMan.oCE5_Client.oBDO_Project.GetChildren("ergoplantype")
        bdoTemplate = bdoTemplateEnum.GetSingleNext()

        Do While IsSomethingBDO(bdoTemplate)
            If bdoTemplate.GetAttribute(sShelfLibAttribute) = sShelfLib Then
                ' we found it
                sShelfLibType = bdoTemplate.GetAttribute("name")
                Exit Do
            End If
            bdoTemplate = bdoTemplateEnum.GetSingleNext()
        Loop
        If bdoTemplate Is Nothing Then
            MsgBox(tt("The plantype of the shelf library does not exist. Maybe the shelf library is configured incorrect in the balancing configuration."), MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' if the user made a klick
        oCApp.SetHourglass(True)

        ' delete the shelfLibs
        lbShelfLibs.Items.Clear()
        ' The shelf list is emptied first, so it stays empty when no template is selected or the
        ' template fails to load.
        i = m_collShelfLibIDList.Count
        Do While i > 0
            m_collShelfLibIDList.Remove(i)
            i = i - 1
        Loop

        '-- get the chosen templateName
        For i = 1 To lbTemplates.Items.Count
            ' The same 0-based row to 1-based collection mapping as in the OK handler applies
            ' here.
            If lbTemplates.GetSelected(i - 1) Then
                bBoolFound = True
                Exit For
            End If
        Next i

        If bBoolFound Then

            ' fill the shelflibs
            sTemplateID = m_collTemplateIDList.Item(i)
            ' The template is loaded by the OID stored for its row and kept in m_bdoTemplate.
            m_bdoTemplate = oCDataMan.oCE5_Client.oQueryMachine.GetObjectById(sTemplateID)

            ' found the BDO?
            If IsSomethingBDO(m_bdoTemplate) Then

                ' get the shelf library
                bdoShelfLibEnum = m_bdoTemplate.GetChildren(sShelfLibType)
                If Not bdoShelfLibEnum Is Nothing Then

                    bdoShelfLib = bdoShelfLibEnum.GetSingleNext()

                    Do While IsSomethingBDO(bdoShelfLib)
                        ' The template-named variables are reused here for each shelf library's
                        ' name and OID, and each pair is added together so list rows and
                        ' collection items stay aligned.
                        sTemplateName = bdoShelfLib.GetAttribute("name")
                        sTemplateID = bdoShelfLib.GetAttribute("OID")
                        lbShelfLibs.Items.Add(sTemplateName)
                        m_collShelfLibIDList.Add(sTemplateID)
                        bdoShelfLib = bdoShelfLibEnum.GetSingleNext()
                    Loop
                Else
                    ' no shelflib was found!
                End If
            Else
                MsgBox(tt("Chosen template could not be loaded!") & vbCrLf & tt("Please try again."))
            End If
        End If

        ' if the user made a klick
        oCApp.SetHourglass(False)

    End Sub
End Class
