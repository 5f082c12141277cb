' Handles alarm actions on the main form: it copies the operator's selected grid row into shared
' fields, asks for confirmation comments, sends acknowledge, confirm and input-mode requests
' through prvObjComOper, and switches the diagram to the map that holds an alarmed input.
' ConfirmSelectedAlarm, LoadAlarmedDiagramIfExists and the grid properties item read the
' selectedRow* fields that SetSelectedRowFields fills from the grid's current record, so that
' method must run first for the right row to be used. ShowNodeContextMenu shows a symbol menu
' whose first two items are enabled from alarm state and permissions, while
' ControlAllScreenOptions sets visibility and enablement of the whole menu set. Most methods catch
' exceptions and report them through objComOper.SendErrorToAm5, with ddsErrContext naming the
' method, instead of raising them to the caller.
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports Syncfusion.Grouping

Imports System.Runtime.InteropServices
Imports System.Data.OleDb

Imports DDSLayer
Imports DDSPositionSymbol

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Confirms an alarm after a policy check and a comments dialog. When the input is still open,
    ''' alarmConfirmationType decides what happens: 0 goes on silently, 1 shows a prohibition
    ''' message and stops, and 2 asks Yes/No and stops on No. Any other value goes on as 0 does. The
    ''' name, date and type name come from the selectedRow* fields rather than from InputID, so
    ''' those fields must already describe the same row.
    ''' </summary>
    Private Sub ConfirmSelectedAlarm(ByVal InputID As Long, ByVal IsInputOpen As Boolean, ByVal SpreadServerName As String)

        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            ' Blinking is paused while the dialogs are open. The Finally block turns it back on
            ' for every path, including the Exit Sub returns, because Exit Sub inside a Try still
            ' runs Finally.
            TimerBlink.Enabled = False
            Dim txtAckComments As String = ""

            If IsInputOpen Then
                Select Case alarmConfirmationType
                    Case 0

                    Case 1
                        MessageBox.Show(objTranslation.PROHIBIT_CONFIRM_ALARM_ON, objTranslation.ALARMS_CONFIRMATION, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    Case 2
                        If MessageBox.Show(objTranslation.WARN_CONFIRM_ALARM_ON, objTranslation.ALARMS_CONFIRMATION, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.No Then
                            Exit Sub
                        End If
                End Select
            End If

            ' Only an OK result from the dialog sends the confirmation; Cancel sends nothing.
            If GetConfirmationText(selectedRowName, selectedRowDate, selectedRowTypeName, txtAckComments) Then
                ' The server name is passed only in multi-site mode and is Nothing otherwise. IIf
                ' evaluates both branches before it chooses, which has no effect here because both
                ' are plain values.
                prvObjComOper.ConfirmAlarm(InputID, selectedRowName, AppUserID, AppUserName, txtAckComments, prvObjComOper.ReceivedMsg, IIf(IsMultiSite, SpreadServerName, Nothing))
            End If
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        Finally
            ' The nested Try keeps a failure while re-enabling the timer from escaping the Finally
            ' block.
            Try
                TimerBlink.Enabled = True
            Catch ex As Exception
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' The grid actions and the confirmation dialog read the row the operator chose from these
    ''' fields: they are taken from the grid's current record when it is clicked, found for a
    ''' symbol, moved to the newest alarm, or opened with the context menu. The Instruction panel
    ''' shows the row's instruction.
    ''' </summary>
    Private Sub SetSelectedRowFields()
        ' With no current record, the fields keep their previous values, so later actions still
        ' act on the last selected row.
        If gridAlarms.Table.CurrentRecord Is Nothing Then Exit Sub
        With gridAlarms.Table.CurrentRecord
            ' There is no Try in this method, so a conversion failure, such as a DBNull in the
            ' input ID column, reaches the caller.
            selectedRowID = CLng(.GetValue(INPUT_ID))
            selectedRowName = .GetValue(INPUT_NAME)
            selectedRowDate = .GetValue(ALARM_DATE)
            selectedRowTypeName = .GetValue(ALARM_TYPE_NAME)
            selectedRowType = .GetValue(ALARM_TYPE)
            selectedRowAlarmValue = .GetValue(ACTIVE_ALARM_VALUE)
            selectedRowSpreadServerName = .GetValue(ALARM_SERVER_NAME)
        End With
        ' The instruction is read at position selectedRowID minus one, so input ID 5 reads
        ' position 4 of InputsInstructionCollection.
        rtxtInstruction.Text = CStr(InputsInstructionCollection(CInt(selectedRowID) - 1))
    End Sub

    ''' <summary>
    ''' Sends an acknowledge for the input with the current user and the selected row's name. Unlike
    ''' ConfirmSelectedAlarm, it shows no dialog and passes the server name as given, whether or not
    ''' the site is multi-site.
    ''' </summary>
    Private Sub AcknowledgeSelectedAlarm(ByVal InputID As Long, ByVal SpreadServerName As String)

        Try
            prvObjComOper.AcknowledgeAlarm(InputID, selectedRowName, AppUserID, AppUserName, prvObjComOper.ReceivedMsg, SpreadServerName)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Selects a map by name, using the name's position in biComboMaps.ChoiceList as the map index,
    ''' so the combo's order must match the order objMapDiagram uses for indexes. It returns False
    ''' for Nothing and for a name not in the list. Because the Catch does not return, it also
    ''' returns the default False after a logged exception.
    ''' </summary>
    Private Function SetANewMap(ByVal MapName As String) As Boolean

        Dim IndexOf As Integer
        Try
            If MapName Is Nothing Then Return False
            IndexOf = biComboMaps.ChoiceList.IndexOf(MapName)
            If IndexOf < 0 Then
                Return False
            End If
            objMapDiagram.SetMapPropertiesByMapIndex(IndexOf)
            Return True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try

    End Function

    ''' <summary>
    ''' Finds which map holds the selected alarm's input and switches to it through LoadAnotherMap;
    ''' selectedRowID must already be set. The input lookup runs first, then the door lookup, and
    ''' the first row's Map_ID picks the map. It returns False when no nonzero map ID exists, when
    ''' neither lookup finds a row, when Map_ID is 0, or after a logged exception.
    ''' </summary>
    Private Function LoadAlarmedDiagramIfExists() As Boolean

        Try
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name

            Dim mapID As Long = objMapDiagram.MapID

            ' Check if current file name is present in DB, otherwise try last MapID again
            If mapID = 0 Then
                ' Logged with code "0" as a diagnostic before falling back to the previous map
                ' fields.
                objComOper.SendErrorToAm5("0", "mapID = 0 or empty!", ddsErrContext)
                ' If the previous map fields give a nonzero MapID, the lookup below uses it.
                objMapDiagram.BackPreviousMapFields()

                mapID = objMapDiagram.MapID
                If mapID = 0 Then
                    objComOper.SendErrorToAm5("0", "mapID = 0 or empty!", ddsErrContext)
                    ' Both the current and the previous map fields give 0, so no lookup is tried.
                    Return False
                End If
            End If

            Dim objDDSDB As New DDSDB
            Dim dtbDiagram As DataTable
            ' A Nothing table, a Nothing Rows collection and zero rows are all treated below as no
            ' match.
            dtbDiagram = objDDSDB.GetDiagramByInputID(selectedRowID, mapID)

            ' Try for door
            If dtbDiagram Is Nothing OrElse dtbDiagram.Rows Is Nothing OrElse dtbDiagram.Rows.Count = 0 Then
                dtbDiagram = objDDSDB.GetDiagramByDoorInputID(selectedRowID, mapID)
                If dtbDiagram Is Nothing OrElse dtbDiagram.Rows.Count = 0 Then
                    Return False
                End If
            End If

            ' Only the first row is used when the query returns several. A DBNull Map_ID makes
            ' CLng throw, which ends in the Catch and returns False.
            Dim mapToLoadID As Long = CLng(dtbDiagram.Rows(0).Item("Map_ID"))
            If mapToLoadID = 0 Then
                Return False
            End If

            ' The map ID is turned into a name without extension for LoadAnotherMap, whose result
            ' becomes this method's result.
            Dim MapName As String = objMapDiagram.GetMapWithoutExtension(mapToLoadID)
            Return LoadAnotherMap(MapName, True)

        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try

    End Function

    ''' <summary>
    ''' Shows the active and acknowledged counts in the status bar, each padded with one space on
    ''' both sides, so an NbRed of 3 shows as " 3 ".
    ''' </summary>
    Private Sub UpdateCounters()

        Try
            sbiNumOfActiveAlarms.Text = " " & NbRed.ToString & " "
            sbiNumOfAcknowledgedAlarms.Text = " " & NbGreen.ToString & " "
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' Tells whether an input ID string appears in the alarms grid by running the grid's find with
    ''' a case-sensitive match, starting from the first filtered row in the input ID column. As a
    ''' side effect, the current cell is moved to that first row. It returns False for an empty
    ''' grid, when nothing matches, and after a logged exception.
    ''' </summary>
    Public Function IsAlarmedInputID(ByVal strInputID As String) As Boolean
        Dim optionFound As Object
        Try
            'If there is no record in activealarm dagram.records.count is zero
            If gridAlarms.Table.Records.Count = 0 Then
                Return False
            End If

            ' The column is found by the field name dcInputID and then converted from field index
            ' to column index, so reordering the grid's columns does not change which column is
            ' searched.
            Dim ActiveAlarmsInputID_Index As Integer = gridAlarms.TableDescriptor.NameToField("dcInputID")
            Dim ActiveAlarmsInputID_Column As Integer = gridAlarms.TableDescriptor.FieldToColIndex(ActiveAlarmsInputID_Index)

            'mov current to the first row of grid
            Dim aRecord As Record = gridAlarms.Table.FilteredRecords(0)
            ' The record's position among the display elements is used as the row index, because
            ' CurrentCell.MoveTo addresses cells by display row rather than by record index.
            Dim rowIndex As Integer = gridAlarms.Table.DisplayElements.IndexOf(aRecord)

            gridAlarms.TableControl.CurrentCell.MoveTo(rowIndex, ActiveAlarmsInputID_Column)

            Dim findReplaceDialogSink As Syncfusion.Windows.Forms.Grid.GridFindReplaceDialogSink
            Dim findReplaceEventArgs As Syncfusion.Windows.Forms.Grid.GridFindReplaceEventArgs


            findReplaceDialogSink = New Syncfusion.Windows.Forms.Grid.GridFindReplaceDialogSink(gridAlarms.TableControl)

            Dim optFindOptions As Syncfusion.Windows.Forms.Grid.GridFindTextOptions = Syncfusion.Windows.Forms.Grid.GridFindTextOptions.None

            ' MatchCase is the only option added to None.
            optFindOptions = optFindOptions Or Syncfusion.Windows.Forms.Grid.GridFindTextOptions.MatchCase

            ' The replace text is empty because these arguments are used only for a find.
            findReplaceEventArgs = New Syncfusion.Windows.Forms.Grid.GridFindReplaceEventArgs(strInputID, "", optFindOptions, Nothing)

            optionFound = findReplaceDialogSink.Find(findReplaceEventArgs)
            ' A Nothing result means that no cell matched.
            If optionFound Is Nothing Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Returns the type of the first layer in diagram1 that holds the tag, checking layers in
    ''' order, or NotALayer when none does. For Each casts each layer to DDSLayer, so a layer of
    ''' another type raises an exception that is logged. After a logged exception, the function
    ''' falls through and returns the zero value of LayerTypes.
    ''' </summary>
    Private Function GetSymbolLayer(ByVal tag As Long) As LayerTypes

        Dim Lay As DDSLayer
        Try
            For Each Lay In diagram1.Model.Layers
                If Lay.IsTagInLayer(tag) Then
                    Return Lay.GetLayerType
                End If
            Next
            Return LayerTypes.NotALayer
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try

    End Function

    ''' <summary>
    ''' Sends ActivateDeactiveInput for the input with the value 1. ReturnToNormalMode sends the
    ''' same request with 9. Errors in both are logged rather than raised.
    ''' </summary>
    Private Sub InputDeactivation(ByVal InputID As Long)

        Try
            prvObjComOper.ActivateDeactiveInput(InputID, 1, prvObjComOper.ReceivedMsg)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        Finally
        End Try

    End Sub

    Private Sub ReturnToNormalMode(ByVal InputID As Long)

        Try
            prvObjComOper.ActivateDeactiveInput(InputID, 9, prvObjComOper.ReceivedMsg)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Shows the modal comments dialog, seeded with the row's name, date and type name. outComments
    ''' is set only on OK, so the caller's variable keeps its earlier value otherwise. The return
    ''' value compares the form's DialogResult with OK again, which matches what ShowDialog
    ''' returned. After a logged exception, it returns False.
    ''' </summary>
    Private Function GetConfirmationText(ByVal inInputName As String, ByVal inAlarmDate As String, ByVal inAlarmTypeName As String, ByRef outComments As String) As Boolean

        Try
            Dim frmConfirmationComments As New DialogUtility.GetConfirmationComments(inInputName, inAlarmDate, inAlarmTypeName)
            If frmConfirmationComments.ShowDialog() = DialogResult.OK Then
                outComments = frmConfirmationComments.Comments
            End If
            Return frmConfirmationComments.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try

    End Function

    ''' <summary>
    ''' Shows the menu that matches the clicked symbol's type at the mouse position on diagram1. The
    ''' door and reader-input menus first have their first two items set by HandleAlarmOptions.
    ''' Symbol types without a menu, and free symbols with an unhandled execute type, leave through
    ''' Exit Sub and skip RefreshDiagram and the grid timer restart.
    ''' </summary>
    Private Sub ShowNodeContextMenu(ByVal e As MouseEventArgs, ByVal isAlarmed As Boolean, ByVal AlarmAnimationState As DDSAttachments.AlarmAnimationStates, ByVal SelectedSymbolLayerType As DDSLayer.LayerTypes)
        Try
            With selectedDDSNode
                Select Case .SymbolType
                    Case SymbolTypes.Door
                        HandleAlarmOptions(isAlarmed, DoorContextMenuStrip, AlarmAnimationState)
                        DoorContextMenuStrip.Show(diagram1, New System.Drawing.Point(e.X, e.Y))
                    Case SymbolTypes.Reader_Input
                        HandleAlarmOptions(isAlarmed, InputContextMenuStrip, AlarmAnimationState)
                        InputContextMenuStrip.Show(diagram1, New System.Drawing.Point(e.X, e.Y))
                    Case SymbolTypes.Output
                        OutputContextMenuStrip.Show(diagram1, New System.Drawing.Point(e.X, e.Y))
                    Case SymbolTypes.Elevator_Controller
                        ControllerContextMenuStrip.Show(diagram1, New System.Drawing.Point(e.X, e.Y))
                    Case SymbolTypes.Camera
                        CameraContextMenuStrip.Show(diagram1, New System.Drawing.Point(e.X, e.Y))
                    Case SymbolTypes.MESH_Network
                        NetworkContextMenuStrip.Show(diagram1, New System.Drawing.Point(e.X, e.Y))
                    Case SymbolTypes.Input_Group
                        InputsGroupContextMenuStrip.Show(diagram1, New System.Drawing.Point(e.X, e.Y))
                    Case SymbolTypes.Map_Node
                        MapContextMenuStrip.Show(diagram1, New System.Drawing.Point(e.X, e.Y))
                    Case SymbolTypes.Free, SymbolTypes.NotASymbol
                        ' The free menu is cleared each time, so Items(0) below is always the
                        ' entry just added.
                        FreeContextMenuStrip.Items.Clear()
                        Select Case .ExecuteType
                            Case ExecuteTypes.Action
                                FreeContextMenuStrip.Items.Add(objTranslation.ACTION & " '" & .ExecuteObjName & "'")
                                ' Only the Action and Process entries depend on
                                ' prvShouldEnableActions; the camera and map entries keep their
                                ' default enabled state.
                                FreeContextMenuStrip.Items(0).Enabled = prvShouldEnableActions
                            Case ExecuteTypes.Process
                                FreeContextMenuStrip.Items.Add(objTranslation.PROCESS & " '" & .ExecuteObjName & "'")
                                FreeContextMenuStrip.Items(0).Enabled = prvShouldEnableActions
                            Case ExecuteTypes.Camera
                                FreeContextMenuStrip.Items.Add(objTranslation.CAMERA & " '" & .ExecuteObjName & "'")
                            Case ExecuteTypes.MapNode
                                FreeContextMenuStrip.Items.Add(objTranslation.OPEN_MAP & " '" & .ExecuteObjName & "'")
                            Case Else
                                Exit Sub
                        End Select
                        FreeContextMenuStrip.Show(diagram1, New System.Drawing.Point(e.X, e.Y))
                    Case Else
                        Exit Sub
                End Select
            End With
            RefreshDiagram()
            ' Reached only after a menu has been shown. ContextMenuStrip.Show does not block, so
            ' this runs while the menu is still open.
            TimerGrid.Enabled = True
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Enables items 0 and 1 of a door or input menu according to alarm state, so those two items
    ''' must stay first in every menu passed in. CantAcknowledge and CanAcknowledge enable only item
    ''' 0, gated by prvShouldEnableActions. DontConflict enables only item 1, which also needs
    ''' ConfirmAuthorised = 1. Other alarm states leave both items as they were, and a non-alarmed
    ''' symbol gets both disabled.
    ''' </summary>
    Private Sub HandleAlarmOptions(ByVal IsAlarmed As Boolean, ByRef ContextMenu1 As ContextMenuStripEx, ByVal AlarmAnimationState As DDSAttachments.AlarmAnimationStates)

        Try
            If IsAlarmed Then
                Select Case AlarmAnimationState
                    Case DDSAttachments.AlarmAnimationStates.CantAcknowledge, DDSAttachments.AlarmAnimationStates.CanAcknowledge
                        ContextMenu1.Items(0).Enabled = prvShouldEnableActions
                        ContextMenu1.Items(1).Enabled = False
                    Case DDSAttachments.AlarmAnimationStates.DontConflict
                        ' Comparison binds tighter than And, so this reads as
                        ' prvShouldEnableActions And (ConfirmAuthorised = 1). And does not
                        ' short-circuit, but both sides are plain values.
                        ContextMenu1.Items(1).Enabled = prvShouldEnableActions And ConfirmAuthorised = 1
                        ContextMenu1.Items(0).Enabled = False
                End Select
            Else
                ContextMenu1.Items(0).Enabled = False
                ContextMenu1.Items(1).Enabled = False
            End If

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same item 0 and item 1 rules as HandleAlarmOptions, except that only
    ''' CantAcknowledge enables item 0. A non-alarmed symbol or any other state leaves both items
    ''' unchanged.
    ''' </summary>
    Private Sub PrepareInputContextMenu(ByRef ContextMenuStrip1 As Syncfusion.Windows.Forms.Tools.ContextMenuStripEx, ByVal IsAlarmed As Boolean, ByVal AlarmAnimationState As DDSAttachments.AlarmAnimationStates)

        Try
            If IsAlarmed Then
                Select Case AlarmAnimationState
                    Case DDSAttachments.AlarmAnimationStates.CantAcknowledge
                        ContextMenuStrip1.Items(0).Enabled = prvShouldEnableActions
                        ContextMenuStrip1.Items(1).Enabled = False
                    Case DDSAttachments.AlarmAnimationStates.DontConflict
                        ContextMenuStrip1.Items(1).Enabled = prvShouldEnableActions And ConfirmAuthorised = 1
                        ContextMenuStrip1.Items(0).Enabled = False
                End Select
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' Disables every item of the given menu; an empty menu runs no iterations.
    ''' </summary>
    Private Sub DisableContextMenu(ByRef ContextMenuStrip1 As Syncfusion.Windows.Forms.Tools.ContextMenuStripEx)

        Dim Index As Integer
        Try
            For Index = 0 To ContextMenuStrip1.Items.Count - 1
                ContextMenuStrip1.Items(Index).Enabled = False
            Next
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' Makes the confirm, mode, output and properties items visible, then enables each one from the
    ''' permission fields; the acknowledge items are enabled here but their visibility is not set.
    ''' Properties items depend only on their own scr field being 1 and ignore
    ''' prvShouldEnableActions.
    ''' </summary>
    Private Sub ControlAllScreenOptions()

        Try
            miDoorConfirm.Visible = True
            miInputConfirm.Visible = True
            miGridConfirm.Visible = True
            biConfirmAll.Visible = True
            miDoorReturnInputToNormalMode.Visible = True
            miDoorInputDeactivation.Visible = True
            miInputReturnToNormalMode.Visible = True
            miInputDeactivation.Visible = True
            miGridReturnToNormalMode.Visible = True
            miGridInputDeactivation.Visible = True
            miDoorReturnOutputToNormalMode.Visible = True
            miDoorActivateOutputDuring.Visible = True
            miOutputReturnToNormalMode.Visible = True
            miOutputDeactivateContinuously.Visible = True
            miOutputActivateContinuously.Visible = True
            miDoorDeactivateOutputContinuously.Visible = True
            miDoorActivateOutputContinuously.Visible = True
            miOutputActivateDuring.Visible = True
            miDoorOpenReaderProperty.Visible = True
            miGridOpenInputProperty.Visible = True
            miInputOpenProperties.Visible = True
            miOutputOpenProperties.Visible = True
            miMapOpenProperties.Visible = True
            miNetworkOpenProperties.Visible = True
            miControllerOpenProperties.Visible = True
            miInputsGroupOpenProperties.Visible = True
            miCameraOpenProperties.Visible = True

            ' When prvShouldEnableActions is False, every action item below is disabled whatever
            ' the authorisation flags are. Confirm, Confirm All, input and output actions also
            ' need ConfirmAuthorised, ConfirmAllAuthorised, InputActionAuth or OutputActionAuth to
            ' equal 1.
            miGridAcknowledge.Enabled = prvShouldEnableActions
            miDoorAcknowledge.Enabled = prvShouldEnableActions
            miInputAcknowledge.Enabled = prvShouldEnableActions
            miGridConfirm.Enabled = prvShouldEnableActions And ConfirmAuthorised = 1
            miDoorConfirm.Enabled = prvShouldEnableActions And ConfirmAuthorised = 1
            miInputConfirm.Enabled = prvShouldEnableActions And ConfirmAuthorised = 1
            biConfirmAll.Enabled = prvShouldEnableActions And ConfirmAllAuthorised = 1
            miGridReturnToNormalMode.Enabled = prvShouldEnableActions And InputActionAuth = 1
            miDoorReturnInputToNormalMode.Enabled = prvShouldEnableActions And InputActionAuth = 1
            miInputReturnToNormalMode.Enabled = prvShouldEnableActions And InputActionAuth = 1
            miGridInputDeactivation.Enabled = prvShouldEnableActions And InputActionAuth = 1
            miDoorInputDeactivation.Enabled = prvShouldEnableActions And InputActionAuth = 1
            miInputDeactivation.Enabled = prvShouldEnableActions And InputActionAuth = 1
            miDoorReturnOutputToNormalMode.Enabled = prvShouldEnableActions And OutputActionAuth = 1
            miOutputReturnToNormalMode.Enabled = prvShouldEnableActions And OutputActionAuth = 1
            miDoorActivateOutputDuring.Enabled = prvShouldEnableActions And OutputActionAuth = 1
            miOutputActivateDuring.Enabled = prvShouldEnableActions And OutputActionAuth = 1
            miDoorDeactivateOutputContinuously.Enabled = prvShouldEnableActions And OutputActionAuth = 1
            miOutputDeactivateContinuously.Enabled = prvShouldEnableActions And OutputActionAuth = 1
            miDoorActivateOutputContinuously.Enabled = prvShouldEnableActions And OutputActionAuth = 1
            miOutputActivateContinuously.Enabled = prvShouldEnableActions And OutputActionAuth = 1
            ' The door reader properties item follows scrReader, while the grid and input
            ' properties items follow scrInput.
            miDoorOpenReaderProperty.Enabled = scrReader = 1
            miGridOpenInputProperty.Enabled = scrInput = 1
            miInputOpenProperties.Enabled = scrInput = 1
            miOutputOpenProperties.Enabled = scrOutput = 1
            miMapOpenProperties.Enabled = scrMap = 1
            miNetworkOpenProperties.Enabled = scrNetwork = 1
            miControllerOpenProperties.Enabled = scrController = 1
            miInputsGroupOpenProperties.Enabled = scrInputGroup = 1
            miCameraOpenProperties.Enabled = scrCamera = 1
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the input screen for the grid's selected row, so it relies on selectedRowID being
    ''' current.
    ''' </summary>
    Private Sub miGridOpenInputProperty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miGridOpenInputProperty.Click
        Try
            OpenScreen("ID_Input", selectedRowID)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Opens the input screen for the symbol last picked on the diagram, using its ComponentID
    ''' rather than the grid selection.
    ''' </summary>
    Private Sub miOpenInputProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miInputOpenProperties.Click
        Try
            OpenScreen("ID_Input", selectedDDSNode.ComponentID)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        Finally

        End Try

    End Sub

End Class
