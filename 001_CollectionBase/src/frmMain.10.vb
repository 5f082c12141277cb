' Handles the map-and-alarm screen: it translates captions, restores layer check boxes, hit-tests
' diagram symbols under the mouse, runs a symbol's configured action, switches maps, manages the
' new-alarm blink thread and refreshes symbols whose I/O state changed. The methods share form
' state: selectedWELDAVIKNode, the diagram's layers (layer 0 decides whether the blink thread is
' needed), the blink timer and objMapDiagram's current map. ActivateExecuteOption reaches
' LoadAnotherMap for map jumps, and StopThread and RedefineDeadThread both depend on layer 0's
' node count. Each method catches its own exceptions and sends them through
' objComOper.SendErrorToAm5, so callers get no exception, and a failed function returns False.
Option Strict Off
Option Explicit On

Imports WIN_Helpers.HelperFunctions
Imports ComOper.Utility
Imports DotNetTools
Imports COMMON_Declarations.TypeDefinitions
Imports System.ComponentModel
Imports System.Text
Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Threading
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Grouping
Imports WIN_Helpers

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when the map holds a door or input symbol and a row selection succeeds on
    ''' the doors layer or, failing that, on the inputs layer. OrElse means the inputs layer is not
    ''' tried once the doors layer succeeds. An exception falls through to the end and returns
    ''' False.
    ''' </summary>
    Private Function IsAlarmedSymbolInCurrentMapSelected() As Boolean
        Try

            If IsExistInputOrDoorSymbolInMap() Then
                Return (SelectSymbolForRowID(ModelDoorsLayer) OrElse SelectSymbolForRowID(ModelInputsLayer))
            Else
                Return False
            End If
        Catch ex As Exception
            ' The error context is the shared message prefix plus this method's name, taken by
            ' reflection, and the exception's HRESULT is sent as the error code string.
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Copies the saved profile flags into the layer list by fixed position: doors, inputs,
    ''' outputs, cameras. With fewer than four items the indexer throws, the error is reported, and
    ''' only the earlier items keep their new state.
    ''' </summary>
    Private Sub SetUserProfileLayersValue()
        Try
            With objUserProfile
                lstvLayers.Items(0).Checked = .IsDoorsLayerVisible
                lstvLayers.Items(1).Checked = .IsInputsLayerVisible
                lstvLayers.Items(2).Checked = .IsOutputsLayerVisible
                lstvLayers.Items(3).Checked = .IsCamerasLayerVisible
            End With
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    Private Sub VisibleAlarmLayer()
        Try
            ' The first node's visibility stands in for the whole layer. The layer is shown only
            ' when layer 0 exists, holds at least one node and that node is hidden. An empty layer
            ' 0 is left alone.
            If diagram1.Model.Layers.Count > 0 AndAlso diagram1.Model.Layers(0).Count > 0 AndAlso Not diagram1.Model.Layers(0).Nodes(0).Visible Then
                ' The model change is wrapped in BeginUpdate/EndUpdate so the diagram redraws once
                ' after the change.
                diagram1.Model.BeginUpdate()
                diagram1.Model.Layers(0).Visible = True
                diagram1.Model.EndUpdate()
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    Private Sub MoveToFirstGridRecord()
        Try
            ' An empty grid returns at once, so Records(0) is never indexed when there are no
            ' records.
            If gridAlarms.Table.Records.Count = 0 Then
                Exit Sub
            End If

            gridAlarms.Table.Records(0).SetCurrent()
            ' Runs after SetCurrent, so it works with the first record as the current one.
            SetSelectedRowFields()
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' translating the openning form.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TranslateMe()
        ' Captions come from two sources: the Translation object built here, looked up by key and
        ' section, and the shared objTranslation constants. An exception partway through leaves
        ' all later captions untranslated.
        Try
            Dim res As New DotNetTools.Translation(uniqueConnectionParam, objIni.Language, objIni.appName)
            Me.Text = res.GetString("frmLOG", "Field", "", "frmLOG")

            ' The status-bar counters get translated tooltips only. Their text is set elsewhere.
            sbiNumOfActiveAlarms.Tooltip = res.GetString("ID_NbActiveAlarm", "Field", "", "Menu")
            sbiNumOfAcknowledgedAlarms.Tooltip = res.GetString("ID_NbAckAlarm", "Field", "", "Menu")

            btnSearch.Text = objTranslation.SEARCH_TEXT
            lblSearchType.Text = objTranslation.SEARCH_TYPE
            lblSearchName.Text = objTranslation.SEARCH_NAME

            biConfirmAll.Text = objTranslation.BI_CONFIRM_ALL
            biConfirmAll.Tooltip = objTranslation.BI_CONFIRM_ALL

            ' Header texts are set by column index 0 to 3. Reordering the table descriptor's
            ' columns would put these headers on the wrong columns.
            gridAlarms.TableDescriptor.Columns(0).HeaderText = objTranslation.GRID_INPUT_NAME_HEADER
            gridAlarms.TableDescriptor.Columns(1).HeaderText = objTranslation.GRID_DATE_HEADER
            gridAlarms.TableDescriptor.Columns(2).HeaderText = objTranslation.GRID_PRIORITY_HEADER
            gridAlarms.TableDescriptor.Columns(3).HeaderText = objTranslation.GRID_ALARM_TYPE_HEADER

            ' One lookup feeds each group of menu items. The first item is translated, and its
            ' sibling items in the door, input and grid menus copy its text, so they always match.
            miDoorAcknowledge.Text = res.GetString("ComACK", "Field", "", "FrmLOG")
            miInputAcknowledge.Text = miDoorAcknowledge.Text
            miGridAcknowledge.Text = miDoorAcknowledge.Text
            miDoorAcknowledge.Text = miDoorAcknowledge.Text

            miDoorConfirm.Text = res.GetString("ComCON", "Field", "", "FrmLOG")
            miInputConfirm.Text = miDoorConfirm.Text
            miGridConfirm.Text = miDoorConfirm.Text
            miDoorConfirm.Text = miDoorConfirm.Text

            miInputReturnToNormalMode.Text = res.GetString("ID_ActivateInput", "Field", "", "FrmLOG")
            miGridReturnToNormalMode.Text = miInputReturnToNormalMode.Text
            biReturnToNormalMode.Text = miInputReturnToNormalMode.Text
            miDoorReturnInputToNormalMode.Text = miInputReturnToNormalMode.Text

            ' The deactivate-input caption is read once into the bar item. The grid, input and
            ' door menu items then copy it.
            biInputDeactivation.Text = res.GetString("ID_DeactivateInput", "Field", "", "frmLOG")
            miGridInputDeactivation.Text = biInputDeactivation.Text
            miInputDeactivation.Text = biInputDeactivation.Text
            miDoorInputDeactivation.Text = biInputDeactivation.Text

            biReturnRelayToNormalMode.Text = res.GetString("ID_RelayNormal", "Field", "", "frmLOG")
            miOutputReturnToNormalMode.Text = biReturnRelayToNormalMode.Text
            miDoorReturnOutputToNormalMode.Text = biReturnRelayToNormalMode.Text

            biConstantOn.Text = res.GetString("ID_RelayConstantON", "Field", "", "FrmLOG")
            miOutputActivateContinuously.Text = biConstantOn.Text
            miDoorActivateOutputContinuously.Text = biConstantOn.Text

            biConstantOff.Text = res.GetString("ID_RelayConstantOFF", "Field", "", "FrmLOG")
            miOutputDeactivateContinuously.Text = biConstantOff.Text
            miDoorDeactivateOutputContinuously.Text = biConstantOff.Text

            miInputOpenProperties.Text = res.GetString("ID_OpenInput", "Field", "", "FrmLOG")
            miGridOpenInputProperty.Text = miInputOpenProperties.Text
            biOpenProperties.Text = miInputOpenProperties.Text
            miOutputOpenProperties.Text = res.GetString("ID_OpenOutput", "Field", "", "FrmLOG")
            biOpenRelayProperties.Text = miOutputOpenProperties.Text
            miMapOpenProperties.Text = res.GetString("ID_OpenMap", "Field", "", "FrmLOG")
            glblInstruction.Text = res.GetString("Label1", "Field", "", "FrmLOG")

            biRefresh.Text = res.GetString("ID_RefreshNow", "Field", "", "FrmLOG")
            ' The same key is looked up twice so the status-bar item and the text bar item show
            ' the same title.
            sbiLastRefreshTime.Text = res.GetString("ID_RefreshDateTitle", "Field", "", "FrmLOG")
            txtBarItemLastRefreshTime.Text = res.GetString("ID_RefreshDateTitle", "Field", "", "FrmLOG")
            sbiMap.Text = res.GetString("sbiMap", "Field", "", "FrmLOG")
            pbiView.Text = res.GetString("pbiView", "Field", "", "FrmLOG")
            biLayers.Text = res.GetString("biLayers", "Field", "", "FrmLOG")
            biAlarmTable.Text = res.GetString("biAlarmTable", "Field", "", "FrmLOG")
            pbiActions.Text = res.GetString("pbiActions", "Field", "", "FrmLOG")

            ' The caption is looked up under the key as written. The door and output menu items
            ' reuse it.
            biActivateRelayForXSeconds.Text = res.GetString("biActivateRelayFor4Seconds", "Field", "", "FrmLOG")
            miOutputActivateDuring.Text = biActivateRelayForXSeconds.Text
            miDoorActivateOutputDuring.Text = biActivateRelayForXSeconds.Text

            miInputsGroupOpenProperties.Text = res.GetString("miOpenInputsGroupProperties", "Field", "", "FrmLOG")
            biOpenReaderProperties.Text = res.GetString("biOpenReaderProperties", "Field", "", "FrmLOG")
            miDoorOpenReaderProperty.Text = biOpenReaderProperties.Text
            biOpenControllerProperties.Text = res.GetString("biOpenControllerProperties", "Field", "", "FrmLOG")
            miControllerOpenProperties.Text = biOpenControllerProperties.Text
            biOpenCameraProperties.Text = res.GetString("biOpenCameraProperties", "Field", "", "FrmLOG")
            miCameraOpenProperties.Text = biOpenCameraProperties.Text

            biOpenNetworkProperties.Text = res.GetString("biOpenNetworkProperties", "Field", "", "FrmLOG")
            miNetworkOpenProperties.Text = biOpenNetworkProperties.Text

            miCameraActivate.Text = res.GetString("miActivateCamera", "Field", "", "FrmLOG")
            biAutoSelectLastAlarm.Text = res.GetString("biAutoSelectLastAlarm", "Field", "", "FrmLOG")

            biSelect.Text = res.GetString("biSelect", "Field", "", "FrmLOG")
            biPan.Text = res.GetString("biPan", "Field", "", "FrmLOG")
            biZoom.Text = res.GetString("biZoom", "Field", "", "FrmLOG")
            cboMagnification.Text = res.GetString("cboBarItemMagnification", "Field", "", "FrmLOG")
            biPanAndZoom.Text = res.GetString("biPanAndZoom", "Field", "", "FrmLOG")

            miMapOpen.Text = res.GetString("miOpenMap", "Field", "", "FrmLOG")
            miFreeDoubleClickOption.Text = res.GetString("miExecuteOption", "Field", "", "FrmLOG")

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Works in two stages. The first Select overwrites the node's ExecuteType for cameras, map
    ''' icons, inputs groups and controllers, so those types ignore any configured action. Doors,
    ''' inputs, relays and other types keep what they have. The second Select dispatches on the
    ''' resulting ExecuteType. Example: a controller symbol becomes OpenPropertiesScreen, then opens
    ''' "ID_Controllers" with its ComponentID.
    ''' </summary>
    Private Sub ActivateExecuteOption()
        Try
            ' With no selected node there is nothing to run.
            If selectedWELDAVIKNode Is Nothing Then Exit Sub
            With selectedWELDAVIKNode
                Select Case .SymbolType
                    Case WELDAVIKPositionSymbol.SymbolTypes.Camara
                        .ExecuteType = WELDAVIKPositionSymbol.ExecuteTypes.ActivateCamera
                    Case WELDAVIKPositionSymbol.SymbolTypes.MapIcon
                        .ExecuteType = WELDAVIKPositionSymbol.ExecuteTypes.SelectMap
                    Case WELDAVIKPositionSymbol.SymbolTypes.InputsGroup
                        .ExecuteType = WELDAVIKPositionSymbol.ExecuteTypes.OpenPropertiesScreen
                    Case WELDAVIKPositionSymbol.SymbolTypes.Controller
                        .ExecuteType = WELDAVIKPositionSymbol.ExecuteTypes.OpenPropertiesScreen
                End Select

                ' The action, camera and process cases hand the node's ExecuteObjID to
                ' prvObjComOper. The properties case uses ComponentID instead.
                Select Case .ExecuteType
                    Case WELDAVIKPositionSymbol.ExecuteTypes.ActivateAction
                        prvObjComOper.ExecuteAction(.ExecuteObjID)
                    Case WELDAVIKPositionSymbol.ExecuteTypes.ActivateCamera
                        prvObjComOper.PreviewVideo(.ExecuteObjID)
                    Case WELDAVIKPositionSymbol.ExecuteTypes.ActivateProcess
                        prvObjComOper.ExecuteProcess(.ExecuteObjID)
                    Case WELDAVIKPositionSymbol.ExecuteTypes.SelectMap
                        'jmp to anoter map
                        Dim success As Boolean
                        ' ExecuteObjID holds the target map name. Its extension is stripped before
                        ' loading. False stops the current map's properties from being saved
                        ' first. Diagram updates are suspended around the load, and the
                        ' database-saved view properties are applied only when the load reports
                        ' success.
                        diagram1.BeginUpdate()
                        success = LoadAnotherMap(objMapDiagram.GetMapWithoutExtension(.ExecuteObjID), False)
                        diagram1.EndUpdate()
                        If success Then SetMapPropertiesByDBSavedValues(False)
                    Case WELDAVIKPositionSymbol.ExecuteTypes.OpenPropertiesScreen
                        ' Each symbol type maps to a fixed screen key passed with its ComponentID.
                        ' Types not listed open nothing.
                        Select Case .SymbolType
                            Case WELDAVIKPositionSymbol.SymbolTypes.Door
                                prvObjComOper.OpenScreen("ID_Reader", .ComponentID)
                            Case WELDAVIKPositionSymbol.SymbolTypes.Inputs
                                prvObjComOper.OpenScreen("ID_Input", .ComponentID)
                            Case WELDAVIKPositionSymbol.SymbolTypes.Relay
                                prvObjComOper.OpenScreen("ID_Output", .ComponentID)
                            Case WELDAVIKPositionSymbol.SymbolTypes.Controller
                                prvObjComOper.OpenScreen("ID_Controllers", .ComponentID)
                            Case WELDAVIKPositionSymbol.SymbolTypes.Camara
                                prvObjComOper.OpenScreen("ID_Camera", .ComponentID)
                            Case WELDAVIKPositionSymbol.SymbolTypes.NetworkAmNet
                                prvObjComOper.OpenScreen("ID_Network", .ComponentID)
                            Case WELDAVIKPositionSymbol.SymbolTypes.InputsGroup
                                prvObjComOper.OpenScreen("ID_InputGroup", .ComponentID)
                            Case WELDAVIKPositionSymbol.SymbolTypes.MapIcon
                                prvObjComOper.OpenScreen("ID_Maps", .ComponentID)
                        End Select
                    ' Explicit no-op. Any ExecuteType without a case also does nothing.
                    Case WELDAVIKPositionSymbol.ExecuteTypes.[Nothing]
                        'do nothing
                End Select
            End With
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Hit-tests the diagram at MouseLocation. It returns the diagram node and, for tagged symbols,
    ''' the matching WELDAVIKNode through the ByRef arguments. Both outputs are cleared first, so an
    ''' early False return never leaves stale values from an earlier call.
    ''' </summary>
    Private Function GetDDSNodeAtPoint(ByVal MouseLocation As Point, ByRef SelectedWELDAVIKNode As WELDAVIKNode, ByRef SelectedNode As Node) As Boolean
        Dim FoundVisibleNode As Integer
        Dim AttachID As Long
        Dim NodeName As String = Nothing
        Dim SelectedWELDAVIKNodeParent As WELDAVIKNode
        Dim ChildSymbolFoundInsteadOfParent As Node
        Dim weldavikNodesCollection As NodeCollection

        Try
            SelectedWELDAVIKNode = Nothing
            SelectedNode = Nothing
            Dim nodesAtPoint As NodeCollection = diagram1.Controller.GetNodesAtPoint(MouseLocation)

            ' Nothing under the point, or a first node with an empty name, counts as no hit.
            If nodesAtPoint Is Nothing OrElse nodesAtPoint.Count = 0 _
                OrElse nodesAtPoint(0).Name = "" _
                OrElse nodesAtPoint(0) Is Nothing AndAlso nodesAtPoint(1) Is Nothing Then
                Return False
            End If

            SelectedNode = nodesAtPoint(0)
            'If the user didn't select the highest symbol in the point mouse (infragistics thinks the out layer symbol is the highest
            'one) according to whether the outputs layer is visible or not
            'or the symbol is the highest but belongs to different symbols collection as the cameras and input group records (each one is in a different table)
            'and we need to find the visible one (in case of outputs or the input group symbol when the inputs collection is visible it will return the inputs symbol at top)
            'then search for the symbol which was selected and is visible
            'The image symbols are sorted according to layer. Therefore, for example, the cameras layer symbols will always be before the door symbols because 
            'the cameras layer is before the doors layer in the layers collection. This is why, when we find the first camera or inputs group symbol that is located 
            'at point (x, y), the first symbol in the list is not relevant to the point. We need to find the first door symbol at this point.
            FoundVisibleNode = 1
            ' Walks forward from index 1 while the current candidate has no Tag or is a
            ' state-overlay symbol. Because AndAlso binds tighter than OrElse, the Tag-below-10
            ' test applies only to "Forced" names, and the other prefixes match at any Tag.
            ' Nothing entries are skipped but still advance the index. Example: [RelayOn_x, Door_5
            ' with Tag 12] stops at Door_5. If the list runs out first, the last overlay found
            ' stays selected.
            While FoundVisibleNode < nodesAtPoint.Count AndAlso (SelectedNode.Tag Is Nothing OrElse CLng(SelectedNode.Tag) < 10 AndAlso SelectedNode.Name.StartsWith("Forced") OrElse _
                                                                    SelectedNode.Name.StartsWith("LeftOpenTooLong") OrElse _
                                                                    SelectedNode.Name.StartsWith("Acknowledged") OrElse _
                                                                    SelectedNode.Name.StartsWith("RelayOn") OrElse _
                                                                    SelectedNode.Name.StartsWith("RelayAlwaysOpen") OrElse _
                                                                    SelectedNode.Name.StartsWith("RelayAlwaysClosed") OrElse _
                                                                    SelectedNode.Name.StartsWith("NotActive") OrElse _
                                                                    SelectedNode.Name.StartsWith("CommError"))
                If Not nodesAtPoint(FoundVisibleNode) Is Nothing Then
                    SelectedNode = nodesAtPoint(FoundVisibleNode)
                End If
                FoundVisibleNode = FoundVisibleNode + 1
            End While
            ' An unnamed symbol after the walk is treated as no hit.
            If SelectedNode Is Nothing OrElse SelectedNode.Name = "" Then
                Return False
            End If
            ' A Tag that is Nothing or not above zero marks a plain drawing symbol. Only its
            ' visibility is returned, and SelectedWELDAVIKNode stays Nothing. A non-numeric Tag
            ' makes CLng throw, which ends in the Catch with a False result.
            If SelectedNode.Tag Is Nothing OrElse CLng(SelectedNode.Tag) <= 0 Then
                'the symbol is a normal symbol
                Return SelectedNode.Visible
            End If
            ' A direct lookup is tried first. If it fails, the attachment name is split into a
            ' position ID and a name. The second lookup runs only for a positive ID and a
            ' non-Nothing name.
            SelectedWELDAVIKNode = GetSelectedWELDAVIKNode(SelectedNode)
            If SelectedWELDAVIKNode Is Nothing AndAlso Not SelectedNode Is Nothing Then
                NodeName = Nothing
                objAttachments.GetPositionIDAndNameFromAttachName(SelectedNode, AttachID, NodeName)
                If AttachID > 0 AndAlso Not NodeName Is Nothing Then
                    SelectedWELDAVIKNode = GetSelectedWELDAVIKNodeByNameAndID(NodeName, AttachID)
                End If
            End If
            ' For an inputs-group hit, the second-to-last node is checked first, then the
            ' third-to-last. The first visible one replaces the result, even when its own lookup
            ' returns Nothing. Example: with 4 nodes, index 2 visible wins. If index 2 is hidden
            ' and index 1 is visible, index 1 is used.
            If Not SelectedWELDAVIKNode Is Nothing AndAlso SelectedWELDAVIKNode.SymbolType = WELDAVIKPositionSymbol.SymbolTypes.InputsGroup Then
                'the three last symbols are the inputs group symbol and if the inputs layer is visible then the inputs group layer is the third 
                'from bottom symbol and the inputs layer symbol will be on the top. Therefore returning the WELDAVIKNode of the inputs layer symbol 
                'would be incorrect on Doubleclick
                If nodesAtPoint.Count > 1 AndAlso nodesAtPoint(nodesAtPoint.Count - 2).Visible OrElse _
                    nodesAtPoint.Count > 2 AndAlso nodesAtPoint(nodesAtPoint.Count - 3).Visible Then
                    If nodesAtPoint(nodesAtPoint.Count - 2).Visible Then
                        ChildSymbolFoundInsteadOfParent = nodesAtPoint(nodesAtPoint.Count - 2)
                    Else
                        ChildSymbolFoundInsteadOfParent = nodesAtPoint(nodesAtPoint.Count - 3)
                    End If
                    SelectedWELDAVIKNodeParent = GetSelectedWELDAVIKNode(ChildSymbolFoundInsteadOfParent)
                    SelectedWELDAVIKNode = SelectedWELDAVIKNodeParent
                End If
            End If
            ' Reaching the end returns True. A failure in the name lookup on weldavikNodes goes to
            ' the Catch instead and yields False.
            weldavikNodesCollection = New NodeCollection
            weldavikNodesCollection = weldavikModel.weldavikNodes
            Dim diagramNode As Node = weldavikNodesCollection(SelectedNode.Name)
            Return True
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Function

    Private Sub ShowLastAlarmSelectionTooltip()
        Try
            ' Builds "<current mode> - <mode text>. <click to change>", choosing the mode text
            ' from the check state.
            Dim tooltipStartsWith As String = objTranslation.CURRENT_MODE & " - "
            With biAutoSelectLastAlarm
                If .Checked Then
                    .Tooltip = tooltipStartsWith & objTranslation.AUTO_SELECT_LAST_ALARM & ". " & objTranslation.CLICK_TO_CHANGE
                Else
                    .Tooltip = tooltipStartsWith & objTranslation.REMAIN_ON_SELECTED_ALARM & ". " & objTranslation.CLICK_TO_CHANGE
                End If
                ' The form-level AutoSelectLastAlarm flag mirrors the button so other code can
                ' read the mode without the control.
                AutoSelectLastAlarm = .Checked
                ' When auto-select is on, the first sort column is forced to the alarm date in
                ' descending order, so the newest alarm sorts first. If the grid has no sort
                ' column, the sort is left untouched.
                If .Checked AndAlso gridAlarms.TableControl.TableDescriptor.SortedColumns.Count > 0 Then
                    gridAlarms.TableControl.TableDescriptor.SortedColumns(0).Name = ALARM_DATE
                    gridAlarms.TableControl.TableDescriptor.SortedColumns(0).SortDirection = ListSortDirection.Descending
                End If
            End With
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the selected map from the avaliable maps.
    ''' </summary>
    ''' <remarks></remarks>
    Private Function LoadAnotherMap(ByVal MapName As String, ByVal ShouldSaveMapPropertiesInMapTable As Boolean) As Boolean
        ' Only SOC is shown afterwards. The other values are out-parameters the profile call
        ' requires.
        Dim SOC As Long
        Dim TimeZone As Long
        Dim Magnify As Long
        Dim IsUseIPForReader As Long
        Dim IsUseIPForDPU As Long

        Try
            ' The context is set once at the start, so the Catch and the Finally both report under
            ' this method's name without recomputing it.
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name

            ' A Nothing name marks the user as not authorized and returns False. The Finally still
            ' runs on this early return, so the blink timer is re-enabled and the cursor reset.
            If MapName Is Nothing Then
                UserAuthorization = WELDAVIKCommandLineAndAuthorization.UserAuthorizationTypes.NotAuthorized
                Return False
            End If
            ' The current map's properties are saved under its own ID before the switch replaces
            ' objMapDiagram's fields.
            If ShouldSaveMapPropertiesInMapTable Then SaveMapPropertiesInMapTable(objMapDiagram.MapID)
            Me.Cursor = Cursors.WaitCursor
            ' Blinking is paused while the map is swapped. The Finally turns it back on for every
            ' exit path, including Returns and exceptions.
            TimerBlink.Enabled = False
            ' If the requested map cannot be set, the previous map's fields are restored and that
            ' map is loaded again. When that fallback works, the method goes on and can return
            ' True even though the requested map was not loaded.
            If Not SetANewMap(MapName) Then
                objComOper.SendErrorToAm5("0", "Map = " & MapName & " not exist!", weldavikErrContext)
                'return to previous selected map.
                objMapDiagram.BackPreviousMapFields()
                Dim PreviousMapName As String = objMapDiagram.MapName
                If Not SetANewMap(PreviousMapName) Then
                    objComOper.SendErrorToAm5("0", "Map = " & PreviousMapName & " not exist!", weldavikErrContext)
                    Return False 'not expected to failed here.
                End If
            End If
            ' The order matters: the diagram and background load first, then the controller
            ' communication data for the map's SOC and site mode, and only then are symbols and
            ' new-alarm attachments put into the layers.
            If Not LoadDiagramAndSetBackground(False) Then Return False
            objCTRLComm.LoadCTRLCommDtb(objMapDiagram.MapSOC, IsMultiSite())
            InsertSymbolsAndNewAlarmAttachmentsIntoLayers()
            If objUserProfile.GetMapPropertiesFromMapTable(objMapDiagram.MapID, SOC, TimeZone, IsUseIPForReader, IsUseIPForDPU, Magnify) Then
                ' The SOC out-value is shown as a percentage, for example 75 becomes "75%".
                cboMagnification.TextBoxValue = SOC.ToString & "%"

                ' The search lists are rebuilt for the new map only when its properties were read
                ' and a search object exists. Otherwise the old map's names stay in the search
                ' box.
                If Not objSearchSymbol Is Nothing Then
                    componentNamesArrList = objSearchSymbol.GetcomponentNamesList(objTranslation.ALL_TYPES, objLayerDiagram)
                    cboSearchName.AutoCompleteControl.DataSource = componentNamesArrList
                    cboSearchName.Text = ""
                    cboSearchType.ListBox.Text = objTranslation.ALL_TYPES
                End If
            End If
            Return True
        Catch ex As Exception
            ' An exception is reported and the function returns False. The Finally still restores
            ' the timer and cursor.
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
            Try
                TimerBlink.Enabled = True
                Me.Cursor = Cursors.Default
            Catch ex As Exception
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End Try
        End Try
    End Function

    Private Sub RedefineDeadThread()
        Try
            If diagram1.Model.Layers Is Nothing OrElse diagram1.Model.Layers(0) Is Nothing Then Exit Sub
            ' A restart is needed only while layer 0 holds nodes and the blink thread is missing
            ' or has ended. An empty layer 0 leaves the thread alone.
            If diagram1.Model.Layers(0).Count > 0 Then
                If prvThreadNewAlarm Is Nothing OrElse Not prvThreadNewAlarm.IsAlive Then
                    BlinkNewAlarmLayerThread(True, True)
                End If
            Else
                'the thread is defined dynamically. no need to kill the thread even if aborted
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    Private Sub StopThread()
        Try
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            ' The layer is cleared only while the blink thread is alive and layer 0 has nodes.
            ' Once it is emptied, RedefineDeadThread's node-count check no longer restarts the
            ' thread.
            If (Not prvThreadNewAlarm Is Nothing) AndAlso prvThreadNewAlarm.IsAlive AndAlso (diagram1.Model.Layers(0).Count > 0) Then
                ' The diagram is refreshed before layer 0 is cleared, and then made visible again.
                RefreshDiagram()
                diagram1.Model.Layers(0).RemoveAll()
                diagram1.Visible = True
            End If
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes symbols whose I/O state changed, and does nothing for a Nothing or empty layer.
    ''' The layer must be a WELDAVIKOutputLayer. Any other type fails the cast below, the error is
    ''' reported, and the remaining entries are left unprocessed.
    ''' </summary>
    Private Sub UpdateComponentsWithIOInfo(ByVal weldavikLayer1 As WELDAVIKLayer)
        Dim Entry As DictionaryEntry
        Dim IOComponentID As String
        Dim arrName As ArrayList
        Dim symbolNode As WELDAVIKNode
        Dim IsOpenCloseTooLongSymbol As Boolean

        Try
            weldavikErrContext = messageWELDAVIKErrContext & MethodBase.GetCurrentMethod().Name
            ' A Nothing or empty layer exits before the changed-I/O collection is read.
            If weldavikLayer1 Is Nothing OrElse weldavikLayer1.weldavikNodes.Count = 0 Then
                Exit Sub
            End If
            ' Each changed entry is keyed as its value plus "_M_" plus the current diagram file
            ' name without extension. For example, value 17 with Floor1.dgm gives "17_M_Floor1".
            ' Keys missing from dbSymbolNamesCollection are skipped.
            For Each Entry In prvObjComOper.objIOXML.changedIOCollection
                IOComponentID = Entry.Value & "_M_" & System.IO.Path.GetFileNameWithoutExtension(objMapDiagram.DiagramFileName)
                If dbSymbolNamesCollection.ContainsKey(IOComponentID) Then
                    arrName = dbSymbolNamesCollection(IOComponentID)
                    ' One component can appear as several symbols on the map. Each listed ID is
                    ' looked up in this layer, and IDs not in the layer are skipped.
                    For Each symbolID As String In arrName
                        symbolNode = weldavikLayer1.weldavikNodes(symbolID)
                        If Not symbolNode Is Nothing Then
                            ' The open/close state is set before the animation, so the animation
                            ' runs on the updated state.
                            SetSymbolOpenCloseState(symbolNode, IsOpenCloseTooLongSymbol, False)
                            With symbolNode
                                .AnimateSymbolByAppending(biAutoSelectLastAlarm.Checked)
                                ' This cast is where a layer of another type fails, as the summary
                                ' above describes.
                                CType(weldavikLayer1, WELDAVIKOutputLayer).HideOpenOrCloseLayerOffSymbol(symbolNode)
                                ' Zoom-based visibility is applied only while the layer is shown,
                                ' so symbols on a hidden layer keep their current visibility.
                                If weldavikLayer1.Visible Then .ControlSymbolVisibilityByZoomValue(MagnificationValue)
                            End With
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub


End Class
