' Builds a set of layers on a Syncfusion diagram, one for each kind of symbol, and places symbol
' nodes onto them. The constructor only keeps the diagram and its model. CreateLayers must run
' before the visibility, cleaning and placement methods can do anything, because those methods
' read the layer fields it fills. InsertAlarmedAttachArrListIntoLayer empties model layer 0 and
' sends each node through InsertNodeIntoLayerAndAnimateSymbol, which picks a layer from the symbol
' type, links node and layer both ways and starts that symbol's animation. A second class saves a
' node's original line and fill styling and switches it to red, green or back to the saved styling
' as the alarm state changes, with methods reporting their own exceptions through objComOper.
Option Strict On
Option Explicit On

Imports Syncfusion.Windows.Forms.Diagram

''' <summary>
''' Holds one field per layer so callers can reach each layer directly; the fields stay Nothing
''' until CreateLayers assigns them.
''' </summary>
Public Class WELDAVIKLayerDiagram

    ''' <summary>
    ''' Layer names by position: CreateLayers takes indexes 0 to 9 for the ten WELDAVIK layers, so
    ''' reordering this array renames layers. FillListFromLayer compares layer names, so it relies
    ''' on these entries being distinct.
    ''' </summary>
    Public arrLayers() As String = {"DoorsLayer", _
                                        "InputsLayer", _
                                        "OutputsLayer", _
                                        "ControllersLayer", _
                                        "CamerasLayer", _
                                        "NetworksLayer", _
                                        "InputsGroupLayer", _
                                        "ActionsLayer", _
                                        "ProcessesLayer", _
                                        "MapsLayer", _
                                        "ActiveAlarmsLayer"}

    '---------------------------------------------------------------
    Public DoorsLayer As WELDAVIKDoorLayer
    ''' <summary>
    ''' These layer fields, like DoorsLayer above, are set once by CreateLayers. Before that they
    ''' are Nothing: ControlLayerVisibility and FillListFromLayer test for that, while
    ''' CleanWELDAVIKLayers and InsertNodeIntoLayerAndAnimateSymbol throw on it and report the
    ''' error.
    ''' </summary>
    Public InputsLayer As WELDAVIKInputLayer
    Public OutputsLayer As WELDAVIKOutputLayer
    ''' <summary>
    ''' Plain Syncfusion layer for active alarms. CreateLayers adds it to prvModel's Layers, whereas
    ''' the other ten go into the model passed to CreateLayers, and it carries no weldavikNodes
    ''' list.
    ''' </summary>
    Public NewAlarmLayer2 As Syncfusion.Windows.Forms.Diagram.Layer
    Public InputsGroupLayer As WELDAVIKLayer
    Public ActionsLayer As WELDAVIKLayer
    Public ProcessesLayer As WELDAVIKLayer
    Public ControllersLayer As WELDAVIKLayer
    Public CamerasLayer As WELDAVIKLayer
    Public NetworksLayer As WELDAVIKLayer
    Public MapsLayer As WELDAVIKLayer

    ''' <summary>
    ''' Overwritten before each error report with the prefix plus the reporting method's name, so it
    ''' only ever holds the context of the latest report.
    ''' </summary>
    Private weldavikErrContext As String
    ''' <summary>
    ''' Fixed prefix built from the assembly name, its version and this instance's ToString, joined
    ''' by underscores; method names are appended to it when errors are reported.
    ''' </summary>
    Private messageWELDAVIKErrContext As String = _
           My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"

    ''' <summary>
    ''' Error reporter taken from frmMain in the constructor. Every catch block calls it, but only
    ''' the constructor checks it for Nothing first.
    ''' </summary>
    Private objComOper As WELDAVIKComOper
    'Only one instance of the diagram at most
    Private prvDiagram As Syncfusion.Windows.Forms.Diagram.Controls.Diagram
    ''' <summary>
    ''' Model of prvDiagram, captured once in the constructor; CreateLayers adds the alarm layer to
    ''' it and InsertAlarmedAttachArrListIntoLayer clears its layer 0.
    ''' </summary>
    Private prvModel As Syncfusion.Windows.Forms.Diagram.Model

#Region "---------Constructors-------------------------------"

    ''' <summary>
    ''' Only stores references; no layer exists until CreateLayers runs. If outDiagram is Nothing,
    ''' prvDiagram is set to Nothing and reading Model then throws, which leaves prvModel Nothing.
    ''' </summary>
    Sub New(ByRef outDiagram As Syncfusion.Windows.Forms.Diagram.Controls.Diagram)

        Try
            objComOper = frmMain.objComOper
            prvDiagram = outDiagram
            prvModel = outDiagram.Model
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name()
            ' The report is sent only if objComOper was already obtained from frmMain before the
            ' failure.
            If Not objComOper Is Nothing Then objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try

    End Sub

    '*************************************************************************************'
#End Region

#Region "----------------KillLayers----------------------------"
    '-----Events that handle cleaning of all layers and attachments under nodes-----------'

    Public Sub CleanWELDAVIKLayers()
        ' Empties each WELDAVIK layer in the order listed; the active alarms layer is not cleared
        ' here. If one layer field is still Nothing, the call on it throws, the layers after it in
        ' the list are left as they were, and the error is reported.
        Try
            'remove all nodes from these layers 
            ActionsLayer.RemoveAll()
            CamerasLayer.RemoveAll()
            ControllersLayer.RemoveAll()
            DoorsLayer.RemoveAll()
            InputsGroupLayer.RemoveAll()
            InputsLayer.RemoveAll()
            MapsLayer.RemoveAll()
            NetworksLayer.RemoveAll()
            OutputsLayer.RemoveAll()
            ProcessesLayer.RemoveAll()

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            'Send to AM5
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

#End Region

#Region "-------------------------Layer utilities-----------"
    '----------------------------------------------------------------'
    '---Events that handle Layer manipulation as well as others-------------------------'

    '------------------------------GetLayerComponentNames------------------------------------------------------------------------'
    'returns an array list depending upon the layertype specified
    'if the LayerType is Maps then it uses the execute object name
    'other than that it uses the component name of the symbol

    Public Function GetLayerComponentNames(ByVal LayerType As WELDAVIKLayer.LayerTypes) As ArrayList
        ' Only Doors, Inputs, Outputs, Cameras, InputsGroup and Maps are listed. Any other type,
        ' Controllers for example, falls through Case Else and returns an empty list rather than
        ' Nothing.
        Try
            Dim CompNames As New ArrayList
            Select Case LayerType
                Case WELDAVIKLayer.LayerTypes.Doors
                    Call FillListFromLayer(Me.DoorsLayer, CompNames)
                Case WELDAVIKLayer.LayerTypes.Inputs
                    Call FillListFromLayer(Me.InputsLayer, CompNames)
                Case WELDAVIKLayer.LayerTypes.Outputs
                    Call FillListFromLayer(Me.OutputsLayer, CompNames)
                Case WELDAVIKLayer.LayerTypes.Cameras
                    Call FillListFromLayer(Me.CamerasLayer, CompNames)
                Case WELDAVIKLayer.LayerTypes.InputsGroup
                    Call FillListFromLayer(Me.InputsGroupLayer, CompNames)
                Case WELDAVIKLayer.LayerTypes.Maps
                    Call FillListFromLayer(Me.MapsLayer, CompNames)
                Case Else
            End Select
            Return CompNames
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            'Send to AM5
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            ' Nothing comes back only when an exception is caught here. Errors inside
            ' FillListFromLayer are caught there, so the partly filled list is still returned.
            Return Nothing
        End Try
    End Function
    '============================================================================================

    '------------------------------IsLayerEmpty------------------------------------------------------------------------'
    Public Function IsLayerEmpty(ByVal aLayer As WELDAVIKLayer) As Boolean
        Try
            ' A Nothing layer, a missing node list and a zero count all count as empty. A layer
            ' with nodes falls past the If, so the function returns Boolean's default False; a
            ' caught exception also gives False.
            If aLayer Is Nothing OrElse aLayer.weldavikNodes Is Nothing OrElse aLayer.weldavikNodes.Count = 0 Then
                Return True
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            'Send to AM5
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            Return False
        End Try
    End Function

    '=============================================================================='

#End Region '-----------------------------------------------------------------


#Region "-----------------Attachments to Nodes-----------------------"
    '-------Events which handle attachments to nodes-------------------------------------------------------------'

    'OpenCloseState event is handled for setting in the node whenever symbol state changes
    Public Sub UpdateSymbolOpenCloseState(ByRef weldavikNode As WELDAVIKNode, ByVal NewOpenCloseState As WELDAVIKAttachments.OpenCloseStates)
        Try
            ' Sets the state on the node passed in; a Nothing node throws and the error is
            ' reported.
            weldavikNode.OpenCloseState = NewOpenCloseState
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            'Send to AM5
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub


#End Region ' -----------------------------------------------------------

    ''' <summary>
    ''' Each of the ten WELDAVIK layers is built with its name from arrLayers, the shared diagram
    ''' and its LayerTypes value, then enabled and added to the given model, so the order of the
    ''' Adds sets their order in weldavikModel.Layers. Doors, Inputs and Outputs use their own layer
    ''' classes; the rest use WELDAVIKLayer. If one step throws, the layers after it stay Nothing
    ''' and ControlLayerVisibility then does nothing at all.
    ''' </summary>
    Public Sub CreateLayers(ByRef weldavikModel As WELDAVIKModel)

        Try
            'Create and add layers to the Diagram Model
            'Doors Layer
            DoorsLayer = New WELDAVIKDoorLayer(weldavikModel, arrLayers(0), prvDiagram, WELDAVIKLayer.LayerTypes.Doors)
            DoorsLayer.Enabled = True
            weldavikModel.Layers.Add(DoorsLayer)
            'Inputs Layer
            InputsLayer = New WELDAVIKInputLayer(weldavikModel, arrLayers(1), prvDiagram, WELDAVIKLayer.LayerTypes.Inputs)
            InputsLayer.Enabled = True
            weldavikModel.Layers.Add(InputsLayer)
            'Outputs Layer
            OutputsLayer = New WELDAVIKOutputLayer(weldavikModel, arrLayers(2), prvDiagram, WELDAVIKLayer.LayerTypes.Outputs)
            OutputsLayer.Enabled = True
            weldavikModel.Layers.Add(OutputsLayer)
            'Controllers Layer
            ControllersLayer = New WELDAVIKLayer(weldavikModel, arrLayers(3), prvDiagram, WELDAVIKLayer.LayerTypes.Controllers)
            ControllersLayer.Enabled = True
            weldavikModel.Layers.Add(ControllersLayer)
            'Cameras Layer
            CamerasLayer = New WELDAVIKLayer(weldavikModel, arrLayers(4), prvDiagram, WELDAVIKLayer.LayerTypes.Cameras)
            CamerasLayer.Enabled = True
            weldavikModel.Layers.Add(CamerasLayer)
            'Networks Layer
            NetworksLayer = New WELDAVIKLayer(weldavikModel, arrLayers(5), prvDiagram, WELDAVIKLayer.LayerTypes.Networks)
            NetworksLayer.Enabled = True
            weldavikModel.Layers.Add(NetworksLayer)

            'InputsGroup Layer
            InputsGroupLayer = New WELDAVIKLayer(weldavikModel, arrLayers(6), prvDiagram, WELDAVIKLayer.LayerTypes.InputsGroup)
            InputsGroupLayer.Enabled = True
            weldavikModel.Layers.Add(InputsGroupLayer)

            'Actions Layer
            ActionsLayer = New WELDAVIKLayer(weldavikModel, arrLayers(7), prvDiagram, WELDAVIKLayer.LayerTypes.Actions)
            ActionsLayer.Enabled = True
            weldavikModel.Layers.Add(ActionsLayer)

            'Processes Layer
            ProcessesLayer = New WELDAVIKLayer(weldavikModel, arrLayers(8), prvDiagram, WELDAVIKLayer.LayerTypes.Processes)
            ProcessesLayer.Enabled = True
            weldavikModel.Layers.Add(ProcessesLayer)

            'Maps Layer 
            MapsLayer = New WELDAVIKLayer(weldavikModel, arrLayers(9), prvDiagram, WELDAVIKLayer.LayerTypes.Maps)
            MapsLayer.Enabled = True
            weldavikModel.Layers.Add(MapsLayer)

            'ActiveAlarmsLayer
            NewAlarmLayer2 = New Syncfusion.Windows.Forms.Diagram.Layer
            NewAlarmLayer2.Enabled = True
            prvModel.Layers.Add(NewAlarmLayer2)


        Catch ex As Exception
            ' The method name is given as text here, while the other handlers read it by
            ' reflection.
            weldavikErrContext = messageWELDAVIKErrContext & "CreateLayers"
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try

    End Sub

#Region "----------Controlling layer visibilty-----------------------------------------------------------------------------"
    ''' <summary>
    ''' LayerTag is a Long matched against LayerTypes values. All ten WELDAVIK layer fields must
    ''' exist: if any is Nothing, as before CreateLayers has run, the call returns without changing
    ''' anything and without a report.
    ''' </summary>
    Public Sub ControlLayerVisibility(ByVal LayerTag As Long, ByVal IsVisible As Boolean, ByVal ShouldSuspendPainting As Boolean)
        Try
            If DoorsLayer Is Nothing OrElse InputsLayer Is Nothing OrElse OutputsLayer Is Nothing Then Exit Sub
            If ControllersLayer Is Nothing Then Exit Sub
            If CamerasLayer Is Nothing Then Exit Sub
            If NetworksLayer Is Nothing Then Exit Sub
            If InputsGroupLayer Is Nothing Then Exit Sub
            If MapsLayer Is Nothing Then Exit Sub
            If ProcessesLayer Is Nothing Then Exit Sub

            If ActionsLayer Is Nothing Then Exit Sub
            Select Case LayerTag
                Case WELDAVIKLayer.LayerTypes.Doors
                    DoorsLayer.Visible = IsVisible
                    ' Both the layer's own Visible flag and the visibility of its nodes are set.
                    ' NodeVisibility is a parameterised property that takes the painting
                    ' suspension flag and the node list to change; every case below repeats the
                    ' same pair.
                    DoorsLayer.NodeVisibility(ShouldSuspendPainting, DoorsLayer.weldavikNodes) = IsVisible
                Case WELDAVIKLayer.LayerTypes.Inputs
                    InputsLayer.Visible = IsVisible
                    InputsLayer.NodeVisibility(ShouldSuspendPainting, InputsLayer.weldavikNodes) = IsVisible
                Case WELDAVIKLayer.LayerTypes.Outputs
                    OutputsLayer.Visible = IsVisible
                    OutputsLayer.NodeVisibility(ShouldSuspendPainting, OutputsLayer.weldavikNodes) = IsVisible
                Case WELDAVIKLayer.LayerTypes.Controllers
                    ControllersLayer.Visible = IsVisible
                    ControllersLayer.NodeVisibility(ShouldSuspendPainting, ControllersLayer.weldavikNodes) = IsVisible
                Case WELDAVIKLayer.LayerTypes.Cameras
                    CamerasLayer.Visible = IsVisible
                    CamerasLayer.NodeVisibility(ShouldSuspendPainting, CamerasLayer.weldavikNodes) = IsVisible
                Case WELDAVIKLayer.LayerTypes.Networks
                    NetworksLayer.Visible = IsVisible
                    NetworksLayer.NodeVisibility(ShouldSuspendPainting, NetworksLayer.weldavikNodes) = IsVisible
                Case WELDAVIKLayer.LayerTypes.InputsGroup
                    InputsGroupLayer.Visible = IsVisible
                    InputsGroupLayer.NodeVisibility(ShouldSuspendPainting, InputsGroupLayer.weldavikNodes) = IsVisible
                Case WELDAVIKLayer.LayerTypes.Actions
                    ActionsLayer.Visible = IsVisible
                    ActionsLayer.NodeVisibility(ShouldSuspendPainting, ActionsLayer.weldavikNodes) = IsVisible
                Case WELDAVIKLayer.LayerTypes.Processes
                    ProcessesLayer.Visible = IsVisible
                    ProcessesLayer.NodeVisibility(ShouldSuspendPainting, ProcessesLayer.weldavikNodes) = IsVisible
                Case WELDAVIKLayer.LayerTypes.Maps
                    MapsLayer.Visible = IsVisible
                    MapsLayer.NodeVisibility(ShouldSuspendPainting, MapsLayer.weldavikNodes) = IsVisible
                ' A tag that matches none of the ten listed types changes no layer and is reported
                ' with code "0" rather than thrown.
                Case Else
                    weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                    objComOper.SendErrorToAm5("0", "Layer Type Failure!", weldavikErrContext)
            End Select

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            'Send to AM5
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub
#End Region

    Public Sub InsertAlarmedAttachArrListIntoLayer(ByVal AlarmedArrList As ArrayList, ByRef outDiagram As Syncfusion.Windows.Forms.Diagram.Controls.Diagram, ByVal AutoSelectLastAlarm As Boolean)
        Try
            ' Set before the loop so that the reports for Nothing entries carry this method's
            ' name.
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            If AlarmedArrList Is Nothing Then Exit Sub
            ' Model layer 0 is emptied first, so each call replaces what that layer held rather
            ' than adding to it. A Nothing list returns before this clear and leaves the layer as
            ' it was.
            prvModel.Layers(0).RemoveAll()
            Dim weldavikNode As WELDAVIKNode
            ' Nothing entries are reported and skipped while the rest continue. An entry that is
            ' not a WELDAVIKNode makes CType throw, which ends the loop and leaves the later alarms
            ' unplaced.
            For i As Integer = 0 To AlarmedArrList.Count - 1
                weldavikNode = CType(AlarmedArrList.Item(i), WELDAVIKNode)
                If weldavikNode Is Nothing Then
                    objComOper.SendErrorToAm5("0", "Alarmed Array List contains Null Symbols!", weldavikErrContext)
                Else
                    Call InsertNodeIntoLayerAndAnimateSymbol(outDiagram, weldavikNode, AutoSelectLastAlarm)
                End If
            Next
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''------------------------InsertNodeIntoLayerAndAnimateSymbol-------------------------------'
    'This routine is called whenever the attachment changes to oppearance
    Public Sub InsertNodeIntoLayerAndAnimateSymbol(ByRef outDiagram As Syncfusion.Windows.Forms.Diagram.Controls.Diagram, ByRef weldavikNode1 As WELDAVIKNode, ByVal AutoSelectLastAlarm As Boolean)
        Try
            With weldavikNode1
                'If WELDAVIK Joins then Get Tag from Attachment else Get Tag from Node
                If Not .SymbolType = WELDAVIKPositionSymbol.SymbolTypes.Attachments Then
                    ' Symbols other than attachments need a node Tag that converts to a positive
                    ' Long. A Tag of Nothing, 0 or -3 returns without placing the symbol; a Tag
                    ' that CLng cannot convert throws and is reported. Attachments skip this
                    ' check.
                    If .node.Tag Is Nothing OrElse CLng(.node.Tag) <= 0 Then Exit Sub
                End If

                ' The target layer is chosen from SymbolType alone.
                Select Case .SymbolType
                    ' Doors, Inputs, Outputs and Controllers animate through
                    ' AnimateSymbolByAppending after being linked to their layer.
                    Case WELDAVIKPositionSymbol.SymbolTypes.Doors
                        ' Each placement does three things that must stay together: add to the
                        ' layer's weldavikNodes list (read by visibility, cleaning and name
                        ' listing), add the layer to the symbol's Layers, and set the weldavikLayer
                        ' back-reference.
                        DoorsLayer.weldavikNodes.Add(weldavikNode1)
                        .Layers.Add(DoorsLayer)
                        weldavikNode1.weldavikLayer = Me.DoorsLayer
                        'animate the symbol and check alarm fill color
                        .AnimateSymbolByAppending(AutoSelectLastAlarm)

                    Case WELDAVIKPositionSymbol.SymbolTypes.Inputs
                        InputsLayer.weldavikNodes.Add(weldavikNode1)
                        .Layers.Add(InputsLayer)
                        weldavikNode1.weldavikLayer = Me.InputsLayer
                        'animate the symbol and check alarm fill color
                        .AnimateSymbolByAppending(AutoSelectLastAlarm)


                    Case WELDAVIKPositionSymbol.SymbolTypes.Outputs
                        OutputsLayer.weldavikNodes.Add(weldavikNode1)
                        .Layers.Add(OutputsLayer)
                        weldavikNode1.weldavikLayer = Me.OutputsLayer
                        'animate the symbol and check alarm fill color
                        .AnimateSymbolByAppending(AutoSelectLastAlarm)

                    Case WELDAVIKPositionSymbol.SymbolTypes.Controllers
                        ControllersLayer.weldavikNodes.Add(weldavikNode1)
                        .Layers.Add(ControllersLayer)
                        weldavikNode1.weldavikLayer = Me.ControllersLayer
                        'animate the symbol and check alarm fill color
                        .AnimateSymbolByAppending(AutoSelectLastAlarm)

                    ' Cameras and Networks are linked to their layers the same way but get no
                    ' animation call.
                    Case WELDAVIKPositionSymbol.SymbolTypes.Cameras
                        CamerasLayer.weldavikNodes.Add(weldavikNode1)
                        .Layers.Add(CamerasLayer)
                        weldavikNode1.weldavikLayer = Me.CamerasLayer

                    Case WELDAVIKPositionSymbol.SymbolTypes.Networks
                        NetworksLayer.weldavikNodes.Add(weldavikNode1)
                        .Layers.Add(NetworksLayer)
                        weldavikNode1.weldavikLayer = Me.NetworksLayer

                    ' InputsGroup and Maps animate through AnimateByLineAndFillColor instead of
                    ' AnimateSymbolByAppending.
                    Case WELDAVIKPositionSymbol.SymbolTypes.InputsGroup
                        InputsGroupLayer.weldavikNodes.Add(weldavikNode1)
                        .Layers.Add(InputsGroupLayer)
                        weldavikNode1.weldavikLayer = Me.InputsGroupLayer
                        'animate the symbol and check alarm fill color
                        .AnimateByLineAndFillColor(AutoSelectLastAlarm)

                    Case WELDAVIKPositionSymbol.SymbolTypes.Maps
                        MapsLayer.weldavikNodes.Add(weldavikNode1)
                        .Layers.Add(MapsLayer)
                        weldavikNode1.weldavikLayer = Me.MapsLayer
                        'animate the symbol and check alarm fill color
                        .AnimateByLineAndFillColor(AutoSelectLastAlarm)

                    ' Actions and Processes symbols are both placed in ActionsLayer, and only when
                    ' frmMain.IsGalaxy is True; otherwise the node stays unplaced with no report.
                    ' So ProcessesLayer receives no nodes from this method.
                    Case WELDAVIKPositionSymbol.SymbolTypes.Actions, WELDAVIKPositionSymbol.SymbolTypes.Processes
                        'If instance is GALAXY then do the following
                        If frmMain.IsGalaxy Then
                            ActionsLayer.weldavikNodes.Add(weldavikNode1)
                            .Layers.Add(ActionsLayer)
                            weldavikNode1.weldavikLayer = Me.ActionsLayer
                            If .SymbolType = WELDAVIKPositionSymbol.SymbolTypes.FreeEstablished Then
                                'animate the symbol and check alarm fill color
                                .AnimateByLineAndFillColor(AutoSelectLastAlarm)
                            End If
                        End If

                    Case WELDAVIKPositionSymbol.SymbolTypes.ActiveAlarms
                        ' ActiveAlarms symbols go straight onto model layer 0 as plain diagram
                        ' nodes. They are kept in no weldavikNodes list and get no weldavikLayer
                        ' back-reference, so the per-type layer methods in this class never see
                        ' them.
                        prvDiagram.Model.Layers(0).Nodes.Add(weldavikNode1.node)
                        ' Also links the layer on the node's side, matching the two-way link that
                        ' the typed cases make.
                        .node.Layers.Add(prvDiagram.Model.Layers(0))

                    ' Any other symbol type leaves the node unplaced, with no error report.
                    Case Else
                        Exit Sub
                End Select
            End With


        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            'Send to AM5
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub
    '===================================================================================================='

#Region "Private methods"

    '-----------------------------------------------------------------'
    '---Private methods to support layers and attachments on layers-------------------------'
    Private Sub FillListFromLayer(ByVal aLayer As WELDAVIKLayer, ByRef LayerComponentNamesList As ArrayList)
        ' Appends one name per node in aLayer.weldavikNodes to the caller's list, in list order; a
        ' Nothing layer adds nothing.
        Dim ComponentName As String
        Try
            If Not aLayer Is Nothing Then
                For Each node As WELDAVIKNode In aLayer.weldavikNodes
                    ' The Maps layer is recognised by its name and uses ExecuteObjName; every
                    ' other layer uses ComponentName. IIf evaluates both properties for each node
                    ' before choosing, and Me.MapsLayer must exist or the name comparison throws.
                    ComponentName = IIf(aLayer.Name = Me.MapsLayer.Name, node.ExecuteObjName, node.ComponentName).ToString
                    'need to check for similar names
                    If LayerComponentNamesList.Contains(ComponentName) Then
                        ' Duplicates get "(#)" appended until the name is unique: if the list
                        ' already holds "Gate" and "Gate(#)", a third "Gate" is stored as
                        ' "Gate(#)(#)".
                        Do While LayerComponentNamesList.Contains(ComponentName)
                            ComponentName &= "(#)"
                        Loop
                    End If
                    LayerComponentNamesList.Add(ComponentName)
                Next
            End If
        Catch ex As Exception
            ' An exception ends the loop; the names added so far stay in the caller's list, and
            ' GetLayerComponentNames still returns that list.
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            'Send to AM5
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

#End Region 'Private methods

End Class
'=============================================================================================================='

'---------------------------------------------------------------------------------------------------'
#Region "---------------------WELDAVIKLineFillColorAnimation---------------------------"
''' <summary>
''' Shows alarm states on a node by changing its line and fill colors, and restores the styling
''' saved at construction for any other state.
''' </summary>
Public Class WELDAVIKLineFillColorAnimation
    Inherits WELDAVIKAnimation

    ''' <summary>
    ''' Styling captured from the node at construction. The Else branch of AnimateByLineAndFillColor
    ''' writes it back, and SetFillColor reapplies the saved alpha factors and fore color every time
    ''' it sets a color.
    ''' </summary>
    Friend originalLineWidth As Single
    Friend originalLineColor As System.Drawing.Color
    Friend originalFillColor As System.Drawing.Color
    Friend originalColorAlphaFactor As Integer
    Friend originalForeColor As System.Drawing.Color
    Friend originalForeColorAlphaFactor As Integer

    Sub New(ByRef outObjDiagram As WELDAVIKDiagram, _
    ByVal SelectedNode As Syncfusion.Windows.Forms.Diagram.Node, _
    ByVal OpenCloseState As WELDAVIKAttachments.OpenCloseStates, _
    ByVal ArmedAnimationState As WELDAVIKAttachments.ArmedAnimationStates, _
    ByVal RelayAnimationState As WELDAVIKAttachments.RelayAnimationStates, _
    ByVal AlarmAnimationState As WELDAVIKAttachments.AlarmAnimationStates, _
    ByVal CommunicationAnimationState As WELDAVIKAttachments.CommunicationAnimationStates, _
    ByVal objAttachments As WELDAVIKAttachments, _
    ByVal PaletteName As String, _
    Optional ByVal GalaxyGroupArmAnimationState As WELDAVIKAttachments.GalaxyGroupArmAnimationStates = WELDAVIKAttachments.GalaxyGroupArmAnimationStates.NotRelavent, _
    Optional ByVal GalaxyGroupAlarmAnimationState As WELDAVIKAttachments.GalaxyGroupAlarmAnimationStates = WELDAVIKAttachments.GalaxyGroupAlarmAnimationStates.NotRelavent)

        ' The base constructor runs outside the Try, so its exceptions reach the caller; only the
        ' capture of the original styling is reported here.
        MyBase.New(outObjDiagram, SelectedNode, OpenCloseState, ArmedAnimationState, RelayAnimationState, AlarmAnimationState, CommunicationAnimationState, objAttachments, PaletteName, GalaxyGroupArmAnimationState, GalaxyGroupAlarmAnimationState)
        Try
            ' If the node exposes no FillStyle property, GetFillColor sets originalFillColor to
            ' Color.Empty and leaves the alpha factors and fore color at their default values.
            originalLineWidth = SelectedNode.LineStyle.LineWidth
            originalLineColor = SelectedNode.LineStyle.LineColor
            GetFillColor(SelectedNode, originalFillColor, originalColorAlphaFactor, originalForeColor, originalForeColorAlphaFactor)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name()
            If Not objComOper Is Nothing Then _
               objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try

    End Sub

    Public Overridable Function AnimateByLineAndFillColor(ByVal AlarmAnimationState As WELDAVIKAttachments.AlarmAnimationStates, _
    ByVal PreviousAlarmAnimationState As WELDAVIKAttachments.AlarmAnimationStates, _
    ByVal AutoSelectLastAlarm As Boolean) As Boolean

        Try
            ' Styling changes only when the state differs from the previous one, so repeating a
            ' state does not restyle the node; the selection clear and refresh below run either
            ' way.
            If Not AlarmAnimationState = PreviousAlarmAnimationState Then
                Select Case AlarmAnimationState
                    Case WELDAVIKAttachments.AlarmAnimationStates.Forced
                        ' Forced alarm: red outline of width 5 with a red fill.
                        SetLineColorAndWidth(frnSelectedNode, Color.Red, 5)
                        SetFillColor(frnSelectedNode, Color.Red)
                        frmMain.objLogFile.WriteLineToTextFile("Map/InputsGroup Forced Alarm Animation ...")

                    Case WELDAVIKAttachments.AlarmAnimationStates.Acknowledged
                        ' Acknowledged alarm: green outline of width 5 with a green fill.
                        SetLineColorAndWidth(frnSelectedNode, Color.Green, 5)
                        SetFillColor(frnSelectedNode, Color.Green)
                        frmMain.objLogFile.WriteLineToTextFile("Map/InputsGroup Acknowledged Alarm Animation ...")

                    ' Every other state restores the saved line color, width and fill color; for
                    ' example, moving from Forced to any other state returns the node to how it
                    ' looked at construction.
                    Case Else
                        'reset some of the stuff
                        SetLineColorAndWidth(frnSelectedNode, originalLineColor, originalLineWidth)
                        SetFillColor(frnSelectedNode, originalFillColor)
                End Select
            End If
            ClearSelectedNodesAndRefresh(AutoSelectLastAlarm)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            'Send to AM5
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:armed or alarmed animation error" & ex.Message, weldavikErrContext)
        End Try
    End Function

    Friend Sub SetLineColorAndWidth(ByRef aNode As Syncfusion.Windows.Forms.Diagram.Node, ByVal LineColor As System.Drawing.Color, ByVal LineWidth As Single)
        Try
            ' Writes directly onto the node's LineStyle; a node without one throws and the error
            ' is reported.
            aNode.LineStyle.LineWidth = LineWidth
            aNode.LineStyle.LineColor = LineColor
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            'Send to AM5
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    Friend Function SetFillColor(ByRef aNode As Syncfusion.Windows.Forms.Diagram.Node, ByVal FillColor As System.Drawing.Color) As Boolean
        Try
            ' Syncfusion.Windows.Forms.Diagram has had many updates since we last upgraded and
            ' as far as we can tell, the old method of retrieving the FillStyle no longer works.
            ' so we will try something else
            Dim properties As System.ComponentModel.PropertyDescriptorCollection = System.ComponentModel.TypeDescriptor.GetProperties(aNode, False)
            If Not properties Is Nothing AndAlso Not properties("FillStyle") Is Nothing Then
                Dim vFillStyle As Object = properties("FillStyle").GetValue(frnSelectedNode)
                ' The new color, the saved alpha factors and the saved fore color are set on the
                ' object the property returned; nothing is assigned back to the node.
                Dim the_fill_style As Syncfusion.Windows.Forms.Diagram.FillStyle = CType(vFillStyle, Syncfusion.Windows.Forms.Diagram.FillStyle)
                the_fill_style.Color = FillColor
                the_fill_style.ColorAlphaFactor = originalColorAlphaFactor
                the_fill_style.ForeColor = originalForeColor
                the_fill_style.ForeColorAlphaFactor = originalForeColorAlphaFactor
                SetFillColor = True
            Else
                SetFillColor = False
            End If

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            'Send to AM5
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try

    End Function
    ''' <summary>
    ''' Reads the fill style through the same property lookup as SetFillColor and hands its color,
    ''' alpha factor, fore color and fore alpha factor back through the ByRef arguments; the
    ''' constructor uses it to fill the original fields.
    ''' </summary>
    Friend Function GetFillColor(ByRef aNode As Syncfusion.Windows.Forms.Diagram.Node, _
    ByRef FillColor As System.Drawing.Color, _
    ByRef originalColorAlphaFactor As Integer, _
    ByRef originalForeColor As System.Drawing.Color, ByRef originalForeColorAlphaFactor As Integer) As Boolean

        ' Syncfusion.Windows.Forms.Diagram has had many updates since we last upgraded and
        ' as far as we can tell, the old method of retrieving the FillStyle no longer works.
        ' so we will try something else
        Try
            Dim properties As System.ComponentModel.PropertyDescriptorCollection = System.ComponentModel.TypeDescriptor.GetProperties(aNode, False)
            If Not properties Is Nothing AndAlso Not properties("FillStyle") Is Nothing Then
                Dim vFillStyle As Object = properties("FillStyle").GetValue(frnSelectedNode)
                Dim the_fill_style As Syncfusion.Windows.Forms.Diagram.FillStyle = CType(vFillStyle, Syncfusion.Windows.Forms.Diagram.FillStyle)
                FillColor = the_fill_style.Color
                originalColorAlphaFactor = the_fill_style.ColorAlphaFactor
                originalForeColor = the_fill_style.ForeColor
                originalForeColorAlphaFactor = the_fill_style.ForeColorAlphaFactor
                GetFillColor = True
            Else
                ' With no FillStyle only FillColor is reset, to Color.Empty; the other three
                ' outputs keep whatever values the caller passed in.
                FillColor = System.Drawing.Color.Empty
                GetFillColor = False
            End If

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            'Send to AM5
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Function

End Class 'WELDAVIKLineFillColorAnimation

#End Region
