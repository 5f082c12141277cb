' Refreshes the map symbols on each diagram layer from live state and selects symbols on request.
' The live state comes from the actual-mode collection, active alarms, the Galaxy external table
' and controller communication state. Each updater walks a layer's nodes in the same order: set
' the node's state, prepare its attachments, apply zoom-based visibility only if the layer is
' visible, then animate. Forced and left-open-too-long door and input alarms are gathered into the
' shared arrListAlarmed, which InsertSymbolsAndNewAlarmAttachmentsIntoLayers hands to the layer
' diagram once the layers are built. Every method catches its own exceptions and reports them
' through SendErrorToAm5, with ddsErrContext naming the method.
#Region "Imports"
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Controls

Imports DigitalDiagram.Constants
Imports DigitalDiagram.Node
Imports DigitalDiagram.Model
Imports DigitalDiagram.Diagram
Imports DigitalDiagram.ComOper
Imports DigitalDiagram.Attachments
Imports DigitalDiagram.ControllersComm
#End Region

#Region "frmMain"
Partial Public Class frmMain
    Inherits Form

#Region "frmMain Variables"

    ''' <summary>
    ''' Read-only alias for weldavikModel, so every read returns whatever that field holds at the
    ''' time. The code below reaches the model's node collection and objGalaxy through this one
    ''' name.
    ''' </summary>
    Private ReadOnly Property ddsModel() As DDSModel
        Get
            Return weldavikModel
        End Get
    End Property

#End Region

#Region "Update Layer Nodes First Time"
    ''' <summary>
    ''' For each actual-mode entry, builds a component name and looks up the attach names recorded
    ''' for it in dbSymbolNamesCollection. It then sets the on/off state of each matching node in
    ''' the layer and animates it.
    ''' </summary>
    Private Sub UpdateComponentsWithActualModeInfo(ByVal ddsLayer1 As DDSLayer)
        Try
            ' The error context is set before any work here, so a report raised from the Catch
            ' names this method.
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            ' A missing or empty layer has nothing to update, so the method returns before
            ' touching the actual-mode collection.
            If ddsLayer1 Is Nothing OrElse ddsLayer1.ddsNodes.Count = 0 Then Exit Sub

            Dim dctEntry As DictionaryEntry
            Dim prCRealCode As DictionaryEntry
            For Each dctEntry In prvObjComOper.objActualModeXML.ActualModeCollection
                prCRealCode = dctEntry
                ' The key loses its first three characters and is wrapped as "O_<rest>_M_<diagram
                ' file name without extension>". For example, key "ABC12" with diagram file
                ' "C:\maps\Floor1.dds" gives "O_12_M_Floor1". A key shorter than three characters
                ' makes Substring throw, which ends the whole pass in the Catch.
                Dim componentName As String = "O_" & prCRealCode.Key.ToString.Substring(3) & "_M_" & System.IO.Path.GetFileNameWithoutExtension(objMapDiagram.DiagramFileName)
                If dbSymbolNamesCollection.ContainsKey(componentName) Then
                    Dim alAttachNodes As ArrayList = CType(dbSymbolNamesCollection(componentName), ArrayList)
                    For Each strAttachName As String In alAttachNodes
                        ' Attach names not present in this layer give no node and are skipped by
                        ' the Nothing test below.
                        Dim ddsNode1 As DDSNode = CType(ddsLayer1.ddsNodes.Item(strAttachName), DDSNode)
                        If Not ddsNode1 Is Nothing Then

                            Dim isSymbolHasForceAnimation As Boolean
                            ' The on/off state is set before animation, so
                            ' AnimateSymbolByAppending draws the node with its new state.
                            SetSymbolConstantOnOffState(ddsNode1, isSymbolHasForceAnimation)

                            With ddsNode1
                                .AnimateSymbolByAppending(biAutoSelectLastAlarm.Checked)
                                ' The layer must be a DDSOutputLayer. Any other layer type makes
                                ' this cast throw and ends the pass for all remaining entries.
                                CType(ddsLayer1, DDSOutputLayer).HideOpenOrCloseLayerOffSymbol(ddsNode1)
                                If ddsLayer1.Visible Then .ControlSymbolVisibilityByZoomValue(MagnificationValue)
                            End With
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the active-alarm state of every node in the layer, then hides, scales and
    ''' animates each one according to its symbol type.
    ''' </summary>
    Private Sub UpdateComponentsWithActiveAlarmInfo(ByVal ddsLayer1 As DDSLayer)
        Try
            If ddsLayer1 Is Nothing OrElse ddsLayer1.ddsNodes.Count = 0 Then Exit Sub
            Dim ddsNode1 As DDSNode
            For Each ddsNode1 In ddsLayer1.ddsNodes
                With ddsNode1
                    ' Galaxy nodes are skipped here because their arm and alarm states come from
                    ' the external table in UpdateGalaxyActionSymbolsFromExternalTable.
                    If (Not .IsGalaxy) Then
                        SetSymbolNewActiveAlarmState(ddsNode1)
                    End If
                    PrepareAttachments(ddsNode1)

                    ' Inputs-group, map and free-established symbols are never passed to
                    ' HideOpenOrCloseLayerOffSymbol. For all other types the layer must be a
                    ' DDSOutputLayer, or the cast throws and stops the loop.
                    If .SymbolType <> DDSPositionSymbol.SymbolTypes.InputsGroup AndAlso .SymbolType <> DDSPositionSymbol.SymbolTypes.Map AndAlso .SymbolType <> DDSPositionSymbol.SymbolTypes.FreeEstablished Then CType(ddsLayer1, DDSOutputLayer).HideOpenOrCloseLayerOffSymbol(ddsNode1)
                    If ddsLayer1.Visible Then ddsNode1.ControlSymbolVisibilityByZoomValue(MagnificationValue)
                    ' Free shapes, inputs groups and map links animate through line and fill colour,
                    ' doors and inputs through appended attachments, as when they are laid on the map.
                    Select Case .SymbolType
                        ' Symbol types not named in either Case are prepared and scaled but not
                        ' animated by this method.
                        Case DDSPositionSymbol.SymbolTypes.FreeEstablished, DDSPositionSymbol.SymbolTypes.FreeShape, DDSPositionSymbol.SymbolTypes.InputsGroup, DDSPositionSymbol.SymbolTypes.Map
                            .AnimateByLineAndFillColor(biAutoSelectLastAlarm.Checked)
                        Case DDSPositionSymbol.SymbolTypes.Door, DDSPositionSymbol.SymbolTypes.Input
                            .AnimateSymbolByAppending(biAutoSelectLastAlarm.Checked)
                    End Select
                End With
            Next
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Copies arm and alarm status from the Galaxy external-table collection onto each Galaxy node,
    ''' then turns that status into animation states on the node and redraws the diagram.
    ''' </summary>
    Private Sub UpdateGalaxyActionSymbolsFromExternalTable(ByVal ddsLayer1 As DDSLayer)
        Try
            If ddsLayer1 Is Nothing OrElse ddsLayer1.ddsNodes.Count = 0 Then Exit Sub

            For Each ddsNode1 As DDSNode In ddsLayer1.ddsNodes
                With ddsNode1
                    If ddsNode1.IsGalaxy Then
                        ' The external table is read at most once per pass: the first Galaxy node
                        ' triggers GetAllExternalTableRecords, and later nodes reuse the loaded
                        ' collection. A failed read ends the method at once.
                        If Not ddsModel.objGalaxy.IsGalaxyCollectionAlreadyLoaded Then
                            If Not ddsModel.objGalaxy.GetAllExternalTableRecords Then Exit Sub
                        End If
                        ' With no controller groups loaded, Galaxy nodes keep their previous state
                        ' and the loop moves on.
                        If ddsModel.objGalaxy.GalaxyControllersGroupsCollection.Count > 0 Then
                            ' Any failure here or in the next call exits the whole method,
                            ' skipping both the flag reset and the redraw below.
                            If Not ddsModel.objGalaxy.SetArmAndAlarmStatusFieldsFromCollection(.ControllerID, CInt(.ExecuteGroupID), .GalaxyGroupArmState, .GalaxyGroupAlarmState, .GalaxyLastGrupArrivedEventDate) Then Exit Sub

                            If Not ddsModel.objGalaxy.SetGalaxyGroupArmAndAlarmAnimationState(.GalaxyGroupArmState, .GalaxyGroupAlarmState, .GalaxyActionType, .FullName, .GalaxyGroupArmAnimationState, .GalaxyGroupAlarmAnimationState, .node) Then Exit Sub
                        End If
                    End If
                End With
            Next
            ' Clearing the flag makes the next call fetch fresh records instead of reusing this
            ' pass's collection.
            ddsModel.objGalaxy.IsGalaxyCollectionAlreadyLoaded = False
            ' The diagram is redrawn once, after all nodes are updated, rather than once per node.
            RefreshDiagram()
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Only free-established nodes are touched. Each one has its attachments prepared, is scaled
    ''' when the layer is visible, and is animated through line and fill colour.
    ''' </summary>
    Private Sub AnimateGalaxyActionSymbols(ByVal ddsLayer1 As DDSLayer)
        Try
            If ddsLayer1 Is Nothing OrElse ddsLayer1.ddsNodes.Count = 0 Then Exit Sub
            For Each ddsNode1 As DDSNode In ddsLayer1.ddsNodes
                With ddsNode1
                    If ddsNode1.SymbolType = DDSPositionSymbol.SymbolTypes.FreeEstablished Then
                        PrepareAttachments(ddsNode1)
                        If ddsLayer1.Visible Then ddsNode1.ControlSymbolVisibilityByZoomValue(MagnificationValue)
                        .AnimateByLineAndFillColor(biAutoSelectLastAlarm.Checked)
                    End If
                End With
            Next
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Sets each node's communication animation state from objCTRLComm using the node's
    ''' ControllerID, then prepares, scales and animates it by appending attachments.
    ''' </summary>
    Private Sub UpdateControllersWithControllersDataTable(ByVal ddsLayer1 As DDSLayer)
        Try
            If ddsLayer1 Is Nothing OrElse ddsLayer1.ddsNodes.Count = 0 Then Exit Sub
            For Each ddsNode1 As DDSNode In ddsLayer1.ddsNodes
                With ddsNode1
                    .CommunicationAnimationState = objCTRLComm.GetControllerCommState(.ControllerID)
                    PrepareAttachments(ddsNode1)
                    If ddsLayer1.Visible Then ddsNode1.ControlSymbolVisibilityByZoomValue(MagnificationValue)
                    .AnimateSymbolByAppending(biAutoSelectLastAlarm.Checked)
                End With
            Next
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
#End Region

#Region "ALARM Layers"
    ''' <summary>
    ''' Adds the forced or left-open-too-long attachment node of an alarmed door or input to
    ''' arrListAlarmed. Nodes of any other type or state are ignored.
    ''' </summary>
    Private Sub InsertAlarmedAttachmentsIntoArrList(ByVal ddsNode1 As DDSNode)
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            ' The list is created on first use, sized to the model's node count. Later calls keep
            ' adding to the same list, and calling twice for one node adds its attachment twice.
            If arrListAlarmed Is Nothing Then arrListAlarmed = New ArrayList(ddsModel.ddsNodes.Count)

            With ddsNode1
                If (.SymbolType = DDSPositionSymbol.SymbolTypes.Input OrElse .SymbolType = DDSPositionSymbol.SymbolTypes.Door) AndAlso (.AlarmAnimationState = DDSAttachments.AlarmAnimationStates.Forced OrElse .AlarmAnimationState = DDSAttachments.AlarmAnimationStates.LeftOpenTooLong) Then
                    If .AlarmAnimationState = DDSAttachments.AlarmAnimationStates.Forced Then
                        ' The attachment's name is the converted attach-type name followed by the
                        ' node's Tag. For example, a converted prefix "P" and Tag 42 give "P42",
                        ' which must exist in ddsModel.ddsNodes.
                        Dim strAttachName As String = objAttachments.ConvertAttachSymbolTypeToAttachName(DDSAttachments.AttachSymbolTypes.Forced) & .node.Tag.ToString 'for every forced alarmed symbol 
                        Dim ddsNodeDestination As DDSNode = CType(ddsModel.ddsNodes.Item(strAttachName), DDSNode)
                        If ddsNodeDestination Is Nothing Then
                            ' A missing attachment is reported with code "0" and left out of the
                            ' list; processing of other nodes is unaffected.
                            objComOper.SendErrorToAm5("0", "Attach='" & strAttachName & "' not found in ddsModel!", ddsErrContext)
                        Else
                            arrListAlarmed.Add(ddsNodeDestination)
                        End If
                    Else
                        Dim strAttachName As String = objAttachments.ConvertAttachSymbolTypeToAttachName(DDSAttachments.AttachSymbolTypes.LeftOpenTooLong) & .node.Tag.ToString
                        Dim ddsNodeDestination As DDSNode = CType(ddsModel.ddsNodes.Item(strAttachName), DDSNode)
                        If ddsNodeDestination Is Nothing Then
                            objComOper.SendErrorToAm5("0", "Attach='" & strAttachName & "' not found in ddsModel!", ddsErrContext)
                        Else
                            arrListAlarmed.Add(ddsNodeDestination)
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the layers with their attachments inside one BeginUpdate/EndUpdate block, hides the
    ''' layers the user unchecked, then inserts the collected alarmed attachments.
    ''' </summary>
    Private Sub InsertSymbolsAndNewAlarmAttachmentsIntoLayers()
        Try
            diagram1.BeginUpdate()
            InsertSymbolsIntoLayersAndAppendAttachments()

            For intIndex As Integer = 0 To lstvLayers.Items.Count - 1
                ' Each list item's Tag holds the layer id, converted to Long for
                ' ControlLayerVisibility.
                If Not lstvLayers.Items.Item(intIndex).Checked Then objLayerDiagram.ControlLayerVisibility(CLng(lstvLayers.Items.Item(intIndex).Tag), False, False)
            Next
            diagram1.EndUpdate()
            ' The alarmed attachments are handed over only after EndUpdate, once layer visibility
            ' has been settled.
            objLayerDiagram.InsertAlarmedAttachArrListIntoLayer(arrListAlarmed, diagram1, biAutoSelectLastAlarm.Checked)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
#End Region

#Region "diagram MouseDown Change Palette"
    ''' <summary>
    ''' Maps a palette name to its palette object. Any name other than "Doors", "Inputs" or
    ''' "Outputs" is reported and yields Nothing, so callers must test the result.
    ''' </summary>
    Private Function GetObjPaletteByPaletteName(ByVal PaletteName As String) As DDSPalette
        Try
            Select Case PaletteName
                Case "Doors"
                    Return objDoorPalette
                Case "Inputs"
                    Return objInputPalette
                Case "Outputs"
                    Return objOutputPalette
                Case Else
                    ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                    objComOper.SendErrorToAm5("0", "Palette Name = " & PaletteName & " is not a valid name!", ddsErrContext)
                    Return Nothing
            End Select
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Return Nothing
        End Try
    End Function
#End Region

#Region "RowID - Select Symbol"

    ''' <summary>
    ''' Clears the current selection only when the inputs or doors layer has at least one node and a
    ''' symbol with a nonzero Tag is selected.
    ''' </summary>
    Private Sub UnselectSymbolsIfNecessary()
        Try
            If Not Me.IsExistInputOrDoorSymbolInMap OrElse Not IsASymbolSelected() Then Exit Sub
            objDiagram.ClearSelectionList(selectedDDSNode)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Private Function IsExistInputOrDoorSymbolInMap() As Boolean
        Try
            ' Returns True when at least one of the two layers is non-empty. If an exception is
            ' caught, the function returns the Boolean default, False.
            Return Not (objLayerDiagram.IsLayerEmpty(ModelInputsLayer) AndAlso (objLayerDiagram.IsLayerEmpty(ModelDoorsLayer)))
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Only the first selected node is examined. A Tag that is Nothing or zero means no symbol is
    ''' selected. A Tag that CLng cannot convert throws, and the function then returns False.
    ''' </summary>
    Private Function IsASymbolSelected() As Boolean
        Try
            If (diagram1.View.SelectionList.Count = 0) Then Return False
            Dim selectedNode As Syncfusion.Windows.Forms.Diagram.Node
            selectedNode = diagram1.View.SelectionList.First
            If selectedNode.Tag Is Nothing OrElse CLng(selectedNode.Tag) = 0 Then Return False
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    Private Function IsInputsOrDoorsLayerHasRowIDSymbol() As Boolean
        Try
            ' With both layers empty there is nothing to scan. Otherwise the OrElse below skips
            ' the doors layer as soon as the inputs layer answers True.
            If objLayerDiagram.IsLayerEmpty(ModelInputsLayer) AndAlso objLayerDiagram.IsLayerEmpty(ModelDoorsLayer) Then Return False
            Return IsLayerHasRowIDSymbol(ModelInputsLayer) OrElse IsLayerHasRowIDSymbol(ModelDoorsLayer)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Any node whose alarm animation state is other than Confirmed gives True. An empty layer, or
    ''' one where every node is Confirmed, falls through to False.
    ''' </summary>
    Private Function IsLayerHasRowIDSymbol(ByVal aLayer As DDSLayer) As Boolean
        Try
            Dim ddsNode1 As DDSNode
            For Each ddsNode1 In aLayer.ddsNodes
                ' The state is looked up by the node's ComponentID as a string through
                ' GetAlarmAnimationState, not read from the node itself.
                If Not (Me.GetAlarmAnimationState(ddsNode1.ComponentID.ToString) = DDSAttachments.AlarmAnimationStates.Confirmed) Then Return True
            Next
            Return False
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Finds the node in the layer whose id equals selectedRowID and selects it. Doors are matched
    ''' by DoorInputID and all other symbols by ComponentID.
    ''' </summary>
    Private Function SelectSymbolForRowID(ByVal aLayer As DDSLayer) As Boolean
        Try
            Dim symbolID As Long
            Dim ddsNode1 As DDSNode
            Try
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

                For Each ddsNode1 In aLayer.ddsNodes
                    If ddsNode1.SymbolType = DDSPositionSymbol.SymbolTypes.Door Then
                        symbolID = ddsNode1.DoorInputID
                    Else
                        symbolID = ddsNode1.ComponentID
                    End If

                    ' A matching node that is already first in the selection list is not re-added,
                    ' and the scan continues. True is returned only when a node is newly selected;
                    ' otherwise, or after an exception, the function ends with the default False.
                    If symbolID = selectedRowID Then
                        If diagram1.View.SelectionList.Count = 0 OrElse CLng(diagram1.View.SelectionList.First.Tag) <> CLng(ddsNode1.node.Tag) Then
                            objDiagram.AddToSelectionList(ddsNode1.node, True)
                            Return True
                        End If
                    End If
                Next
            Catch ex As Exception
                objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Selects the first node whose name equals ComponentName in the layer for layerType. AnyType
    ''' searches the layers one after another through recursive calls.
    ''' </summary>
    Private Function SelectSymbolByComponentName(ByVal ComponentName As String, ByVal layerType As DDSLayer.LayerTypes) As Boolean
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            Dim aLayer As DDSLayer = Nothing
            Select Case layerType
                ' The search order is Doors, Inputs, Outputs, Cameras, InputsGroup, then Maps, and
                ' it stops at the first hit. Actions and Processes layers are not searched under
                ' AnyType.
                Case DDSLayer.LayerTypes.AnyType
                    If Not SelectSymbolByComponentName(ComponentName, DDSLayer.LayerTypes.Doors) Then
                        If Not SelectSymbolByComponentName(ComponentName, DDSLayer.LayerTypes.Inputs) Then
                            If Not SelectSymbolByComponentName(ComponentName, DDSLayer.LayerTypes.Outputs) Then
                                If Not SelectSymbolByComponentName(ComponentName, DDSLayer.LayerTypes.Cameras) Then
                                    If Not SelectSymbolByComponentName(ComponentName, DDSLayer.LayerTypes.InputsGroup) Then
                                        If Not SelectSymbolByComponentName(ComponentName, DDSLayer.LayerTypes.Maps) Then
                                            Return False
                                        Else
                                            Return True
                                        End If
                                    Else
                                        Return True
                                    End If
                                Else
                                    Return True
                                End If
                            Else
                                Return True
                            End If
                        Else
                            Return True
                        End If
                    Else
                        Return True
                    End If
                Case DDSLayer.LayerTypes.Doors
                    aLayer = objLayerDiagram.DoorsLayer
                Case DDSLayer.LayerTypes.Inputs
                    aLayer = objLayerDiagram.InputsLayer
                Case DDSLayer.LayerTypes.Outputs
                    aLayer = objLayerDiagram.OutputsLayer
                Case DDSLayer.LayerTypes.Cameras
                    aLayer = objLayerDiagram.CamerasLayer
                Case DDSLayer.LayerTypes.InputsGroup
                    aLayer = objLayerDiagram.InputsGroupLayer
                Case DDSLayer.LayerTypes.Maps
                    aLayer = objLayerDiagram.MapsLayer
                Case DDSLayer.LayerTypes.Actions
                    aLayer = objLayerDiagram.ActionsLayer
                Case DDSLayer.LayerTypes.Processes
                    aLayer = objLayerDiagram.ProcessesLayer
            End Select

            ' A layer type not handled above leaves aLayer as Nothing, and the function returns
            ' False.
            If Not aLayer Is Nothing Then
                Dim aNode As DDSNode
                Dim componentNameString As String
                For Each aNode In aLayer.ddsNodes
                    ' Map nodes are matched by ExecuteObjName and all others by ComponentName. IIf
                    ' reads both properties before choosing one, and the comparison is an exact
                    ' string match.
                    componentNameString = IIf(layerType = DDSLayer.LayerTypes.Maps, aNode.ExecuteObjName, aNode.ComponentName).ToString
                    If componentNameString = ComponentName Then
                        objDiagram.AddToSelectionList(aNode.node, True)
                        Return True
                    End If
                Next
            End If

            Return False
        Catch ex As Exception
            ' After an exception, the function returns the Boolean default, False, so an AnyType
            ' search goes on to the next layer.
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

#End Region

End Class
#End Region
