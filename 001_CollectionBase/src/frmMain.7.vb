' Keeps the diagram's symbol animation states in step with I/O, actual-mode,
' controller-communication and active-alarm data, and loads map diagrams with their background
' images into the form. The SetSymbol routines each filter by symbol type and read the new state
' from the shared prvObjComOper XML objects or objCTRLComm. Most of them report through a ByRef
' flag whether the state changed, then call PrepareAttachments so the node's attachments reflect
' it. Map loading goes through LoadDiagramAndSetBackground, which sets isDiagramFileExists before
' LoadDiagramFile reads it. It then builds weldavikModel from the objDiagram that LoadDiagramFile
' creates and hands that model to objLayerDiagram. Each method catches its own exceptions and
' reports them through objComOper.SendErrorToAm5.
Imports System.Threading
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Tools.XPMenus
Imports System.Runtime.InteropServices
Imports System.IO
Imports Syncfusion.Windows.Forms.Grid

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Class level variables"
#End Region

#Region "Change Symbols States"
    ''' <summary>
    ''' Refreshes a door, input or output symbol's open/close state from the I/O XML data and, for
    ''' doors, the relay animation of the door's first output. outIsSymbolIOStateChanged tracks only
    ''' OpenCloseState, so a relay-only change leaves it False. Symbols of other types exit before
    ''' the flag is written, so the caller's value stays as it was.
    ''' </summary>
    Private Sub SetSymbolOpenCloseState(ByRef weldavikNode1 As WELDAVIKNode, ByRef outIsSymbolIOStateChanged As Boolean, _
                                        ByVal ShouldUpdateWithActualMode As Boolean)
        Try
            With weldavikNode1
                ' Empty Then branch: Door, Input and Output continue, and every other symbol type
                ' leaves the method through Exit Try without touching the node.
                If .SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Door OrElse _
                   .SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Input OrElse _
                   .SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Output Then
                Else
                    Exit Try
                End If

                ' The old states are captured first because the new ones overwrite the node's
                ' properties below, and both comparisons need the previous values.
                Dim oldOpenCloseState As WELDAVIKAttachments.OpenCloseStates = .OpenCloseState
                Dim oldRelayAnimationState As WELDAVIKAttachments.RelayAnimationStates = .RelayAnimationState
                Dim ID As Integer
                ' A door is looked up by its door-input sequence number, while inputs and outputs
                ' use their component sequence number.
                If .SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Door Then
                    ID = .DoorInputSeqNum
                Else
                    ID = .ComponentSequenceNum
                End If

                ' The IO XML lookup is keyed by the I/O component type converted from the symbol
                ' type, the controller and the ID chosen above.
                .OpenCloseState = prvObjComOper.objIOXML.GetOpenCloseState( _
                        prvObjComOper.objIOXML.ConvertToIOComponentType(.SymbolType), _
                        .ControllerID, _
                        ID)
                If .SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Door Then
                    ' A DoorOutput1ID of zero or less means the door has no first output, so its
                    ' relay is forced to RelayOff in the Else branch.
                    If .DoorOutput1ID > 0 Then
                        .RelayAnimationState = objAttachments.ConvertOpenCloseStateToRelayAnimationState( _
                                prvObjComOper.objIOXML.GetDoorOutput1OpenCloseState(weldavikNode1))
                        ' Keeps the constant states set by SetSymbolConstantOnOffState from being
                        ' undone by a plain reading. For example, if the old state was
                        ' RelayAlwaysClosed and the output now reads RelayOff, the relay stays
                        ' RelayAlwaysClosed. If the same output reads RelayOn, the new value
                        ' replaces it.
                        Select Case oldRelayAnimationState
                            Case WELDAVIKAttachments.RelayAnimationStates.RelayAlwaysClosed
                                If .RelayAnimationState = WELDAVIKAttachments.RelayAnimationStates.RelayOff Then
                                    .RelayAnimationState = WELDAVIKAttachments.RelayAnimationStates.RelayAlwaysClosed
                                End If
                            Case WELDAVIKAttachments.RelayAnimationStates.RelayAlwaysOpen
                                If .RelayAnimationState = WELDAVIKAttachments.RelayAnimationStates.RelayOn Then
                                    .RelayAnimationState = WELDAVIKAttachments.RelayAnimationStates.RelayAlwaysOpen
                                End If

                        End Select
                    Else
                        .RelayAnimationState = WELDAVIKAttachments.RelayAnimationStates.RelayOff
                    End If
                End If
                ' Compares only the open/close state with the value captured before the lookup.
                outIsSymbolIOStateChanged = Not (weldavikNode1.OpenCloseState = oldOpenCloseState)
                PrepareAttachments(weldavikNode1)
            End With
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, _
                                                 "Fatal Error:" & ex.Message, _
                                                 weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the actual-mode constant on/off setting of a door's first output, or of an output
    ''' component, to the symbol's relay animation. The change flag compares relay states before and
    ''' after. Other symbol types exit early and leave the flag untouched.
    ''' </summary>
    Private Sub SetSymbolConstantOnOffState(ByRef weldavikNode1 As WELDAVIKNode, ByRef outIsSymbolActualModeStateChanged As Boolean)
        Try
            With weldavikNode1
                If .SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Door OrElse _
                   .SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Output Then
                Else
                    Exit Try
                End If
                Dim oldRelayAnimationState As WELDAVIKAttachments.RelayAnimationStates = .RelayAnimationState
                Dim ownerID As Long
                ' A door's owner is its first output (DoorOutput1ID); an output symbol is its own
                ' owner (ComponentID).
                If .SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Door Then
                    ownerID = .DoorOutput1ID
                Else
                    ownerID = .ComponentID
                End If
                Dim newConstantOnOffState As WELDAVIKAttachments.RelayConstantOnOffStates = _
                                    prvObjComOper.objActualModeXML.GetConstantOnOffState(ownerID)
                ' Off, OnAlwaysOpen and OnAlwaysClosed map one-to-one onto relay animation states.
                ' Any other value leaves the relay state as it was, so the change flag comes out
                ' False.
                Select Case newConstantOnOffState
                    Case WELDAVIKAttachments.RelayConstantOnOffStates.Off
                        .RelayAnimationState = WELDAVIKAttachments.RelayAnimationStates.RelayOff
                    Case WELDAVIKAttachments.RelayConstantOnOffStates.OnAlwaysOpen
                        .RelayAnimationState = WELDAVIKAttachments.RelayAnimationStates.RelayAlwaysOpen
                    Case WELDAVIKAttachments.RelayConstantOnOffStates.OnAlwaysClosed
                        .RelayAnimationState = WELDAVIKAttachments.RelayAnimationStates.RelayAlwaysClosed

                End Select
                outIsSymbolActualModeStateChanged = Not (.RelayAnimationState = oldRelayAnimationState)
                PrepareAttachments(weldavikNode1)
            End With
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, _
                                                 "Fatal Error:" & ex.Message, _
                                                 weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Sets a controller symbol's communication animation state from objCTRLComm. Other symbol
    ''' types exit before any change.
    ''' </summary>
    Private Sub SetSymbolControllerCommState(ByRef weldavikNode1 As WELDAVIKNode, ByRef outIsSymbolControllerCommStateChanged As Boolean)
        Try
            With weldavikNode1
                If Not .SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Controller Then
                    Exit Try
                End If
                ' The baseline is the constant OK rather than the node's previous value, so the
                ' flag is True whenever the current state is anything other than OK, even if it
                ' has not changed since the last call.
                Dim oldControllerCommState As WELDAVIKAttachments.CommunicationAnimationStates = WELDAVIKAttachments.CommunicationAnimationStates.OK
                .CommunicationAnimationState = objCTRLComm.GetControllerCommState(.ComponentID)
                outIsSymbolControllerCommStateChanged = Not (.CommunicationAnimationState = oldControllerCommState)
                PrepareAttachments(weldavikNode1)
            End With
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, _
                                                 "Fatal Error:" & ex.Message, _
                                                 weldavikErrContext)
        End Try
    End Sub
#End Region

#Region "New Active Alarms Header"
    ''' <summary>
    ''' Sets the alarm animation state of alarm-capable symbols from the latest active-alarms
    ''' collection. No change flag is returned to the caller.
    ''' </summary>
    Private Sub SetSymbolNewActiveAlarmState(ByRef weldavikNode1 As WELDAVIKNode)
        Try
            With weldavikNode1
                If .SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Door OrElse _
                   .SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Input OrElse _
                   .SymbolType = WELDAVIKPositionSymbol.SymbolTypes.InputsGroup OrElse _
                   .SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Map Then
                Else
                    Exit Try
                End If

                Dim oldAlarmAnimationState As WELDAVIKAttachments.AlarmAnimationStates = .AlarmAnimationState
                Dim inputID As String
                ' Only Analog/Digital, InputsGroup and Map assign a new state. A Door or Input
                ' symbol that passes the filter above matches none of these cases and keeps its
                ' previous alarm state.
                Select Case .SymbolType
                    Case WELDAVIKPositionSymbol.SymbolTypes.Analog, WELDAVIKPositionSymbol.SymbolTypes.Digital
                        ' A single input is looked up by its component input ID converted to a
                        ' string, because the alarms Hashtable is keyed by strings.
                        inputID = .GetComponentInputID.ToString
                        .AlarmAnimationState = GetAlarmAnimationState(inputID)
                    Case WELDAVIKPositionSymbol.SymbolTypes.InputsGroup
                        .AlarmAnimationState = _
                                        GetGroupAlarmAnimationState( _
                                            .InputsGroupInputsArrList, _
                                            WELDAVIKPositionSymbol.SymbolTypes.InputsGroup)

                    Case WELDAVIKPositionSymbol.SymbolTypes.Map
                        .AlarmAnimationState = _
                                        GetGroupAlarmAnimationState( _
                                            .MapInputsArrList, _
                                            WELDAVIKPositionSymbol.SymbolTypes.Map)

                End Select
            End With
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, _
                                                 "Fatal Error:" & ex.Message, _
                                                 weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up one input's alarm animation state in prvObjComOper.objAAXML.AALastCollection. An ID
    ''' of "0" yields aaErrorValue. A missing collection or an ID with no active alarm yields
    ''' Confirmed. On an exception the error is reported and the function returns the enum's default
    ''' value.
    ''' </summary>
    Private Function GetAlarmAnimationState(ByVal strInputID As String) As WELDAVIKAttachments.AlarmAnimationStates
        Try
            If strInputID = "0" Then
                Return WELDAVIKAttachments.AlarmAnimationStates.aaErrorValue
            End If
            Dim ActiveAlarmsCollection As Hashtable = prvObjComOper.objAAXML.AALastCollection
            If Not ActiveAlarmsCollection Is Nothing Then
                If ActiveAlarmsCollection.ContainsKey(strInputID) Then
                    ' Entries in the collection are expected to be CollectionBase.ActiveAlarmData;
                    ' any other type throws InvalidCastException here, which the Catch reports.
                    Return DirectCast(ActiveAlarmsCollection(strInputID), CollectionBase.ActiveAlarmData).AlarmAnimationState
                End If
            End If
            Return WELDAVIKAttachments.AlarmAnimationStates.Confirmed
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, _
                                                 "Fatal Error:" & ex.Message, _
                                                 weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Combines the alarm states of all inputs in a group or map into one state by priority: Forced
    ''' beats Acknowledged, and Acknowledged beats Confirmed. Inputs without an active alarm entry
    ''' are skipped. An empty or Nothing list, or no alarms collection, gives Confirmed.
    ''' </summary>
    Private Function GetGroupAlarmAnimationState(ByVal InputsIDArrList As ArrayList, _
                                                ByVal SymbolType As WELDAVIKPositionSymbol.SymbolTypes) As _
                                                WELDAVIKAttachments.AlarmAnimationStates
        Try
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            If InputsIDArrList Is Nothing OrElse _
                    InputsIDArrList.Count = 0 Then
                Return WELDAVIKAttachments.AlarmAnimationStates.Confirmed
            End If

            Dim ActiveAlarmsCollection As Hashtable = prvObjComOper.objAAXML.AALastCollection
            Dim strInputID As String
            Dim newAlarmAnimationState As WELDAVIKAttachments.AlarmAnimationStates

            If ActiveAlarmsCollection Is Nothing Then
                Return WELDAVIKAttachments.AlarmAnimationStates.Confirmed
            End If

            Dim orderedGroupAAS As WELDAVIKAttachments.AlarmAnimationStates = WELDAVIKAttachments.AlarmAnimationStates.Confirmed
            ' Example: for inputs 5, 7 and 9, where 5 is Acknowledged, 7 is Confirmed and 9 has no
            ' alarm, the loop sets Acknowledged at 5, keeps it at 7 and skips 9, so the result is
            ' Acknowledged. If 7 were LeftOpenTooLong, the loop would return Forced at 7 without
            ' checking 9.
            For i As Integer = 0 To InputsIDArrList.Count - 1
                strInputID = InputsIDArrList(i).ToString
                If ActiveAlarmsCollection.ContainsKey(strInputID) Then
                    newAlarmAnimationState = DirectCast(ActiveAlarmsCollection(strInputID), CollectionBase.ActiveAlarmData).AlarmAnimationState
                    Select Case newAlarmAnimationState
                        ' LeftOpenTooLong is reported as Forced for the group, and the first such
                        ' input ends the scan because nothing ranks higher.
                        Case WELDAVIKAttachments.AlarmAnimationStates.Forced, _
                            WELDAVIKAttachments.AlarmAnimationStates.LeftOpenTooLong
                            Return WELDAVIKAttachments.AlarmAnimationStates.Forced
                        Case WELDAVIKAttachments.AlarmAnimationStates.Acknowledged
                            orderedGroupAAS = WELDAVIKAttachments.AlarmAnimationStates.Acknowledged
                        Case Else
                            ' Acknowledged is sticky: once any input is Acknowledged, later
                            ' lower-ranked states cannot lower the group back to Confirmed.
                            If Not orderedGroupAAS = WELDAVIKAttachments.AlarmAnimationStates.Acknowledged Then
                                orderedGroupAAS = WELDAVIKAttachments.AlarmAnimationStates.Confirmed
                            End If
                    End Select
                End If
            Next
            Return orderedGroupAAS
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, _
                                                 "Fatal Error:" & ex.Message, _
                                                 weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Decides whether a Galaxy group's arm-action symbol should animate. The result is Animate
    ''' only when the requested action matches the group's current arm state: AllSet with DoSet,
    ''' AllUnset with DoUnset, or PartSet with DoPartSet. If either input is NotYetKnown, the result
    ''' is NotYetKnown.
    ''' </summary>
    Private Function GetGalaxyArmAnimationState(ByVal GalaxyGroupArmStatus As WELDAVIKAttachments.GalaxyArmStates, _
                                                ByVal GalaxyActiontype As WELDAVIKAttachments.GalaxyActionTypes) As WELDAVIKAttachments.GalaxyGroupArmAnimationStates
        Try
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            If GalaxyGroupArmStatus = WELDAVIKAttachments.GalaxyArmStates.NotYetKnown OrElse _
                GalaxyActiontype = WELDAVIKAttachments.GalaxyActionTypes.NotYetKnown Then
                Return WELDAVIKAttachments.GalaxyGroupArmAnimationStates.NotYetKnown
            End If
            Select Case GalaxyGroupArmStatus
                Case WELDAVIKAttachments.GalaxyArmStates.AllSet
                    If GalaxyActiontype = WELDAVIKAttachments.GalaxyActionTypes.DoSet Then
                        Return WELDAVIKAttachments.GalaxyGroupArmAnimationStates.Animate
                    End If
                    Return WELDAVIKAttachments.GalaxyGroupArmAnimationStates.NotAnimate
                Case WELDAVIKAttachments.GalaxyArmStates.AllUnset
                    If GalaxyActiontype = WELDAVIKAttachments.GalaxyActionTypes.DoUnset Then
                        Return WELDAVIKAttachments.GalaxyGroupArmAnimationStates.Animate
                    End If
                    Return WELDAVIKAttachments.GalaxyGroupArmAnimationStates.NotAnimate
                Case WELDAVIKAttachments.GalaxyArmStates.PartSet
                    If GalaxyActiontype = WELDAVIKAttachments.GalaxyActionTypes.DoPartSet Then
                        Return WELDAVIKAttachments.GalaxyGroupArmAnimationStates.Animate
                    End If
                    Return WELDAVIKAttachments.GalaxyGroupArmAnimationStates.NotAnimate
                ' Any arm state not listed above, such as a mixed or unexpected value, never
                ' animates.
                Case Else
                    Return WELDAVIKAttachments.GalaxyGroupArmAnimationStates.NotAnimate
            End Select
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, _
                                                 "Fatal Error:" & ex.Message, _
                                                 weldavikErrContext)
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Shows the given map image as the diagram model's background texture. A Nothing name or a
    ''' missing file is reported and the current background is left unchanged.
    ''' </summary>
    Private Sub SetMapAsBackground(ByVal MapName As String)
        Try
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            If MapName Is Nothing Then
                objComOper.SendErrorToAm5("0", _
                                             "No map found to be display!", _
                                             weldavikErrContext)
                Exit Sub
            End If
            ' The inner Try reports file-loading failures, such as an unreadable or invalid image,
            ' with a map-specific message. The outer Try reports anything else.
            Try
                If Not File.Exists(MapName) Then
                    objComOper.SendErrorToAm5("0", _
                                             "Map file not exists!", _
                                             weldavikErrContext)
                    Exit Sub
                End If
                diagram1.Model.BackgroundStyle.Type = FillStyleType.Texture
                ' Clamp draws the image once instead of tiling it across the model.
                diagram1.Model.BackgroundStyle.TextureWrapMode = Drawing2D.WrapMode.Clamp
                ' Backslashes in the stored path are converted to the platform's directory
                ' separator before loading.
                diagram1.Model.BackgroundStyle.Texture = Image.FromFile(MapName.Replace("\"c, IO.Path.DirectorySeparatorChar))
            Catch exFile As System.Exception
                objComOper.SendErrorToAm5(Marshal.GetHRForException(exFile).ToString, _
                                                     "Fatal Error:Map file not exists!" & exFile.Message, _
                                                     weldavikErrContext)
            End Try

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, _
                                                 "Fatal Error:" & ex.Message, _
                                                 weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the maps combo with the names from objMapDiagram.MapsList and selects the default map
    ''' name when at least one choice exists. When objMapDiagram or its list is Nothing, it only
    ''' shows a message box.
    ''' </summary>
    Private Sub FillMapsCombo()
        Dim i As Integer
        Dim maps As ArrayList
        Try
            'Get the list of maps from Amadeus5\WELDAVIK folder
            If Not objMapDiagram Is Nothing AndAlso _
                Not objMapDiagram.MapsList Is Nothing Then
                maps = objMapDiagram.MapsList
                For i = 0 To maps.Count - 1
                    biComboMaps.ChoiceList.Add(maps(i).ToString)
                Next i
                If biComboMaps.ChoiceList.Count > 0 Then
                    biComboMaps.TextBoxValue = objMapDiagram.GetDefaultMapName
                End If
            Else
                MsgBox("Amadeus5 Path Not Correct!")
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, _
                                                 "Fatal Error:" & ex.Message, _
                                                 weldavikErrContext)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the map chosen in the combo. diagram1 updates are suspended during the load, and the
    ''' Finally block always resumes them, even when LoadAnotherMap throws.
    ''' </summary>
    Private Sub biComboMaps_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles biComboMaps.Click
        Try
            Dim newMap As String = CType(sender, ComboBoxBarItem).TextBoxValue
            diagram1.BeginUpdate()
            LoadAnotherMap(newMap, True)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, _
                                                 "Fatal Error:" & ex.Message, _
                                                 weldavikErrContext)
        Finally
            ' The Finally work has its own Try so that a failure in EndUpdate or in applying the
            ' saved map properties is reported instead of escaping the event handler. The saved
            ' properties are applied even when the load failed.
            Try
                diagram1.EndUpdate()
                SetMapPropertiesByDBSavedValues(False)
            Catch ex As Exception
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, _
                                                     "Fatal Error:" & ex.Message, _
                                                     weldavikErrContext)
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Loads the current map's diagram and background and builds the model and layers on top of
    ''' them. Returns True on success. It returns False when LoadDiagramFile fails, and also after
    ''' an exception, because a Boolean function that ends without a Return gives False.
    ''' </summary>
    Private Function LoadDiagramAndSetBackground(Optional ByVal IsCalledFromStartup As Boolean = False) As Boolean
        Try
            ' Must run before LoadDiagramFile, which decides between the saved diagram and the
            ' empty template based on this field.
            isDiagramFileExists = objMapDiagram.IsDiagramFileExists()

            If Not LoadDiagramFile(IsCalledFromStartup) Then
                Return False
            End If

            biComboMaps.TextBoxValue = objMapDiagram.MapName
            SetMapAsBackground(objMapDiagram.FullMapFileName)

            objLogFile.WriteDashLineToTextFile()
            objLogFile.WriteLineToTextFile("Opening Map = " & objMapDiagram.MapName & "...")
            objLogFile.WriteDashLineToTextFile()

            SyncLock New Object
                ' The model is built from objDiagram, which LoadDiagramFile has just recreated for
                ' the loaded diagram, so it must come after the load.
                weldavikModel = New WELDAVIKModel(objDiagram, objAttachments, UserSocsArrList, UserServersArrList, SitesArrList, IsMultiSite(), objIni.SpreadServerName, objTranslation)
            End SyncLock

            ' Each newly opened map starts with the pan tool active and selection mode off.
            biPan.Checked = True
            biSelect.Checked = False
            SetActiveTool("PanTool")

            ' Layers depend on the freshly built weldavikModel, so this call has to follow its
            ' construction.
            objLayerDiagram.CreateLayers(weldavikModel)
            ' Search is disabled for maps whose file name starts with NETWORK_DIAGRAM.
            taskBarBoxSearch.Enabled = Not objMapDiagram.MapFileNameWithoutExtension.StartsWith(NETWORK_DIAGRAM)

            Return True

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, _
                                                 "Fatal Error:" & ex.Message, _
                                                 weldavikErrContext)
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Loads diagram1 from the map's saved diagram or, if there is none, from the empty diagram
    ''' template. It then sizes the model to the map image, recreates objDiagram, recomputes the
    ''' action permission and reattaches the overview control. When neither file exists, it restores
    ''' the previous map fields and returns False. Any exception also returns False.
    ''' </summary>
    Private Function LoadDiagramFile(ByVal IsCalledFromStartup As Boolean) As Boolean
        Try
            Try
                weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                If isDiagramFileExists Then
                    ' A failed load of the saved diagram is retried once. If the second attempt
                    ' also fails, the outer Catch reports it and returns False.
                    Try
                        diagram1.LoadBinary(objMapDiagram.FullDiagramName)
                    Catch ex As Exception
                        diagram1.LoadBinary(objMapDiagram.FullDiagramName)
                    End Try
                ElseIf File.Exists(objMapDiagram.EmptyDiagram) Then
                    diagram1.LoadBinary(objMapDiagram.EmptyDiagram)
                Else
                    MessageBox.Show("MapDiagram = '" + objMapDiagram.MapFileNameWithoutExtension + "' Not yet initilized, use Position Screen to Initialize the map.")
                    objComOper.SendErrorToAm5("0", _
                                             "EmptyDiagram.edd not found in Map folder!", _
                                             weldavikErrContext)
                    ' Restores objMapDiagram's previous map fields so that its state matches the
                    ' diagram still on screen.
                    objMapDiagram.BackPreviousMapFields()
                    Return False
                End If

                ' The map image is loaded into PictureBox1 so that its height and width can drive
                ' OptimizeMapSize on the next line.
                PictureBox1.Load(objMapDiagram.FullMapFileName.Replace("\"c, IO.Path.DirectorySeparatorChar))

                objMapDiagram.OptimizeMapSize(diagram1.Model, PictureBox1.Height, PictureBox1.Width)

                If diagram1.View.Grid.Visible Then
                    diagram1.View.Grid.Visible = False
                End If

                ' objDiagram is recreated after every load so that it wraps the diagram content
                ' just loaded.
                objDiagram = New WELDAVIKDiagram(diagram1)

                ' Actions are enabled only for users with read-write authorization whose
                ' authorization level also allows read-write mode on the active alarms screen in
                ' this map's mode. The value is computed before ControlAllScreenOptions runs.
                Me.prvShouldEnableActions = (UserAuthorization = WELDAVIKCommandLineAndAuthorization.UserAuthorizationTypes.ReadWriteAuthorization AndAlso _
                    objCommandLine.IsExistReadWriteScreenModeInAuthLevel(ACTIVE_ALARMS_SCREEN_ID, objMapDiagram.MapMode))

                ControlAllScreenOptions()

                ' The overview is detached and then given diagram1 again so that it shows the
                ' newly loaded diagram.
                overviewControl1.DetachDiagram()
                overviewControl1.Diagram = diagram1


                SplitContainerAdv3.SplitterDistance = 750

                Return True

            Catch ex As Exception
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, _
                                          "Fatal Error:" & ex.Message, _
                                          weldavikErrContext)
                Return False
            End Try
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Toggles the layers panel and the button's checked state together. When the panel is hidden,
    ''' the overview panel docks to fill the freed space. Showing the panel again does not reset
    ''' that Dock here.
    ''' </summary>
    Private Sub biLayers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles biLayers.Click
        Try
            biLayers.Checked = Not biLayers.Checked
            gpnlLayers.Visible = Not gpnlLayers.Visible
            If Not gpnlLayers.Visible Then
                gpnlOverview.Dock = DockStyle.Fill
            End If

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, _
                                                 "Fatal Error:" & ex.Message, _
                                                 weldavikErrContext)
        End Try
    End Sub


#Region " Layers Threads Management"
    ''' <summary>
    ''' Toggles the visibility of the clicked layer. The blink timer is turned off while the layer
    ''' changes and is turned back on in the Finally block, even if the change fails.
    ''' VisibleAlarmLayer runs before the toggle.
    ''' </summary>
    Private Sub lstvLayers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstvLayers.Click
        Try
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            If CType(sender, ListView).SelectedItems.Count > 0 Then
                TimerBlink.Enabled = False
                VisibleAlarmLayer()
                Try
                    ' Acts on the first selected item. Because hovering selects an item, this is
                    ' the item under the mouse.
                    With CType(sender, ListView).SelectedItems(0)
                        .Checked = Not CType(sender, ListView).SelectedItems(0).Checked
                        ' The item's Tag holds the layer ID. CLng throws if the Tag is not
                        ' numeric, and the inner Catch reports it.
                        Dim layerID As Long = CLng(.Tag)
                        ' State image 1 shows a checked layer and state image 0 an unchecked one,
                        ' so the icon follows the toggled Checked value.
                        .StateImageIndex = CInt(IIf(.Checked, 1, 0))
                        Me.Cursor = Cursors.WaitCursor
                        objLayerDiagram.ControlLayerVisibility( _
                                            layerID, _
                                            .Checked, _
                                            True)
                        Me.Cursor = Cursors.Default
                        RefreshDiagram()

                    End With
                Catch ex As Exception
                    objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, _
                                                 "Fatal Error:" & ex.Message, _
                                                 weldavikErrContext)
                Finally
                    TimerBlink.Enabled = True
                End Try
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, _
                                                 "Fatal Error:" & ex.Message, _
                                                 weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Hovering focuses and selects the item, which lets a single click in lstvLayers_Click act on
    ''' the hovered layer.
    ''' </summary>
    Private Sub lstvLayers_ItemMouseHover(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ListViewItemMouseHoverEventArgs) Handles lstvLayers.ItemMouseHover
        Try
            e.Item.Focused = True
            e.Item.Selected = True
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, _
                                                 "Fatal Error:" & ex.Message, _
                                                 weldavikErrContext)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Mirrors a tree selection in the diagram. A Model tag is ignored. A Node tag is selected in
    ''' diagram1 only when it is visible and its root is diagram1's model, and the existing
    ''' selection is cleared first through UnselectSymbolsIfNecessary.
    ''' </summary>
    Private Sub m_documentExplorer_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        Dim selectedNode As Node
        Try
            If TypeOf (e.Node.Tag) Is Model Then
            ElseIf TypeOf (e.Node.Tag) Is Node Then
                selectedNode = CType(IIf(TypeOf (e.Node.Tag) Is Node, e.Node.Tag, Nothing), Node)

                If Not selectedNode Is Nothing AndAlso selectedNode.Visible AndAlso selectedNode.Root.Equals(Me.diagram1.Model) Then
                    UnselectSymbolsIfNecessary()
                    Me.diagram1.View.SelectionList.Add( _
                    CType(IIf(TypeOf (e.Node.Tag) Is Node, e.Node.Tag, Nothing), Node))

                End If
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, _
                                                 "Fatal Error:" & ex.Message, _
                                                 weldavikErrContext)
        End Try
    End Sub

End Class
