' Handles the context-menu and toolbar commands of the main form for the selected diagram symbol
' or the selected alarm grid row. Each handler takes an ID from shared selection state:
' selectedWELDAVIKNode (ComponentID, DoorInputID or DoorOutput1ID) or selectedRowID and
' selectedRowSpreadServerName. It passes that ID to a form helper (OpenScreen,
' ConfirmSelectedAlarm, AcknowledgeSelectedAlarm, ReturnToNormalMode, InputDeactivation) or
' straight to the communication object in prvObjComOper. Failures are caught in place and sent
' through objComOper.SendErrorToAm5, with a context built from messageWELDAVIKErrContext plus the
' method name. Closing the form logs, saves the profile, closes the shared connection, disposes
' the form and kills the task, in that order.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Security.Permissions
Imports System.Threading
Imports System.Resources
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Tools
Imports System.Data.OleDb
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports QuicklyMatch2

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Variables Declaration"

#End Region
#Region "Properties"
    ''' <summary>
    ''' Read-only access to the communication object in prvObjComOper. Error reporting goes through
    ''' this property, while most commands use the field directly; both reach the same instance.
    ''' </summary>
    Public ReadOnly Property objComOper() As WELDAVIKComOper
        Get
            Return prvObjComOper
        End Get
    End Property
#End Region

#Region "Map specific menu function"
    ''' <summary>
    ''' Opens the "ID_Maps" screen for the selected symbol's ComponentID. The Nothing check makes a
    ''' click with no selection do nothing.
    ''' </summary>
    Private Sub miMapProperties_Click(sender As System.Object, e As System.EventArgs) Handles miMapOpenProperties.Click
        Try
            If Not selectedWELDAVIKNode Is Nothing Then OpenScreen("ID_Maps", selectedWELDAVIKNode.ComponentID)
        Catch ex As Exception
            ' The error context is the shared prefix plus this method's name, read by reflection
            ' at runtime, so each report names the handler that failed. Here it is set only on the
            ' failure path.
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            ' Marshal.GetHRForException turns the exception into its HRESULT, which is sent as a
            ' decimal string together with the message and the context.
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try
    End Sub
#End Region

#Region "InputGroup specific menu function"
    ''' <summary>
    ''' Same pattern as the map handler, but with the "ID_InputGroup" screen key, so the group
    ''' screen opens for the selected symbol's ComponentID.
    ''' </summary>
    Private Sub miOpenInputsGroupProperties_Click(sender As System.Object, e As System.EventArgs) Handles miInputsGroupOpenProperties.Click
        Try
            If Not selectedWELDAVIKNode Is Nothing Then OpenScreen("ID_InputGroup", selectedWELDAVIKNode.ComponentID)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try
    End Sub

#End Region

#Region "Action specific menu function"
    ''' <summary>
    ''' Toolbar button that requests the "ID_InputGroup" screen with the selected symbol's
    ''' ComponentID. There is no selection check here, so any exception while reading the selection
    ''' ends in the catch block below.
    ''' </summary>
    Private Sub biOpenProperties_Click(sender As System.Object, e As System.EventArgs) Handles biOpenProperties.Click
        Try
            OpenScreen("ID_InputGroup", selectedWELDAVIKNode.ComponentID)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Requests the "ID_Action" screen for the selected symbol's ComponentID.
    ''' </summary>
    Private Sub miOpenActionProperties_Click(sender As System.Object, e As System.EventArgs)
        Try
            OpenScreen("ID_Action", selectedWELDAVIKNode.ComponentID)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try
    End Sub

#End Region

#Region "Relay specific menu function"
    ''' <summary>
    ''' Output menu entry: the selected symbol's ComponentID is passed with "ID_Output".
    ''' </summary>
    Private Sub miOpenRelayProperties_Click(sender As System.Object, e As System.EventArgs) Handles miOutputOpenProperties.Click
        Try
            OpenScreen("ID_Output", selectedWELDAVIKNode.ComponentID)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try
    End Sub


#End Region

#Region "Reader specific menu function"
    ''' <summary>
    ''' Door menu entry: the selected symbol's ComponentID is passed with the "ID_Reader" key.
    ''' </summary>
    Private Sub miOpenReaderProperties_Click(sender As System.Object, e As System.EventArgs) Handles miDoorOpenReaderProperty.Click
        Try
            OpenScreen("ID_Reader", selectedWELDAVIKNode.ComponentID)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try
    End Sub

#End Region

#Region "Controller specific menu function"
    ''' <summary>
    ''' Controller properties: "ID_Controllers" with the selected ComponentID.
    ''' </summary>
    Private Sub miOpenControllerProperties_Click(sender As System.Object, e As System.EventArgs) Handles miControllerOpenProperties.Click
        Try
            OpenScreen("ID_Controllers", selectedWELDAVIKNode.ComponentID)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try
    End Sub


#End Region

#Region "Camera specific menu function"
    ''' <summary>
    ''' Camera properties: "ID_Camera" with the selected ComponentID.
    ''' </summary>
    Private Sub miOpenCameraProperties_Click(sender As System.Object, e As System.EventArgs) Handles miCameraOpenProperties.Click
        Try
            OpenScreen("ID_Camera", selectedWELDAVIKNode.ComponentID)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try
    End Sub

#End Region

#Region "Network specific menu function"

    ''' <summary>
    ''' Network properties: "ID_Network" with the selected ComponentID.
    ''' </summary>
    Private Sub miOpenNetworkProperties_Click(sender As System.Object, e As System.EventArgs) Handles miNetworkOpenProperties.Click
        Try
            OpenScreen("ID_Network", selectedWELDAVIKNode.ComponentID)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try
    End Sub


#End Region

#Region "Alarm Confirmation"
    ''' <summary>
    ''' Confirms the alarm on the selected grid row. selectedRowID must be positive; zero or a
    ''' negative value means no row is selected, and the click does nothing.
    ''' </summary>
    Private Sub miGridConfirm_Click(sender As System.Object, e As System.EventArgs) Handles miGridConfirm.Click
        Try
            ' A new DDSDB is created on each click just to resolve the grid row into its component
            ' and input number.
            Dim objDb As New DDSDB()
            If selectedRowID > 0 Then
                Dim ComponentID As Int64
                Dim InputNumber As Byte
                ' GetAm5InputTableInfo fills InputNumber and ComponentID through its arguments and
                ' returns False when the row cannot be resolved. In that case nothing is
                ' confirmed.
                If objDb.GetAm5InputTableInfo(selectedRowID, InputNumber, ComponentID) Then
                    ' The open/close state is read from the IO XML held by the communication
                    ' object, keyed by input type, component and input number. The grid path
                    ' therefore looks the state up rather than reading it from a symbol.
                    Dim InputOpenCloseState As WELDAVIKAttachments.OpenCloseStates = objComOper.objIOXML.GetOpenCloseState(DDSIOXML.IOComponentTypes.ioInput, ComponentID, InputNumber)
                    ' The second argument is True only when the input is Open. The row's spread
                    ' server name is passed as stored, without the multi-site test the symbol
                    ' handlers apply.
                    ConfirmSelectedAlarm(selectedRowID, (InputOpenCloseState = WELDAVIKAttachments.OpenCloseStates.Open), selectedRowSpreadServerName)
                End If
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try
    End Sub

    Private Sub miDoorConfirm_Click(sender As System.Object, e As System.EventArgs) Handles miDoorConfirm.Click
        Try
            ' Confirms by the door's input ID. The server name is passed only when IsMultiSite()
            ' is True, otherwise Nothing. IIf evaluates both branches, so SpreadServerName is read
            ' in either case.
            If Not selectedWELDAVIKNode Is Nothing Then ConfirmSelectedAlarm(selectedWELDAVIKNode.DoorInputID, (selectedWELDAVIKNode.OpenCloseState = WELDAVIKAttachments.OpenCloseStates.Open), IIf(IsMultiSite(), CType(selectedWELDAVIKNode.SpreadServerName, String), Nothing))
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Confirms all alarms after a Yes/No prompt. The blink timer is stopped before the modal
    ''' dialog. The Finally block restarts it on every exit, including a No answer and exceptions.
    ''' </summary>
    Private Sub biConfirmAll_Click(sender As System.Object, e As System.EventArgs) Handles biConfirmAll.Click
        Try
            ' Set up front so that both catch blocks, including the one inside Finally, report
            ' this method's name.
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            TimerBlink.Enabled = False
            If MessageBox.Show(objTranslation.CONFIRM_ALL_MSG, objTranslation.ALARMS_CONFIRMATION, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                Exit Sub
            End If
            ' Confirm all selected alarms
            prvObjComOper.ConfirmAllAlarm(AppUserID, prvObjComOper.ReceivedMsg)
            ' ReceivedMsg is handed to ConfirmAllAlarm and then emptied if it holds text, so a
            ' reply from this call is not left over for the next user of the field.
            If Not prvObjComOper.ReceivedMsg = "" Then
                prvObjComOper.ReceivedMsg = ""
            End If
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
            ' The nested Try stops a failure while re-enabling the timer from escaping the Finally
            ' block; it is reported with the same context.
            Try
                TimerBlink.Enabled = True
            Catch ex As Exception
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End Try

        End Try
    End Sub

    ''' <summary>
    ''' Confirms the selected input symbol by its ComponentID. The open-state and multi-site
    ''' server-name rules are the same as for the door confirmation.
    ''' </summary>
    Private Sub miConfirm_Click(sender As System.Object, e As System.EventArgs) Handles miInputConfirm.Click
        Try
            If Not selectedWELDAVIKNode Is Nothing Then ConfirmSelectedAlarm(selectedWELDAVIKNode.ComponentID, (selectedWELDAVIKNode.OpenCloseState = WELDAVIKAttachments.OpenCloseStates.Open), IIf(IsMultiSite(), CType(selectedWELDAVIKNode.SpreadServerName, String), Nothing))
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try
    End Sub


#End Region

#Region "Unacknowledge"
    ''' <summary>
    ''' Returns the alarm on the selected grid row to normal mode; only a positive row ID is acted
    ''' on.
    ''' </summary>
    Private Sub miGridReturnToNormalMode_Click(sender As System.Object, e As System.EventArgs) Handles miGridReturnToNormalMode.Click
        Try
            If selectedRowID > 0 Then ReturnToNormalMode(selectedRowID)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' A door symbol carries separate input and output IDs; the input ID is the one returned to
    ''' normal mode here.
    ''' </summary>
    Private Sub miReturnDoorInputToNormalMode_Click(sender As System.Object, e As System.EventArgs) Handles miDoorReturnInputToNormalMode.Click
        Try
            ReturnToNormalMode(selectedWELDAVIKNode.DoorInputID)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Shared by the output menu and the door menu. The relay is chosen by symbol type: a door uses
    ''' its first output ID, an output uses its own ComponentID, and any other type, input groups
    ''' included, returns without sending. Example: on a door whose DoorOutput1ID is 42,
    ''' OutputAction receives 42.
    ''' </summary>
    Private Sub miReturnRelayToNormalMode_Click(sender As System.Object, e As System.EventArgs) Handles miOutputReturnToNormalMode.Click, miDoorReturnOutputToNormalMode.Click
        Dim relayID As Long
        Try
            Select Case selectedWELDAVIKNode.SymbolType
                Case WELDAVIKPositionSymbol.SymbolTypes.Door : relayID = selectedWELDAVIKNode.DoorOutput1ID
                Case WELDAVIKPositionSymbol.SymbolTypes.InputGroup ' Nothing to return to normal mode
                    Exit Sub
                Case WELDAVIKPositionSymbol.SymbolTypes.Output : relayID = selectedWELDAVIKNode.ComponentID
                Case Else
                    Exit Sub
            End Select
            ' Sends code 1 with an empty string and 0. Every path that reaches this call has set
            ' relayID, because the other cases have already exited.
            prvObjComOper.OutputAction(relayID, 1, "", 0)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Returns the selected input symbol to normal mode using its ComponentID.
    ''' </summary>
    Private Sub miReturnToNormalMode_Click(sender As System.Object, e As System.EventArgs) Handles miInputReturnToNormalMode.Click
        Try
            ReturnToNormalMode(selectedWELDAVIKNode.ComponentID)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try
    End Sub


#End Region

#Region "Input Deactivation"
    ''' <summary>
    ''' Deactivates the input on the selected grid row; only a positive row ID is acted on.
    ''' </summary>
    Private Sub miGridInputDeactivation_Click(sender As System.Object, e As System.EventArgs) Handles miGridInputDeactivation.Click
        Try
            If selectedRowID > 0 Then InputDeactivation(selectedRowID)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Deactivates the door's input, identified by DoorInputID rather than the door's ComponentID.
    ''' </summary>
    Private Sub miDoorInputDeactivation_Click(sender As System.Object, e As System.EventArgs) Handles miDoorInputDeactivation.Click
        Try
            InputDeactivation(selectedWELDAVIKNode.DoorInputID)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same door/output choice as the return-to-normal handler, inside a selection check,
    ''' then sends code 7 with 0 as the last argument. Input groups and other types exit without
    ''' sending.
    ''' </summary>
    Private Sub miDeactivateRelayContinuously_Click(sender As System.Object, e As System.EventArgs) Handles miOutputDeactivateContinuously.Click, miDoorDeactivateOutputContinuously.Click
        Dim relayID As Long
        Try
            If Not selectedWELDAVIKNode Is Nothing Then
                Select Case selectedWELDAVIKNode.SymbolType
                    Case WELDAVIKPositionSymbol.SymbolTypes.Door : relayID = selectedWELDAVIKNode.DoorOutput1ID
                    Case WELDAVIKPositionSymbol.SymbolTypes.InputGroup ' Nothing to deactivate
                        Exit Sub
                    Case WELDAVIKPositionSymbol.SymbolTypes.Output : relayID = selectedWELDAVIKNode.ComponentID
                    Case Else
                        Exit Sub
                End Select
                ' Deactivate Relay
                prvObjComOper.OutputAction(relayID, 7, "", 0)
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Deactivates the selected input symbol by its ComponentID once a selection exists.
    ''' </summary>
    Private Sub miInputDeactivation_Click(sender As System.Object, e As System.EventArgs) Handles miInputDeactivation.Click
        Try
            If Not selectedWELDAVIKNode Is Nothing Then
                ' Deactivate input
                InputDeactivation(selectedWELDAVIKNode.ComponentID)
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try

    End Sub

#End Region

#Region "Alarm Acknowledge"
    ''' <summary>
    ''' Acknowledges the selected grid row, passing the spread server name stored with that row.
    ''' </summary>
    Private Sub miGridAcknowledge_Click(sender As System.Object, e As System.EventArgs) Handles miGridAcknowledge.Click
        Try
            If selectedRowID > 0 Then AcknowledgeSelectedAlarm(selectedRowID, selectedRowSpreadServerName)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' The door acknowledgement passes SpreadServerName without the multi-site test. The
    ''' confirmation handlers, by contrast, replace it with Nothing outside multi-site.
    ''' </summary>
    Private Sub miDoorAcknowledge_Click(sender As System.Object, e As System.EventArgs) Handles miDoorAcknowledge.Click
        Try
            If Not selectedWELDAVIKNode Is Nothing Then AcknowledgeSelectedAlarm(selectedWELDAVIKNode.DoorInputID, selectedWELDAVIKNode.SpreadServerName)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Acknowledges the selected input symbol by its ComponentID with its SpreadServerName.
    ''' </summary>
    Private Sub miAcknowledge_Click(sender As System.Object, e As System.EventArgs) Handles miInputAcknowledge.Click
        Try
            If Not selectedWELDAVIKNode Is Nothing Then AcknowledgeSelectedAlarm(selectedWELDAVIKNode.ComponentID, selectedWELDAVIKNode.SpreadServerName)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try
    End Sub


#End Region

#Region "Camera Activate"
    ''' <summary>
    ''' Asks the communication object to preview video for the selected camera's ComponentID.
    ''' </summary>
    Private Sub miActivateCamera_Click(sender As System.Object, e As System.EventArgs) Handles miCameraActivate.Click
        Try
            If Not selectedWELDAVIKNode Is Nothing Then prvObjComOper.PreviewVideo(selectedWELDAVIKNode.ComponentID)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try
    End Sub

#End Region

#Region "Relay Activate"
    ''' <summary>
    ''' Chooses the relay the same way as the other relay handlers. It differs from continuous
    ''' activation only in the arguments sent: code 12 and 4 as the last argument, against 6 and 0.
    ''' </summary>
    Private Sub miActivateRelayDuringXSeconds_Click(sender As System.Object, e As System.EventArgs) Handles miOutputActivateDuring.Click, miDoorActivateOutputDuring.Click
        Dim relayID As Long
        Try
            If Not selectedWELDAVIKNode Is Nothing Then
                Select Case selectedWELDAVIKNode.SymbolType
                    Case WELDAVIKPositionSymbol.SymbolTypes.Door : relayID = selectedWELDAVIKNode.DoorOutput1ID
                    Case WELDAVIKPositionSymbol.SymbolTypes.InputGroup ' Nothing to activate
                        Exit Sub
                    Case WELDAVIKPositionSymbol.SymbolTypes.Output : relayID = selectedWELDAVIKNode.ComponentID
                    Case Else
                        Exit Sub
                End Select
                ' Activate a relay
                prvObjComOper.OutputAction(relayID, 12, "", 4)
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Continuous activation sends code 6 with 0. There is no selection check, so an empty
    ''' selection ends in the catch block.
    ''' </summary>
    Private Sub miActivateRelayContinuously_Click(sender As System.Object, e As System.EventArgs) Handles miOutputActivateContinuously.Click, miDoorActivateOutputContinuously.Click
        Dim relayID As Long
        Try
            Select Case selectedWELDAVIKNode.SymbolType
                Case WELDAVIKPositionSymbol.SymbolTypes.Door : relayID = selectedWELDAVIKNode.DoorOutput1ID
                Case WELDAVIKPositionSymbol.SymbolTypes.InputGroup ' Nothing to activate
                    Exit Sub
                Case WELDAVIKPositionSymbol.SymbolTypes.Output : relayID = selectedWELDAVIKNode.ComponentID
                Case Else
                    Exit Sub
            End Select
            ' Activate a relay
            prvObjComOper.OutputAction(relayID, 6, "", 0)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try

    End Sub

#End Region

#Region "Free double click option"


    ''' <summary>
    ''' Loads the map referenced by the selected symbol. Diagram updates are suspended before the
    ''' load. The Finally block always calls EndUpdate, so the diagram is never left suspended, and
    ''' then reapplies the map settings saved in the database.
    ''' </summary>
    Private Sub miOpenMap_Click(sender As System.Object, e As System.EventArgs) Handles miMapOpen.Click
        Try
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            diagram1.BeginUpdate()
            If Not selectedWELDAVIKNode Is Nothing Then
                ' GetMapWithoutExtension derives the map name from the symbol's ExecuteObjID;
                ' LoadAnotherMap receives that name with True.
                LoadAnotherMap(objMapDiagram.GetMapWithoutExtension(selectedWELDAVIKNode.ExecuteObjID), True)
            End If
        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
            Try
                diagram1.EndUpdate()
                ' Runs after every attempt, even when the load threw or nothing was selected, with
                ' False as its argument.
                SetMapPropertiesByDBSavedValues(False)
            Catch ex As Exception
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
            End Try

        End Try
    End Sub

    ' 23650 Active Alarms: add a way to execute the properties of the symbol with a single double-click
    Private Sub miExecuteOption_Click(sender As System.Object, e As System.EventArgs) Handles miFreeDoubleClickOption.Click
        ' The work is done by ActivateExecuteOption; this handler only adds the error reporting
        ' around it.
        Try
            ActivateExecuteOption()
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
        End Try

    End Sub

#End Region

#Region "Common function"
    ''' <summary>
    ''' The single route by which the properties handlers send a screen key and record ID to the
    ''' communication object. Its own catch reports failures under the name OpenScreen, so the
    ''' calling handler's catch is not reached for errors raised inside this call.
    ''' </summary>
    Private Sub OpenScreen(Screen As String, RecordId As Long)
        Try
            ' Inform AM5 to open the interfaced screen
            prvObjComOper.OpenScreen(Screen, RecordId)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Recolours a diagram node by reading its FillStyle property through TypeDescriptor instead of
    ''' a typed member, so any node type exposing that property can be passed. The colour is written
    ''' onto the object the descriptor returns.
    ''' </summary>
    Private Sub FillNodeGroupByColor(ByRef frame As Node, ByVal color As Color)
        Dim descriptorCollection As PropertyDescriptorCollection
        Dim Value As Object
        Try
            ' Passing False means custom type descriptors of the node are honoured when the
            ' property list is built.
            descriptorCollection = TypeDescriptor.GetProperties(frame, False)
            ' If the node has no property named FillStyle, the collection indexer returns Nothing
            ' and the GetValue call throws, which ends in the catch below.
            Value = descriptorCollection("FillStyle").GetValue(frame)
            CType(Value, Syncfusion.Windows.Forms.Diagram.FillStyle).Color = color
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub


#End Region

#Region "Button Test"
    Private Sub biSetRelayOff_Click(sender As System.Object, e As System.EventArgs) Handles biSetRelayOff.Click

    End Sub

    ''' <summary>
    ''' Delegate with the same signature as ChangeSymbolSize2, so the method can hand itself to
    ''' Invoke.
    ''' </summary>
    Private Delegate Sub ChangeSymbolSize2Delegate(ByRef Symbol As Syncfusion.Windows.Forms.Diagram.Node, NewSize As Size)
    ''' <summary>
    ''' Resizes a symbol on the diagram's own thread. From another thread, Invoke runs this same
    ''' method synchronously on the owning thread, where InvokeRequired is False and the size is
    ''' set.
    ''' </summary>
    Private Sub ChangeSymbolSize2(ByRef Symbol As Syncfusion.Windows.Forms.Diagram.Node, NewSize As Size)
        Try
            If diagram1.InvokeRequired Then
                Dim d As New ChangeSymbolSize2Delegate(AddressOf ChangeSymbolSize2)
                diagram1.Invoke(d, New Object() {Symbol, NewSize})
            Else
                Symbol.Size = NewSize
            End If
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub
    ''' <summary>
    ''' Empties the instruction text box.
    ''' </summary>
    Private Sub biClean_Click(sender As System.Object, e As System.EventArgs) Handles biClean.Click
        Try
            rtxtInstruction.Clear()

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

#End Region

#Region "Form closing"

    ''' <summary>
    ''' Shutdown order: the end time is logged and the log file closed first, then the
    ''' thread-exception flag is set, the user profile saved and the shared database connection
    ''' closed. Dispose and KillTask sit in Finally, so they run even if an earlier step threw.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Now is concatenated as text, so the end time is written in the current culture's
            ' date format.
            objLogFile.WriteLineToTextFile("End time:" & Now)
            objLogFile.CloseTextFile()
            ' JIRA 23843 No need to display error message after closing screen
            doNotShowThreadException = True
            ' Save some parameters to file
            SaveUserProfile()

            ' A new DDSDB instance is used only to close and dispose uniqueConnection, the
            ' connection kept by the form.
            Dim objDb As New DDSDB()
            objDb.CloseAndDisposeConnection(uniqueConnection)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        Finally
            ' Disposing the form runs even if logging, saving or closing the connection failed
            ' above.
            Me.Dispose()
            ' Called last, after Dispose, with the executable name ActiveAlarms.exe, so every
            ' cleanup step above has already been attempted.
            WELDAVIKUtils.KillTask("ActiveAlarms.exe")
        End Try
    End Sub

#End Region

End Class
