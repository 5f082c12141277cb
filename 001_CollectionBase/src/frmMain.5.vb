' Diagram mouse events and periodic timers for the main form. MouseMove hit-tests the pointer and
' builds a tooltip from the node's symbol type. MouseUp selects the node and, on a right click,
' opens its context menu. DoubleClick runs the node's execute option. TimerSpread drains received
' messages and dispatches a refresh for each one by its key. TimerBlink toggles alarm layer 0 to
' make it blink, and TimerGrid closes an input or door menu once the alarm grid's current record
' no longer matches the node. The handlers share selectedDDSNode and ddsErrContext. Most of them
' pause TimerBlink while they run and turn it back on in a Finally block.
#Region " Imports "
Imports System.IO                       'StreamWriter
Imports System.Xml
Imports System.Runtime.InteropServices  'Marshal
Imports Microsoft.Win32                 'Registry
Imports Syncfusion.Windows.Forms                  'ExpandButtonInfoV2
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Syncfusion.Windows.Forms.Tools
Imports System.Threading
Imports System.Net.Dns
Imports System.Runtime.CompilerServices.RuntimeHelpers
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports Syncfusion.Windows.Forms.Diagram
#End Region
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    '***********************************************************************************
    'This class : Form main for Dynamic Diagrams System = DDS
    '             Active PID (Piping and instrumentation diagram)
    'Main properties: 
    '     - load mimic diagram
    '     - provide symbols with valid positions
    '     - Updating Diagram Symbols : input symbols, actions symbols, 
    '       camera symbols, output symbols, Door symbols, background symbols
    '***********************************************************************************
#Region "Declarations"

    ''' <summary>
    ''' ddsErrContext is rebuilt at the start of each handler as messageDDSErrContext plus the
    ''' method name, so a later SendErrorToAm5 call can report where the failure happened.
    ''' </summary>
    Private ddsErrContext, messageDDSErrContext As String
    ''' <summary>
    ''' Wraps the field selectedWELDAVIKNode. The handlers pass this property to GetDDSNodeAtPoint
    ''' together with hitNode; when the parameter is ByRef, VB writes the result back through the
    ''' setter. MouseMove resets it on every move, and DoubleClick and TimerGrid then read that
    ''' value.
    ''' </summary>
    Private Property selectedDDSNode() As DDSNode
        Get
            Return selectedWELDAVIKNode
        End Get
        Set(ByVal Value As DDSNode)
            selectedWELDAVIKNode = Value
        End Set
    End Property

#End Region

#Region "Main"
    ''' <summary>
    ''' Launches the main form
    ''' </summary>
    Public Shared Sub Main()
        ' Application.Run blocks until the main form closes, so this call lasts for the whole life
        ' of the application.
        Application.Run(New frmMain())
    End Sub
#End Region

#Region "Diagram -related"

#Region "MouseMove"
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Sets the default ToolTip with name corresponding to Port
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Private Sub diagram1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles diagram1.MouseMove
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            ' ToolTip1.Tag stores the last point where a tooltip was set. While the tooltip is
            ' active and the pointer is on exactly that point, the handler returns early so the
            ' same text is not set again.
            If ToolTip1.Active = False Then
                ToolTip1.Tag = e.Location
            Else
                If ToolTip1.Active AndAlso ToolTip1.Tag IsNot Nothing AndAlso CType(ToolTip1.Tag, Point).X = e.X AndAlso CType(ToolTip1.Tag, Point).Y = e.Y Then
                    Return
                End If
            End If
            Dim LabelSymbols As String = ""
            Dim mode As String = ""
            Dim id As Long
            Dim operat As Operational
            Dim hitNode As Node = Nothing
            ' Cleared before the hit test, so a move over empty space or a failed lookup leaves no
            ' stale selection for DoubleClick or TimerGrid.
            selectedDDSNode = Nothing
            If diagram1.Controller.NodesHit.Count = 0 Then
                Return
            End If
            ' Blinking stops while the tooltip is worked out. A Return inside Try still runs the
            ' Finally block, so every early exit below turns TimerBlink back on.
            TimerBlink.Enabled = False
            VisibleAlarmLayer()

            ' With a button held down, the handler makes the alarm layer visible and returns
            ' without a tooltip, leaving clicks and drags to MouseUp.
            If (e.Button = Windows.Forms.MouseButtons.Right) OrElse (e.Button = Windows.Forms.MouseButtons.Left) Then
                Return
            End If

            If GetDDSNodeAtPoint(e.Location, selectedDDSNode, hitNode) = False OrElse hitNode Is Nothing Then
                Return
            End If

            ' A zero-size rectangle at the pointer only intersects when the pointer is strictly
            ' inside the node bounds. For bounds (10,10,20,20), a pointer at (15,15) activates the
            ' tooltip, but one at (10,15) does not, because the left edge is excluded.
            Dim rcMousePosition As New RectangleF(diagram1.Controller.MouseLocation.X, diagram1.Controller.MouseLocation.Y, 0F, 0F)
            ToolTip1.Active = hitNode.BoundingRectangle.IntersectsWith(rcMousePosition)
            ' A diagram node was hit but has no DDS data, so it is labelled as unallocated.
            If selectedDDSNode Is Nothing Then
                LabelSymbols = objTranslation.UNALLOCATED_SYMBOL
            Else
                With selectedDDSNode
                    Select Case .SymbolType
                        Case DDSPositionSymbol.SymbolTypes.Door, _
                             DDSPositionSymbol.SymbolTypes.Input, DDSPositionSymbol.SymbolTypes.Output, _
                             DDSPositionSymbol.SymbolTypes.Camera, _
                             DDSPositionSymbol.SymbolTypes.Shutter, DDSPositionSymbol.SymbolTypes.KeyPad, _
                             DDSPositionSymbol.SymbolTypes.TriCam
                            ' A ComponentID of zero or less means no component is allocated; such
                            ' symbols fall to the UNALLOCATED_SYMBOL label below.
                            If (.ComponentID > 0) Then
                                LabelSymbols = selectedDDSNode.ComponentName
                                Select Case .SymbolType
                                    Case DDSPositionSymbol.SymbolTypes.Output
                                        ' If the state matches none of the three cases, mode stays
                                        ' empty and the label ends in " ()", e.g. "Pump1 ()".
                                        Select Case .CommunicationAnimationState
                                            Case DDSAttachments.CommunicationAnimationStates.Error
                                                mode = objTranslation.COMM_ERROR
                                            Case DDSAttachments.CommunicationAnimationStates.NotActive
                                                mode = objTranslation.NOT_ACTIVE
                                            Case DDSAttachments.CommunicationAnimationStates.Ok
                                                mode = objTranslation.COMM_OK
                                        End Select
                                        LabelSymbols = LabelSymbols & " (" & Trim(mode) & ")"
                                    Case DDSPositionSymbol.SymbolTypes.Door, DDSPositionSymbol.SymbolTypes.Input
                                        operat = New Operational
                                        ' A door is checked for arming by its door input ID, not
                                        ' by its component ID.
                                        If .SymbolType = DDSPositionSymbol.SymbolTypes.Door Then
                                            id = .DoorInputID
                                        Else
                                            id = .ComponentID
                                        End If
                                        If operat.isArmed(id) Then
                                            LabelSymbols = LabelSymbols & " (" & Trim(objTranslation.ARMED) & ")"
                                        Else
                                            LabelSymbols = LabelSymbols & " (" & Trim(objTranslation.NOT_ARMED) & ")"
                                        End If
                                End Select
                            Else
                                LabelSymbols = objTranslation.UNALLOCATED_SYMBOL
                            End If
                        Case DDSPositionSymbol.SymbolTypes.LinkingAction
                            LabelSymbols = .ExecuteObjName
                            ' In multi-site mode, links to the network diagram get the site name
                            ' added. For example, a name starting with NETWORK_DIAGRAM becomes
                            ' that name plus "_" plus the site found from .SOC.
                            If Not (objIni Is Nothing) AndAlso objIni.MultiSite AndAlso LabelSymbols.StartsWith(NETWORK_DIAGRAM) Then
                                LabelSymbols = LabelSymbols + "_" + DDSMapDiagram.GetSiteNameBySOC(.SOC)
                            End If
                        Case DDSPositionSymbol.SymbolTypes.Action, DDSPositionSymbol.SymbolTypes.Procedure
                            ' A SelectMap symbol only shows its target name when ExecuteObjID is
                            ' positive. Any other execute type, or a map with no target, is shown
                            ' as a free symbol.
                            If ((.ExecuteType = DDSPositionSymbol.ExecuteTypes.ActivateAction OrElse _
                                 .ExecuteType = DDSPositionSymbol.ExecuteTypes.ActivateCamera) OrElse _
                                .ExecuteType = DDSPositionSymbol.ExecuteTypes.ActivateProcess) OrElse _
                                (.ExecuteType = DDSPositionSymbol.ExecuteTypes.SelectMap AndAlso .ExecuteObjID > 0) Then
                                LabelSymbols = .ExecuteObjName
                            Else
                                LabelSymbols = objTranslation.FREE_SYMBOL
                            End If
                    End Select
                End With
            End If
            ToolTip1.SetToolTip(diagram1, LabelSymbols)
            ' Storing the point lets the next MouseMove at the same place return early through the
            ' check at the top.
            ToolTip1.Tag = e.Location
        Catch ex As Exception
            ' Errors are reported with the exception's HRESULT and the stored context, and not
            ' rethrown, so a failing mouse move does not end the UI thread.
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        Finally
            ' Re-enabling the timer has its own handler, so a failure there is reported as well
            ' instead of escaping from the Finally block.
            Try
                TimerBlink.Enabled = True
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Try
    End Sub
#End Region

#Region "ControllerMouseUp"
    ''' <summary>
    ''' Occurs when a symbol is clicked 
    ''' Show ContextMenu permitted by Type of Symbol
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub diagram1_ControllerMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles diagram1.MouseUp
        Dim hasComponentAllocated As Boolean
        Dim alarmState As DDSAttachments.AlarmAnimationStates
        Dim layerType As DDSLayer.LayerTypes
        Dim hitNode As Node
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            hitNode = Nothing
            TimerBlink.Enabled = False

            ' A click on empty space only syncs the zoom combo and track bar. Exit Try skips the
            ' rest, but the Finally block still turns blinking back on.
            If diagram1.Controller.NodesHit.Count = 0 Then
                UpdateComboAndTrackBarZoom()
                Exit Try
            End If

            ' Clicks with any button other than left or right drop the current selection and do
            ' nothing else.
            If (Not (e.Button = Windows.Forms.MouseButtons.Right) AndAlso Not (e.Button = Windows.Forms.MouseButtons.Left)) Then
                'cancel the other active selection, by clearing the selectionlist already active
                diagram1.Controller.NodesHit.Clear()
                Exit Try
            End If

            ' Both a hit diagram node and its DDS data are needed; otherwise no selection and no
            ' menu.
            If (Not GetDDSNodeAtPoint(e.Location, selectedDDSNode, hitNode) OrElse (hitNode Is Nothing)) OrElse (selectedDDSNode Is Nothing) Then
                Exit Try
            End If

            ' The node's alarm state is the starting value given to the menu. For inputs and
            ' doors, it is passed into the grid lookup below.
            alarmState = selectedDDSNode.AlarmAnimationState
            Select Case selectedDDSNode.SymbolType
                Case DDSPositionSymbol.SymbolTypes.Input, DDSPositionSymbol.SymbolTypes.Door
                    'Launch Context menu : Find only if the symbol is not Allocated 
                    If FindCellTextByColumn(selectedDDSNode.GetComponentInputID().ToString(), True, alarmState) Then
                        hasComponentAllocated = True
                    Else
                        alarmState = DDSAttachments.AlarmAnimationStates.Confirmed
                    End If
                ' These symbol types need no extra checks and go straight on to selection and the
                ' menu.
                Case DDSPositionSymbol.SymbolTypes.Output, DDSPositionSymbol.SymbolTypes.Camera, _
                    DDSPositionSymbol.SymbolTypes.Shutter, _
                    DDSPositionSymbol.SymbolTypes.KeyPad, DDSPositionSymbol.SymbolTypes.TriCam

                    'Launch Context menu for ACTIONS 
                Case DDSPositionSymbol.SymbolTypes.LinkingAction
                    'save the MapID allocated to the SOURCE action symbol into the table 'Map Table of each controller 
                    SaveMapPropertiesInMapTable(objMapDiagram.MapID)
                Case DDSPositionSymbol.SymbolTypes.Action, DDSPositionSymbol.SymbolTypes.Procedure
                    ' An action or procedure takes part only if its node Tag is set and not zero
                    ' and an execute type is chosen. For example, a Tag of 0 ends the handler with
                    ' no selection.
                    If Not (((Not (selectedDDSNode.node.Tag) Is Nothing) AndAlso Not (CLng(selectedDDSNode.node.Tag) = 0)) AndAlso _
                        (selectedDDSNode.ExecuteType <> DDSPositionSymbol.ExecuteTypes.NothingChecked)) Then
                        Exit Try
                    End If
                ' Any other symbol type is neither selected nor given a menu.
                Case Else
                    Exit Try
            End Select

            'Saves the symbol ID and symbol type in this object (to be able to display alarm )
            Me.objDiagram.AddToSelectionList(selectedDDSNode.node, True)

            If e.Button = Windows.Forms.MouseButtons.Right Then
                ' layerType is passed as declared, never assigned in this handler. NodesHit is
                ' cleared after the menu so the next event starts with no hit nodes.
                ShowNodeContextMenu(e, hasComponentAllocated, alarmState, layerType)
                diagram1.Controller.NodesHit.Clear()
            End If
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        Finally
            Try
                TimerBlink.Enabled = True
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Try
    End Sub
#End Region

#Region "DoubleClick"
    ''' <summary>
    ''' Perform the node Action : Display AM5 pages , Active procedure
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub diagram1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles diagram1.DoubleClick
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            ' Runs only when the double click hit a node and the mouse handlers left a selected
            ' DDS node; the Finally block clears NodesHit in every case.
            If diagram1.Controller.NodesHit.Count = 0 Then
                Exit Try
            End If

            If selectedDDSNode Is Nothing Then
                Exit Try
            End If
            ActivateExecuteOption()
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        Finally
            Try
                diagram1.Controller.NodesHit.Clear()
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Try
    End Sub
#End Region

#End Region

#Region "Timers"

    ''' <summary>
    ''' EventHandler for TimerSpread_Tick
    ''' contact Oper COM to handle and fulfill specific behavior
    ''' ( show/hide layer alarm, blinking alarm symbols, 
    '''   update the new value for XY of symbols   )
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TimerSpread_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerSpread.Tick
        Dim Params As ArrayList
        Dim msgToSend As Object
        Dim msgDictionary As SortedList
        Dim allowAction As String
        Dim columnIndex As Integer
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            msgDictionary = Nothing
            'Perform Actions stored in the MsgDictionary sorted list. 
            If prvObjComOper.CollectSpreadReceivedMsgs(msgDictionary) = False Then
                Exit Try
            End If
            ' A missing dictionary just returns. An empty one triggers a connectivity test instead
            ' of message handling; any messages at all mark the connection as valid again.
            If msgDictionary Is Nothing Then
                Return
            ElseIf (msgDictionary.Count = 0) Then
                TestAm5Connectivity()
                Exit Try
            End If
            BackToValidAm5Connectivity()

            ' Messages are handled in the SortedList's key order. Each value is an ArrayList whose
            ' first two items go to perform, and each key names the refresh to run.
            For msgIndex As Integer = 0 To msgDictionary.Count - 1
                Params = CType(msgDictionary.GetValueList()(msgIndex), ArrayList)
                'execute commands

                prvObjComOper.perform(Params(0).ToString(), Params(1).ToString(), NbRed, NbGreen)

                ' Blinking, the lock on msgToSend and the wait cursor are set up for each message.
                ' The inner Finally block undoes all three, even if a refresh throws.
                TimerBlink.Enabled = False
                msgToSend = New Object
                Monitor.Enter(msgToSend)
                Me.Cursor = Cursors.WaitCursor
                allowAction = msgDictionary.GetKeyList()(msgIndex).ToString()
                ' A key containing "##" has everything from its first "#" removed, but only in
                ' multi-site mode or for actual-mode keys. For example, "Refresh_aaXML##2" has
                ' IndexOf("#") = 13, giving "Refresh_aaXML".
                If (IsMultiSite() OrElse allowAction.StartsWith("Refresh_ActualMode_XML")) AndAlso allowAction.Contains("##") Then
                    columnIndex = allowAction.IndexOf("#")
                    allowAction = allowAction.Substring(0, columnIndex)
                End If

                Try
                    'depend regarding  change and respective XML
                    Select Case allowAction
                        Case "Refresh_ioXML" 'refresh of the current window screen, including blinkers and new XY position of symbols.
                            If prvObjComOper.CmdIOXML IsNot Nothing Then
                                ' BeginUpdate is paired with EndUpdate in a Finally block, so a
                                ' throwing refresh cannot leave the diagram stuck in update mode.
                                diagram1.BeginUpdate()
                                Try
                                    ' The log gets a timestamped key, the received IO XML and a
                                    ' separator line before the symbols are updated from it.
                                    objLogFile.WriteLineToTextFile(Now() & allowAction & " arrived ...")
                                    objLogFile.WriteLineToTextFile(prvObjComOper.objIOXML.WS_ioXML.xml.ToString())
                                    objLogFile.WriteDashLineToTextFile()

                                    UpdateSymbolsWithIO()
                                Catch ex As Exception
                                    objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error RefreshIO:" & ex.Message, ddsErrContext)
                                Finally
                                    diagram1.EndUpdate()
                                End Try
                            End If

                        Case "Refresh_aaXML"                    'checks from xml the states of symbolsToSend  
                            If prvObjComOper.CmdAAXML IsNot Nothing Then
                                diagram1.BeginUpdate()
                                Try
                                    ' Counters and the alarm grid's data source are refreshed
                                    ' before the symbols, so the symbol update runs after the new
                                    ' grid data is set.
                                    UpdateCounters()
                                    objLogFile.WriteDashLineToTextFile()
                                    objLogFile.WriteLineToTextFile(Now() & allowAction & " : Msg to be handled ... in TimerSpread_Tick()")

                                    objLogFile.WriteDashLineToTextFile()
                                    objLogFile.WriteLineToTextFile(prvObjComOper.objAAXML.WS_aaXMLDotNet.InnerXml.ToString())
                                    objLogFile.WriteDashLineToTextFile()

                                    SetGridAlarmsDataSource()
                                    UpdateSymbolsWithAA()
                                Catch ex As Exception
                                    objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error RefreshAA:" & ex.Message, ddsErrContext)
                                Finally
                                    diagram1.EndUpdate()
                                End Try

                                'After reading the new rescent AAXML associated
                                'with each fidle to be lanced   
                                'will set/reset(as default behaviour ) the layer with alarms
                                'in the current layout
                                HandleUserRecordSelection(False, False, False)

                                ' If the overview viewport has moved right by more than a tenth of
                                ' the PictureBox width, it is reset to X 0, keeping its Top. For
                                ' example, with a width of 500 the limit is 50, so a Left of 60 is
                                ' reset.
                                If overviewControl1.ViewportBounds.Left > (PictureBox1.Width / 10) Then
                                    overviewControl1.ViewportBounds = New RectangleF(0, overviewControl1.ViewportBounds.Top, overviewControl1.Width, overviewControl1.Height)
                                End If
                            End If

                        Case "Refresh_ActualMode_XML"
                            ' Here BeginUpdate is inside the Try block; the Finally block still
                            ' calls EndUpdate.
                            If prvObjComOper.CmdActualModeXML IsNot Nothing Then
                                Try
                                    diagram1.BeginUpdate()
                                    objLogFile.WriteLineToTextFile(Now() & allowAction & " arrived ...")
                                    objLogFile.WriteLineToTextFile(prvObjComOper.objActualModeXML.WS_ActualModeXML.xml.ToString())
                                    objLogFile.WriteLineToTextFile("-----------------------------------------")
                                    UpdateSymbolsWithActualMode()
                                Catch ex As Exception
                                    objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error RefreshAA:" & ex.Message, ddsErrContext)
                                Finally
                                    diagram1.EndUpdate()
                                End Try
                            End If
                        Case "DoSyncFromExternal"
                            ' The external table sync only runs when IsGalaxy is set; otherwise
                            ' this key is ignored.
                            If IsGalaxy Then
                                diagram1.BeginUpdate()
                                Try
                                    objLogFile.WriteDashLineToTextFile()
                                    objLogFile.WriteLineToTextFile(Now() & allowAction & " : Msg to be handled ... in TimerSpread_Tick()")
                                    objLogFile.WriteDashLineToTextFile()
                                    CheckExternalTableAndUpdateGalaxyActionSymbols()
                                Catch ex As Exception
                                    objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error RefreshAA:" & ex.Message, ddsErrContext)
                                Finally
                                    diagram1.EndUpdate()
                                End Try
                            End If
                        Case "Refresh_CommunicationDataTable"
                            'After any change in the AM table the current screen will be re-loaded 
                            'for any change,and the TRUE state signaled ,all the symbols receiving this state 
                            'from CommunicationAttachments will receive in return the OK animation
                            '1. the  measuredanimation state  of symbols
                            If objCTRLComm.ShouldUpdateControllersState Then
                                Try
                                    diagram1.BeginUpdate()
                                    UpdateSymbolsWithCommunicationDataTable()
                                Catch ex As Exception
                                    objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error RefreshAA:" & ex.Message, ddsErrContext)
                                Finally
                                    diagram1.EndUpdate()
                                End Try
                            End If
                            'After reading CommunicationDataTable associated
                            'with each fidle to be lanced   
                            'will set/reset(as default behaviour ) the layer with alarms
                            'in the current layout
                            HandleUserRecordSelection(False, False, False)

                            If overviewControl1.ViewportBounds.Left > (PictureBox1.Width / 10) Then
                                overviewControl1.ViewportBounds = New RectangleF(0, overviewControl1.ViewportBounds.Top, overviewControl1.Width, overviewControl1.Height)
                            End If
                    End Select
                    ' Cleared after each handled message. An exception in the dispatch jumps past
                    ' this line, leaving ReceivedMsg as it was.
                    prvObjComOper.ReceivedMsg = ""

                Catch ex As Exception
                    objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
                Finally
                    ' Releases the lock taken for this message and restores the cursor and
                    ' blinking, whatever happened in the dispatch.
                    Monitor.Exit(msgToSend)
                    Me.Cursor = Cursors.Default
                    TimerBlink.Enabled = True
                End Try
            Next

            ' Only reached after a non-empty batch has been processed, so these timestamps record
            ' the last tick that actually received messages.
            LastTimeConnectivityTested = Now
            LastTimeConnectivitySignalSent = DateTime.MinValue
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' EventHandler for TimerBlink_Tick
    ''' Swap colors of symbols in layer alarm
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TimerBlink_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerBlink.Tick
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            ' Nothing blinks when the diagram has no layers or layer 0 is empty.
            If diagram1.Model.Layers Is Nothing OrElse _
               diagram1.Model.Layers.Count = 0 OrElse _
               diagram1.Model.Layers(0).Count = 0 Then
                Exit Try
            End If
            ' Pending window messages are handled before the toggle so the UI stays responsive
            ' while the timer runs.
            System.Windows.Forms.Application.DoEvents()
            diagram1.Model.BeginUpdate()

            ' Each tick flips layer 0's visibility, so one on-off blink cycle takes two ticks.
            ' RefreshDiagram then repaints the result.
            diagram1.Model.Layers(0).Visible = Not (diagram1.Model.Layers(0).Visible)

            diagram1.Model.EndUpdate()
            RefreshDiagram()
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' EventHandler for TimerGrid_Tick
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TimerGrid_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerGrid.Tick
        Dim inputID As Long
        Dim contextMenu As ContextMenuStripEx
        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            ' With no selected node, every context menu is closed and the timer stops itself until
            ' it is enabled again.
            If selectedDDSNode Is Nothing Then
                CloseAllContextsMenu()
                TimerGrid.Enabled = False
                Return
            End If
            With selectedDDSNode
                ' Doors and inputs each have their own ID and menu. Other symbol types skip the
                ' check below.
                If .SymbolType = DDSPositionSymbol.SymbolTypes.Door Then
                    inputID = .DoorInputID
                    contextMenu = DoorContextMenuStrip
                ElseIf .SymbolType = DDSPositionSymbol.SymbolTypes.Input Then
                    inputID = .ComponentID
                    contextMenu = InputContextMenuStrip
                Else
                    contextMenu = Nothing
                End If
                If .SymbolType = DDSPositionSymbol.SymbolTypes.Door OrElse .SymbolType = DDSPositionSymbol.SymbolTypes.Input Then
                    ' For a node in an acknowledged, forced or left-open-too-long state, the menu
                    ' closes once the grid's current record points to another input. For example,
                    ' a node with input 42 and a current grid row with INPUT_ID 17 closes the menu
                    ' and stops the timer.
                    If (.AlarmAnimationState = DDSAttachments.AlarmAnimationStates.Acknowledged OrElse _
                        .AlarmAnimationState = DDSAttachments.AlarmAnimationStates.Forced OrElse _
                        .AlarmAnimationState = DDSAttachments.AlarmAnimationStates.LeftOpenTooLong) AndAlso _
                    (CLng(gridAlarms.Table.CurrentRecord.GetValue(INPUT_ID)) <> inputID) Then
                        contextMenu.Close()
                        TimerGrid.Enabled = False
                    End If
                End If
            End With
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub
#End Region


End Class
