' Translates the captions, control texts and tooltips of Windows Forms screens through TT, which
' looks each text up in a shared text collection and falls back to the original text. TW handles a
' whole form: it translates the caption, then GetControlsInFenster walks the control tree depth
' first and passes each control to translateControlTexts, which uses the control's exact runtime
' type name to decide what to translate. A single ToolTip is passed down the whole walk, and its
' texts are rewritten control by control. Menu strips are descended item by item, and context
' menus have their own entry point.
Imports System.Windows.Forms
Imports System.Windows.Forms.MenuStrip
Imports System.Windows.Forms.ToolStripMenuItem

Module modS_Language

    ''' <summary>
    ''' Each control is translated before its children, so the whole tree below frmControl is
    ''' covered, and the same ToolTip reaches every level.
    ''' </summary>
    Public Sub GetControlsInFenster(ByRef frmControl As Control, Optional ByVal frmTooltip As ToolTip = Nothing)
        Dim ctrl As Control

        translateControlTexts(frmControl, frmTooltip)

        If frmControl.Controls.Count > 0 Then
            For Each ctrl In frmControl.Controls
                GetControlsInFenster(ctrl, frmTooltip)
            Next
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' The cases compare the full runtime type name, so a control of a class derived from a listed
    ''' one matches no case and keeps its text and tooltip.
    ''' </summary>
    Public Sub translateControlTexts(ByRef oCtrl As Control, Optional ByVal frmTooltip As ToolTip = Nothing)
        Dim oCtrlType As String
        Dim iLoop As Integer
        Dim lngControls As Integer

        oCtrlType = oCtrl.GetType().ToString

        Dim oCtrlButton As Button

        Dim oCtrlLabel As Label

        Dim oMenuStrip As MenuStrip
        Dim oTextToTranslate As String

        Dim oImageToTranslate As Control

        Select Case oCtrlType
            Case "System.Windows.Forms.TextBox"
                'don't translate the texts, do only tooltips translation 
                TranslateToolTipOnControl(oCtrl, frmTooltip)

            Case "System.Windows.Forms.MenuStrip"
                oMenuStrip = oCtrl
                ' A menu strip whose own Text is "-" is left untranslated, its items included. Top-level
                ' items other than menu items (separators, text and combo boxes) are skipped.
                If oMenuStrip.Text <> "-" Then
                    For iLoop = 0 To oMenuStrip.Items.Count - 1
                        If TypeOf oMenuStrip.Items(iLoop) Is ToolStripMenuItem Then GetMenuItemsToTranslate(oMenuStrip.Items(iLoop))
                    Next iLoop
                End If

            Case "System.Windows.Forms.Button"
                oCtrlButton = oCtrl
                ' This only skips the lookup for buttons without text; TT would return an empty
                ' result for them anyway.
                If Len(oCtrlButton.Text) > 0 Then
                    oCtrlButton.Text = TT(oCtrlButton.Text)
                End If
                TranslateToolTipOnControl(oCtrl, frmTooltip)

            Case "System.Windows.Forms.Label"
                oCtrlLabel = oCtrl
                oCtrlLabel.Text = TT(oCtrlLabel.Text)

                TranslateToolTipOnControl(oCtrlLabel, frmTooltip)

            Case "System.Windows.Forms.CheckBox"
                oCtrl.Text = TT(oCtrl.Text)

                TranslateToolTipOnControl(oCtrl, frmTooltip)

            Case "System.Windows.Forms.ComboBox"
                oCtrl.Text = TT(oCtrl.Text)

                TranslateToolTipOnControl(oCtrl, frmTooltip)

            Case "System.Windows.Forms.Panel"
                For Each oCtrlControl As Control In oCtrl.Controls
                    oTextToTranslate = TT(oCtrlControl.Text)
                Next

                oCtrl.Text = TT(oCtrl.Text)

                TranslateToolTipOnControl(oCtrl, frmTooltip)

            Case "System.Windows.Forms.GroupBox"
                oCtrl.Text = TT(oCtrl.Text)

                TranslateToolTipOnControl(oCtrl, frmTooltip)

            Case "System.Windows.Forms.RadioButton"
                oCtrl.Text = TT(oCtrl.Text)
                TranslateToolTipOnControl(oCtrl, frmTooltip)
            Case "TabStrip"
                If CType(oCtrl, TabControl).TabCount > 0 Then
                    For iLoop = 1 To CType(oCtrl, TabControl).TabCount
                        CType(oCtrl, TabControl).GetControl(iLoop).Text = TT(CType(oCtrl, TabControl).GetControl(iLoop).Text)

                        TranslateToolTipOnControl(CType(oCtrl, TabControl).GetControl(iLoop), frmTooltip)
                    Next iLoop
                End If

            Case "AxComctlLib.AxImageList"
                For Each oImageToTranslate In oCtrl.Controls
                    oTextToTranslate = TT(oImageToTranslate.Text)
                Next

                TranslateToolTipOnControl(oCtrl, frmTooltip)

            Case "Image"
                TranslateToolTipOnControl(oCtrl, frmTooltip)

        End Select
    End Sub


    ''' <summary>
    ''' A runtime error stops the walk at the failing control, so later controls stay untranslated.
    ''' The error is shown in a message box with its number and description.
    ''' </summary>
    Public Sub TW(ByRef frmForm As Windows.Forms.Form, Optional ByVal frmTooltip As ToolTip = Nothing)

        On Error GoTo todo
        frmForm.Text = TT(frmForm.Text)
        GetControlsInFenster(frmForm, frmTooltip)
        Exit Sub

todo:
        If Err.Number <> 0 Then
            MsgBox("modLanguage::TW()" & CStr("" & vbLf & "") & Err.Number & CStr("" & vbLf & "") & Err.Description & CStr("" & vbLf & ""))
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Replaces the control's current tooltip with its translation; without a ToolTip nothing
    ''' happens. The delays (5 s visible, 0.1 s before showing and between tips) and ShowAlways
    ''' belong to the ToolTip, not to the control, so every control it serves gets the same timing.
    ''' </summary>
    Public Sub TranslateToolTipOnControl(ByRef oCtrol As Control, Optional ByVal frmTooltip As ToolTip = Nothing)
        Dim stt As String
        If Not frmTooltip Is Nothing Then
            stt = frmTooltip.GetToolTip(oCtrol)
            frmTooltip.AutoPopDelay = 5000
            frmTooltip.InitialDelay = 100
            frmTooltip.ReshowDelay = 100
            frmTooltip.ShowAlways = True
            frmTooltip.SetToolTip(oCtrol, TT(stt))
        End If
    End Sub

    ''' <summary>
    ''' Numeric text such as "12" passes through without a lookup. With no text collection loaded,
    ''' or with a text the collection does not contain, the input comes back unchanged. A stored
    ''' translation of "*" also means keep the original, so "Cancel" mapped to "*" returns "Cancel".
    ''' </summary>
    Public Function TT(ByVal sText As String) As String
        Dim sFunctionName As String

        sFunctionName = "modLanguage.TT"

        If Len(sText) = 0 Then
            TT = ""
        ElseIf IsNumeric(sText) Then
            TT = sText
        Else
            If oCApp.colText Is Nothing Then
                TT = sText
            Else
                If oCApp.colText.IsText(sText) Then
                    TT = oCApp.colText(sText).sTranslated
                Else
                    TT = sText
                End If
                If TT = "*" Then
                    TT = sText
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Translates a menu item, then its submenu depth first. Below the top level, only items whose
    ''' runtime type is exactly ToolStripMenuItem are descended, so separators and other item kinds
    ''' keep their text.
    ''' </summary>
    Private Sub GetMenuItemsToTranslate(ByVal oMenuItemsToTranslate As ToolStripMenuItem)
        Dim iLoop As Integer

        'called if menuStipe.Items.Count > 0
        oMenuItemsToTranslate.Text = TT(oMenuItemsToTranslate.Text)
        If oMenuItemsToTranslate.HasDropDownItems Then
            For iLoop = 0 To oMenuItemsToTranslate.DropDownItems.Count - 1
                If oMenuItemsToTranslate.DropDownItems.Item(iLoop).GetType().ToString() = "System.Windows.Forms.ToolStripMenuItem" Then
                    GetMenuItemsToTranslate(oMenuItemsToTranslate.DropDownItems.Item(iLoop))
                End If
            Next iLoop
        End If

    End Sub

    ''' <summary>
    ''' translateControlTexts has no case for context menus, so they are translated here. A
    ''' top-level item must be exactly of type ToolStripMenuItem to be passed on.
    ''' </summary>
    Public Sub TranslateContextMenu(ByVal oContext As ContextMenuStrip)
        Dim iLoop As Integer

        Dim oContextElement As ToolStripMenuItem

        For iLoop = 0 To oContext.Items.Count - 1
            If oContext.Items.Item(iLoop).GetType.ToString() = "System.Windows.Forms.ToolStripMenuItem" Then
                oContextElement = oContext.Items(iLoop)
                TranslateToolStripItem(oContextElement)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unlike GetMenuItemsToTranslate, submenus are tested with TypeOf, so items of classes derived
    ''' from ToolStripMenuItem are translated too.
    ''' </summary>
    Private Sub TranslateToolStripItem(ByVal oItem As ToolStripMenuItem)
        Dim oDropDownItem As ToolStripItem

        oItem.Text = TT(oItem.Text)

        If oItem.HasDropDownItems Then
            For Each oDropDownItem In oItem.DropDownItems
                If TypeOf oDropDownItem Is ToolStripMenuItem Then
                    TranslateToolStripItem(CType(oDropDownItem, ToolStripMenuItem))
                End If
            Next

        End If
    End Sub
    ''' <summary>
    ''' Builds a three-decimal custom numeric format from the current culture's decimal separator;
    ''' with "." it is "0.000". The property has no declared type, so callers receive an Object.
    ''' </summary>
    Public ReadOnly Property ThreeDecimalDigitsFormat()

        Get
            Return String.Format("0{0:s}000", System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
        End Get
    End Property

    ''' <summary>
    ''' With "." as the separator this yields "0.00%", which scales the value by 100, so 0.1234 is
    ''' shown as 12.34%.
    ''' </summary>
    Public ReadOnly Property TwoDecimalsPercentageFormat()

        Get
            Return String.Format("0{0:s}00%", System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
        End Get
    End Property

End Module
