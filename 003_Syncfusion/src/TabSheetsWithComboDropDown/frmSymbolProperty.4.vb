' Keeps the shared position object ObjPositionSymbol3 in step with the symbol property dialog's
' radio buttons and auto-complete combo boxes. Each execute-type radio handler disables the other
' combos and fills its own through FillComboWithComponents. It then recomputes btnOK.Enabled with
' ShouldEnableOKButton and records the ExecuteType. The matching TextChanged handler later turns
' the chosen name into an ID on the position object. The Map and InputsGroup radios share one
' routine that changes the position object's type first, because their TextChanged handlers cast
' it to WELDAVIKConnectedPositionSymbol. Cancel restores a free symbol's last saved type, and each
' non-empty handler reports exceptions through SendErrorToAm5.
Imports System.Windows.Forms
Imports System.Data
Imports System.Runtime.InteropServices
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports Syncfusion.Windows.Forms.Diagram.Enums
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Tools

Namespace TabSheetsWithComboDropDown
Partial Public Class frmSymbolProperty
    Inherits System.Windows.Forms.Form

#Region "Variables Members"

#End Region

    ''' <summary>
    ''' CheckedChanged fires for both the radio being checked and the one being unchecked, so all
    ''' work is guarded by Checked. If filling the process combo fails, the handler returns before
    ''' the OK button or ExecuteType are touched.
    ''' </summary>
    Private Sub optActivateProcess_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                    Handles optActivateProcess.CheckedChanged
        Try
            'Fill the combobox 
            If optActivateProcess.Checked Then
                ' The sender's control name is handed over, so the sender must be a RadioButton;
                ' any other sender makes the cast throw, and the Catch reports it.
                DisableOtherCombos(CType(sender, RadioButton).Name)
                If FillComboWithComponents(cboAutoCompleteProcess, False, optActivateProcess, "Process", False, _
                    IsExecuteTypeAlreadySelected(WELDAVIKPositionSymbol.ExecuteTypes.ActivateProcess), True) = False Then Return


                ' The OK state is recomputed here, one step before ExecuteType is assigned below.
                btnOK.Enabled = ShouldEnableOKButton()

                ObjPositionSymbol3.ExecuteType = WELDAVIKPositionSymbol.ExecuteTypes.ActivateProcess
            End If

        Catch ex As Exception
            ' GetCurrentMethod is read inside the Catch, so the reported context ends with this
            ' handler's own name.
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, _
                                      weldavikErrContext)
        End Try
    End Sub
    Private Sub optActivateCamera_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                        Handles optActivateCamera.CheckedChanged
        Try

            'Fill the combobox 
            If optActivateCamera.Checked Then
                ' Only the camera combo is left enabled, matching the radio that raised the event.
                DisableOtherCombos(CType(sender, RadioButton).Name)
                ' When the symbol itself is a camera, the camera combo takes its text from the
                ' components combo rather than being filled from the component list. Either way a
                ' False result stops the handler before ExecuteType changes.
                If ObjPositionSymbol3.SymbolType = WELDAVIKSymbol.SymbolTypes.Camera Then
                    If FillComboWithAnotherComboText(cboAutoCompleteCamera, cboAutoCompleteComponents, optActivateCamera, "Camera") = _
                        False Then Exit Sub
                Else
                    If FillComboWithComponents(cboAutoCompleteCamera, False, optActivateCamera, "Camera", False, _
                        IsExecuteTypeAlreadySelected(WELDAVIKPositionSymbol.ExecuteTypes.ActivateCamera), True) = False Then Exit Sub
                End If


                btnOK.Enabled = ShouldEnableOKButton()

                ObjPositionSymbol3.ExecuteType = WELDAVIKPositionSymbol.ExecuteTypes.ActivateCamera
            End If

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, _
                                      weldavikErrContext)
        End Try
    End Sub
    Private Sub optPropertiesScreen_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                    Handles optPropertiesScreen.CheckedChanged
        Try
            ' Here the error context is built before any work, so the Catch below can use it
            ' without rebuilding it.
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name

            If optPropertiesScreen.Checked = True Then
                DisableOtherCombos(CType(sender, RadioButton).Name)
                ' This option fills no combo, so any execute object ID chosen earlier is reset to
                ' 0.
                ObjPositionSymbol3.ExecuteObjID = 0

                ' A free symbol keeps its current execute type; the mismatch is only reported, and
                ' the OK state is still recomputed afterwards.
                If Not optFreeSymbol.Checked Then
                    ObjPositionSymbol3.ExecuteType = WELDAVIKPositionSymbol.ExecuteTypes.OpenPropertiesScreen
                Else
                    objComOper.SendErrorToAm5("0", "Property option changes in a free symbol!", weldavikErrContext)
                End If

                btnOK.Enabled = ShouldEnableOKButton()
            End If
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, _
                                   weldavikErrContext)
        End Try
    End Sub
    Private Sub optNone_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optNone.CheckedChanged
        Try
            If optNone.Checked Then
                DisableOtherCombos(CType(sender, RadioButton).Name)
                ' Choosing no action clears both the target ID and the execute type, so no earlier
                ' selection survives.
                ObjPositionSymbol3.ExecuteObjID = 0
                ObjPositionSymbol3.ExecuteType = WELDAVIKPositionSymbol.ExecuteTypes.None
                btnOK.Enabled = ShouldEnableOKButton()
            End If

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, _
                                      weldavikErrContext)
        End Try
    End Sub
    Private Sub optZoomLevel_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                                            Handles optZoomLevel.CheckedChanged
        Try
            ' The "from" zoom combo follows the radio directly.
            cboAdvZoomLevelFrom.Enabled = optZoomLevel.Checked
            ' The "to" combo also needs a non-empty "from" value, for example radio checked with
            ' "from" empty leaves "to" disabled.
            cboAdvZoomLevelTo.Enabled = optZoomLevel.Checked AndAlso (cboAdvZoomLevelFrom.Text IsNot Nothing AndAlso cboAdvZoomLevelFrom.Text <> "")
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, _
                                      weldavikErrContext)
        End Try
    End Sub
    Private Sub optSelectMap_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                Handles optSelectMap.CheckedChanged
        Try
            Dim IsNetworkSymbol As Boolean = (ObjPositionSymbol3.ComponentID > 0)
            'Fill the combobox 
            If optSelectMap.Checked Then
                DisableOtherCombos(CType(sender, RadioButton).Name)
                ' A False result returns before ExecuteType is set and before the OK button is
                ' recomputed.
                If FillComboWithComponents(cboAutoCompleteSelectMap, False, optSelectMap, "Map", False, _
                    IsExecuteTypeAlreadySelected(WELDAVIKPositionSymbol.ExecuteTypes.SelectMap), True) = False Then Return

                ObjPositionSymbol3.ExecuteType = WELDAVIKPositionSymbol.ExecuteTypes.SelectMap
            End If

            ' Unlike the other execute-type handlers, the OK state is recomputed outside the
            ' Checked test, so it also runs when this radio is unchecked.
            btnOK.Enabled = ShouldEnableOKButton()

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, _
                                      weldavikErrContext)
        End Try
    End Sub

    Private Sub optFree_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optFreeSymbol.CheckedChanged
        Try
            If optFreeSymbol.Checked Then
                ' Checking the free option clears and disables both the map and inputs-group
                ' combos, so no component name stays on screen.
                cboAutoCompleteInputsGroup.Text = ""

                cboAutoCompleteMapFree.Text = ""
                cboAutoCompleteMapFree.Enabled = False
                cboAutoCompleteInputsGroup.Enabled = False

                ' TabPages is zero based, so this enables the second tab; the map and inputs-group
                ' routine disables the same tab.
                tabControlAdv1.TabPages(1).TabEnabled = True
            End If

            If ObjPositionSymbol3 IsNot Nothing Then
                With ObjPositionSymbol3
                    ' The component and animation links are only cleared when the last saved type
                    ' is not already a free type, so reopening a saved free symbol keeps its data.
                    If optFreeSymbol.Checked AndAlso .LastSavedSymbolType <> WELDAVIKSymbol.SymbolTypes.FreeOnTheFly AndAlso .LastSavedSymbolType <> WELDAVIKSymbol.SymbolTypes.FreeEstablished Then
                        .ComponentID = 0
                        .ComponentName = Nothing
                        .ObjSymbol.AnimationGroupID = 0
                        .ObjSymbol.AnimationGroupName = Nothing

                        ' A palette name other than the text "NOTHING" selects FreeEstablished,
                        ' otherwise FreeOnTheFly. If the type change fails, the handler returns
                        ' and leaves the OK button as it was.
                        If Not ChangePositionObjType(IIf(.ObjSymbol.PaletteName <> "NOTHING", WELDAVIKSymbol.SymbolTypes.FreeEstablished, WELDAVIKSymbol.SymbolTypes.FreeOnTheFly)) Then Return
                    End If
                End With
            End If
            ' OK simply follows this radio here instead of ShouldEnableOKButton, so unchecking it
            ' disables OK until another handler recomputes it.
            btnOK.Enabled = optFreeSymbol.Checked

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, _
                                      weldavikErrContext)
        End Try
    End Sub

    Private Sub optInputsGroup_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
               Handles optInputsGroup.CheckedChanged
        Try
            ' Both group radios go through one routine, which receives the symbol type the radio
            ' stands for.
            optMapOrInputsGroupCheckedChanged(sender, WELDAVIKSymbol.SymbolTypes.InputsGroup)

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, _
                                      weldavikErrContext)
        End Try
    End Sub
    Private Sub optMapFree_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                   Handles optMapFree.CheckedChanged
        Try
            optMapOrInputsGroupCheckedChanged(sender, WELDAVIKSymbol.SymbolTypes.Map)

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, _
                                      weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Runs for both the check and the uncheck event of the map and inputs-group radios. Only the
    ''' checked radio changes the position type and fills its combo, but both events recompute the
    ''' OK button.
    ''' </summary>
    Private Sub optMapOrInputsGroupCheckedChanged(ByVal sender As Object, ByVal SymbolType As WELDAVIKSymbol.SymbolTypes)
        Try
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name

            Dim local_RadioButton As RadioButton = CType(sender, RadioButton)
            Dim IsNetworkSymbol As Boolean = (ObjPositionSymbol3.ComponentID > 0)
            If (local_RadioButton.Checked) Then

                ' The position object's type is changed before any combo text is set. The
                ' TextChanged handlers skip free position types and otherwise cast to
                ' WELDAVIKConnectedPositionSymbol, so they must see the new type. If the change
                ' fails, nothing else is done.
                If Not ChangePositionObjTypeIfRequired(SymbolType) Then Exit Sub

                ' Connected map and inputs-group symbols have the second tab disabled, the reverse
                ' of the free option.
                tabControlAdv1.TabPages(1).TabEnabled = False
                DisableOtherCombos(local_RadioButton.Name)

                ' Map symbols use the "MAP" list and the SelectMap execute type; inputs-group
                ' symbols use "IGRP" and OpenPropertiesScreen. A failed fill stops the routine
                ' before ExecuteType is set.
                If SymbolType = WELDAVIKSymbol.SymbolTypes.Map Then 'For MAP
                    If FillComboWithComponents(cboAutoCompleteMapFree, True, optMapFree, "MAP", True, _
                        IsExecuteTypeAlreadySelected(WELDAVIKPositionSymbol.ExecuteTypes.SelectMap), True) = False Then Exit Sub

                    ' An object that already has a component (ID above 0) shows its name. Setting
                    ' Text raises the combo's TextChanged handler, which resolves the ID again and
                    ' sets the OK button.
                    If ObjPositionSymbol3.ComponentID > 0 Then
                        cboAutoCompleteMapFree.Text = ObjPositionSymbol3.ComponentName
                    End If

                    ObjPositionSymbol3.ExecuteType = WELDAVIKPositionSymbol.ExecuteTypes.SelectMap
                ElseIf SymbolType = WELDAVIKSymbol.SymbolTypes.InputsGroup Then 'For INPUTS_GROUP
                    If FillComboWithComponents(cboAutoCompleteInputsGroup, True, optInputsGroup, "IGRP", True, _
                        IsExecuteTypeAlreadySelected(WELDAVIKPositionSymbol.ExecuteTypes.OpenPropertiesScreen), True) = False Then Exit Sub

                    If ObjPositionSymbol3.ComponentID > 0 Then
                        cboAutoCompleteInputsGroup.Text = ObjPositionSymbol3.ComponentName
                    End If

                    ObjPositionSymbol3.ExecuteType = WELDAVIKPositionSymbol.ExecuteTypes.OpenPropertiesScreen
                Else
                    ' Any other symbol type is only reported; ExecuteType stays unchanged.
                    objComOper.SendErrorToAm5("0", "Symbol type should be InputsGroup or Map!", weldavikErrContext)
                End If
            End If

            ' This also runs when the radio is being unchecked, so the OK state reflects whichever
            ' radio ends up checked.
            btnOK.Enabled = ShouldEnableOKButton()

        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, _
                                      weldavikErrContext)
        End Try
    End Sub


    '****************************** Combo box text change *********************************
    'Change component name and component id
    Private Sub txtSymbolName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSymbolName.TextChanged
    End Sub

    Private Sub cboAutoCompleteComponents_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                        Handles cboAutoCompleteComponents.TextChanged
        Try
            ' Text equal to the initial prompt (or otherwise rejected by IsComboTextValid) is
            ' ignored, so an untouched combo changes nothing.
            If IsComboTextValid(cboAutoCompleteComponents.Text, objTranslation.INIT_COMPONENTS_TEXT) = False Then Exit Sub
            ' The cast has no type guard, so this handler assumes a connected position object. OK
            ' is only switched on when the name resolves to a component.
            If CType(ObjPositionSymbol3, WELDAVIKConnectedPositionSymbol).UpdateComponentIDFromName(cboAutoCompleteComponents.Text) = False Then Exit Sub
            btnOK.Enabled = True
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, _
                                      weldavikErrContext)
        End Try
    End Sub
    Private Sub cboAutoCompleteInputsGroup_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                            Handles cboAutoCompleteInputsGroup.TextChanged
        Try
            ' Three guards: the inputs-group radio must be checked, the text must not be the
            ' prompt, and the position object must not be free. Only then is the cast to
            ' WELDAVIKConnectedPositionSymbol on the next line reached.
            If (Not optInputsGroup.Checked) OrElse (Not IsComboTextValid(cboAutoCompleteInputsGroup.Text, _
                        objTranslation.INIT_INPUTS_GROUP_TEXT)) _
                OrElse ((TypeOf ObjPositionSymbol3 Is WELDAVIKFreeOnTheFlyPositionSymbol) OrElse _
                        TypeOf ObjPositionSymbol3 Is WELDAVIKFreeEstablishedPositionSymbol) Then Exit Sub

            ' OK directly mirrors whether the name resolved to a component ID, so an unknown name
            ' disables it.
            btnOK.Enabled = CType(ObjPositionSymbol3, WELDAVIKConnectedPositionSymbol).UpdateComponentIDFromName(cboAutoCompleteInputsGroup.Text)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, _
                                      weldavikErrContext)
        End Try
    End Sub
    Private Sub cboAutoCompleteMapFree_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                    Handles cboAutoCompleteMapFree.TextChanged
        Try
            ' Same guards as the inputs-group combo: radio checked, real text, and a non-free
            ' position object.
            If (Not optMapFree.Checked) OrElse (Not IsComboTextValid(cboAutoCompleteMapFree.Text, _
                        objTranslation.INIT_MAP_FREE_TEXT)) _
                OrElse ((TypeOf ObjPositionSymbol3 Is WELDAVIKFreeOnTheFlyPositionSymbol) OrElse _
                        TypeOf ObjPositionSymbol3 Is WELDAVIKFreeEstablishedPositionSymbol) Then Exit Sub

            Dim MapName As String = CType(sender, ComboBoxAutoComplete).Text
            ' On multi-site installs a network diagram name carries its site after the first
            ' underscore. For example, "NetworkDiagram_North" gives SiteName "North", and the SOC
            ' is then looked up by that site name.
            If Not ObjIni Is Nothing AndAlso ObjIni.MultiSite AndAlso MapName.StartsWith("NetworkDiagram") AndAlso MapName.Contains("_") Then
                ObjPositionSymbol3.SiteName = MapName.Substring(MapName.IndexOf("_") + 1)
                ObjPositionSymbol3.SOC = objMapDiagram.GetSOCBySiteName(ObjPositionSymbol3.SiteName)
            End If

            ' The full combo text, including any site part, is what gets resolved to a component
            ' ID.
            btnOK.Enabled = CType(ObjPositionSymbol3, WELDAVIKConnectedPositionSymbol).UpdateComponentIDFromName(cboAutoCompleteMapFree.Text)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, _
                                      weldavikErrContext)
        End Try
    End Sub
    Private Sub cboAutoCompleteAnimation_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                        Handles cboAutoCompleteAnimation.TextChanged
        Try

            ' Animation groups only apply to the connected inputs-group or map options; for any
            ' other choice the text is ignored.
            If (Not optInputsGroup.Checked) AndAlso (Not optMapFree.Checked) Then Exit Sub

            If IsComboTextValid(cboAutoCompleteAnimation.Text, objTranslation.INIT_ANIMATION_TEXT) Then
                ' The group name is stored first and then handed, with the ID field, to
                ' GetAnimationGroupIDFromName. The lookup's result is not checked, and the OK
                ' button is not touched.
                With ObjPositionSymbol3.ObjSymbol
                    .AnimationGroupName = cboAutoCompleteAnimation.Text
                    WELDAVIKAnimationGroup.GetAnimationGroupIDFromName(.AnimationGroupName, .AnimationGroupID)
                End With
            End If


        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, _
                                      weldavikErrContext)
        End Try
    End Sub

    Private Sub cboAutoCompleteAction_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                Handles cboAutoCompleteAction.TextChanged
        Try
            ' Only a checked action radio with real text sets the execute type and ID. A name that
            ' fails to resolve leaves the OK button as it was.
            If optActivateAction.Checked AndAlso IsComboTextValid(cboAutoCompleteAction.Text, _
                                                                  objTranslation.INIT_ACTION_TEXT) Then
                If Not ObjPositionSymbol3.SetExecuteTypeAndIDFromName(cboAutoCompleteAction.Text, _
                                            WELDAVIKPositionSymbol.ExecuteTypes.ActivateAction) Then Exit Sub

                btnOK.Enabled = ShouldEnableOKButton()
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, _
                                      weldavikErrContext)
        End Try
    End Sub
    Private Sub cboAutoCompleteProcess_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                Handles cboAutoCompleteProcess.TextChanged
        Try
            ' The process name is resolved into both ExecuteType and the execute object ID in one
            ' call, and OK is recomputed only on success.
            If optActivateProcess.Checked AndAlso IsComboTextValid(cboAutoCompleteProcess.Text, _
                                                                   objTranslation.INIT_PROCESS_TEXT) Then
                If Not ObjPositionSymbol3.SetExecuteTypeAndIDFromName(cboAutoCompleteProcess.Text, _
                                            WELDAVIKPositionSymbol.ExecuteTypes.ActivateProcess) Then Exit Sub

                btnOK.Enabled = ShouldEnableOKButton()
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, _
                                      weldavikErrContext)
        End Try
    End Sub
    Private Sub cboAutoCompleteCamera_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                Handles cboAutoCompleteCamera.TextChanged
        Try
            ' Same pattern as the process combo, using the camera prompt text and the
            ' ActivateCamera execute type.
            If optActivateCamera.Checked AndAlso IsComboTextValid(cboAutoCompleteCamera.Text, objTranslation.INIT_CAMERA_TEXT) Then
                If Not ObjPositionSymbol3.SetExecuteTypeAndIDFromName(cboAutoCompleteCamera.Text, _
                                             WELDAVIKPositionSymbol.ExecuteTypes.ActivateCamera) Then Exit Sub

                btnOK.Enabled = ShouldEnableOKButton()
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, _
                                      weldavikErrContext)
        End Try
    End Sub
    Private Sub cboAutoCompleteSelectMap_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                Handles cboAutoCompleteSelectMap.TextChanged
        Try
            ' This combo has no radio guard; it accepts any text that is not the prompt, not
            ' empty, and not a "to be selected!" placeholder.
            If (Not cboAutoCompleteSelectMap.Text = objTranslation.INIT_SELECT_MAP_TEXT) AndAlso _
                (Not cboAutoCompleteSelectMap.Text = "") AndAlso Not cboAutoCompleteSelectMap.Text.EndsWith(objTranslation.TO_BE_SELECTED & "!") Then
                Dim MapName As String = cboAutoCompleteSelectMap.Text
                ' On multi-site installs the site part is cut off at the first underscore. For
                ' example, "NetworkDiagram__North" (the form built by SetRadioAndComboText)
                ' becomes "NetworkDiagram" before lookup.
                If Not ObjIni Is Nothing AndAlso ObjIni.MultiSite AndAlso MapName.StartsWith("NetworkDiagram") AndAlso MapName.Contains("_") Then MapName = MapName.Substring(0, MapName.IndexOf("_"))

                If Not ObjPositionSymbol3.SetExecuteTypeAndIDFromName(MapName, _
                                        WELDAVIKPositionSymbol.ExecuteTypes.SelectMap) Then Exit Sub
                btnOK.Enabled = ShouldEnableOKButton()
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, _
                                      weldavikErrContext)
        End Try
    End Sub
    Private Sub txtSymbolName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSymbolName.Click
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            ' Only a free symbol whose type was changed in this dialog is switched back to its
            ' last saved type. A failed revert exits quietly.
            If ObjPositionSymbol3.IsSymbolFree AndAlso ObjPositionSymbol3.SymbolType <> ObjPositionSymbol3.LastSavedSymbolType Then
                If Not ChangePositionObjType(ObjPositionSymbol3.LastSavedSymbolType) Then Exit Sub
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, _
                                      weldavikErrContext)
        End Try
    End Sub



    Private Function IsTypeofObjFree() As Boolean
        Try
            ' If the test throws, the Catch falls through and the function returns the default
            ' False.
            Return (TypeOf ObjPositionSymbol3 Is WELDAVIKFreeEstablishedPositionSymbol) OrElse (TypeOf ObjPositionSymbol3 Is WELDAVIKFreeOnTheFlyPositionSymbol)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, _
                                      weldavikErrContext)
        End Try
    End Function
    ''' <summary>
    ''' The radio is checked first, so its CheckedChanged handler fills the combo and the
    ''' TextChanged guards that test Checked pass before the text is set.
    ''' </summary>
    Private Sub SetRadioAndComboText(ByVal IsComboValueAlreadySelected As Boolean, _
                                        ByRef Radio As System.Windows.Forms.RadioButton, _
                                        ByRef Combo As System.Windows.Forms.ComboBox)
        Try
            Radio.Checked = True
            If IsComboValueAlreadySelected Then
                ' Saved selections are shown by name. A multi-site network diagram gets "__" and
                ' the site appended, for example "NetworkDiagram" with site "North" becomes
                ' "NetworkDiagram__North".
                Combo.Text = ObjPositionSymbol3.ExecuteObjName
                If Not ObjIni Is Nothing AndAlso ObjIni.MultiSite AndAlso Combo.Text.StartsWith("NetworkDiagram") Then Combo.Text = Combo.Text & "__" & ObjPositionSymbol3.SiteName
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, _
                                      weldavikErrContext)
        End Try
    End Sub

    Private Function IsSymbolPropertyAlreadySaved() As Boolean
        Try
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            Dim FoundID As Long
            ' A missing position or symbol object is reported and counts as not saved.
            If ObjPositionSymbol3 Is Nothing OrElse ObjPositionSymbol3.ObjSymbol Is Nothing Then
                objComOper.SendErrorToAm5("0", "ObjPositionSymbol or objSymbol is nothing!", weldavikErrContext)
                Return False
            ElseIf ObjPositionSymbol3.ObjSymbol.Tag <= 0 Then
                Return False
            End If

            Dim theSymbolName As String = ObjPositionSymbol3.ObjSymbol.SelectedNode.Name
            Dim objDB = New DDSDB()
            ' The first lookup uses the symbol node's name exactly as it is.
            Dim dt As DataTable = objDB.GetByKey("SYMBOL_PROPERTY", "Name", "String", theSymbolName, 1, False)

            ' Open and close variants share one stored row. For example, "Valve_OPEN" is retried
            ' as "Valve".
            If Not objDB.IsFound(dt) Then 'In case of Open|Close rule
                theSymbolName = theSymbolName.Replace("_OPEN", "")
                theSymbolName = theSymbolName.Replace("_CLOSE", "")
                dt = objDB.GetByKey("SYMBOL_PROPERTY", "Name", "String", theSymbolName, 1, False)

                If Not objDB.IsFound(dt) Then
                    ' As a last attempt, the already stripped name has its counter and suffix
                    ' removed before a third lookup; if that also fails, the result is False.
                    WELDAVIKSymbol.RemoveSyncfusionCounter(theSymbolName)
                    WELDAVIKSymbol.RemoveOurSymbolNameSuffix(theSymbolName)
                    dt = objDB.GetByKey("SYMBOL_PROPERTY", "Name", "String", theSymbolName, 1, False)

                    If Not objDB.IsFound(dt) Then
                        Return False
                    End If
                End If
            End If

            ' A row was found under one of the three names; the answer then comes from
            ' IsFoundIDMatch. If an exception occurs, the Catch falls through and the function
            ' returns False.
            Return IsFoundIDMatch(dt, FoundID)
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Function

End Class
End Namespace
