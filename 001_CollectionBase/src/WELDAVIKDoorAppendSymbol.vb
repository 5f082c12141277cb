' Extends the input append symbol with three relay attach nodes (relay on, always closed, always
' open), which it prepares, hides and shows according to a relay animation state.
' PrepareAttachSymboslForAnimation rebuilds the three attach fields after the base preparation.
' SetAnimationState stores the relay state in the public field. When the relay state changes,
' AnimateByAppending uses that field to hide the non-matching relay attaches and then show the
' matching one. The base class supplies objDiagram, objAttachments, frnSelectedNode and
' ControlAttachSymbolVisibility, which these methods share. Failures are caught in each method and
' reported through objComOper.SendErrorToAm5.
Option Explicit On
Option Strict On

Public Class WELDAVIKDoorAppendSymbol
    Inherits WELDAVIKInputAppendSymbol

    ''' <summary>
    ''' The relay attach fields start as Nothing and are reset and passed on only inside
    ''' SetRelayAttachesSizeAndPosition. The read-only properties expose them, for example to the
    ''' door layer's visibility code.
    ''' </summary>
    Private prvRelayOnAdaptedAttach As Syncfusion.Windows.Forms.Diagram.Node
    Public ReadOnly Property RelayOnAdaptedAttach() As Syncfusion.Windows.Forms.Diagram.Node
        Get
            Return prvRelayOnAdaptedAttach
        End Get
    End Property

    Private prvRelayAlwaysOpenAdaptedAttach As Syncfusion.Windows.Forms.Diagram.Node
    Public ReadOnly Property RelayAlwaysOpenAdaptedAttach() As Syncfusion.Windows.Forms.Diagram.Node
        Get
            Return prvRelayAlwaysOpenAdaptedAttach
        End Get
    End Property

    Private prvRelayAlwaysClosedAdaptedAttach As Syncfusion.Windows.Forms.Diagram.Node
    Public ReadOnly Property RelayAlwaysClosedAdaptedAttach() As Syncfusion.Windows.Forms.Diagram.Node
        Get
            Return prvRelayAlwaysClosedAdaptedAttach
        End Get
    End Property

    ''' <summary>
    ''' Current relay state, read by UnvisibleRelayAttachmentsForAnimation and
    ''' SetRelaySymbolToVisible. The SetAnimationState override writes it, and because it is public
    ''' other code may set it too.
    ''' </summary>
    Public RelayAnimationState As WELDAVIKAttachments.RelayAnimationStates

    Public Sub New(ByRef outObjDiagram As WELDAVIKDiagram, ByVal SelectedNode As Syncfusion.Windows.Forms.Diagram.Node, _
        ByVal OpenCloseState As WELDAVIKAttachments.OpenCloseStates, _
        ByVal ArmedAnimationState As WELDAVIKAttachments.ArmedAnimationStates, _
        ByVal RelayAnimationState As WELDAVIKAttachments.RelayAnimationStates, _
        ByVal AlarmAnimationState As WELDAVIKAttachments.AlarmAnimationStates, _
        ByVal CommunicationAnimationState As WELDAVIKAttachments.CommunicationAnimationStates, _
        ByVal objAttachments As WELDAVIKAttachments, _
        ByVal PaletteName As String)
        ' The base constructor runs before the Try, so an exception thrown there reaches the
        ' caller instead of being reported here.
        MyBase.New(outObjDiagram, SelectedNode, OpenCloseState, ArmedAnimationState, RelayAnimationState, AlarmAnimationState, CommunicationAnimationState, objAttachments, PaletteName)
        Try
            ' Builds this instance's error-context prefix and takes the shared objComOper from
            ' frmMain. The Catch checks objComOper for Nothing because it may not be set yet.
            messageWELDAVIKErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString() & "_"
            objComOper = frmMain.objComOper
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            If Not objComOper Is Nothing Then objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub
    Friend Overrides Sub SetAnimationState(ByVal OpenCloseState As WELDAVIKAttachments.OpenCloseStates, _
            ByVal ArmedAnimationState As WELDAVIKAttachments.ArmedAnimationStates, _
            ByVal RelayAnimationState As WELDAVIKAttachments.RelayAnimationStates, _
            ByVal AlarmAnimationState As WELDAVIKAttachments.AlarmAnimationStates, _
            ByVal CommunicationAnimationState As WELDAVIKAttachments.CommunicationAnimationStates, _
            Optional ByVal GalaxyGroupArmAnimationState As WELDAVIKAttachments.GalaxyGroupArmAnimationStates = WELDAVIKAttachments.GalaxyGroupArmAnimationStates.NotRelavent, _
            Optional ByVal GalaxyGroupAlarmAnimationState As WELDAVIKAttachments.GalaxyGroupAlarmAnimationStates = WELDAVIKAttachments.GalaxyGroupAlarmAnimationStates.NotRelavent)
        Try
            ' Only the five states are forwarded to the base. The relay state is then copied into
            ' the field so the relay hide and show methods see the same value the base was given.
            MyBase.SetAnimationState(OpenCloseState, ArmedAnimationState, RelayAnimationState, AlarmAnimationState, CommunicationAnimationState)
            Me.RelayAnimationState = RelayAnimationState
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    Friend Overrides Sub PrepareAttachSymboslForAnimation(ByVal OpenCloseState As WELDAVIKAttachments.OpenCloseStates, _
                ByVal ArmedAnimationState As WELDAVIKAttachments.ArmedAnimationStates, _
                ByVal RelayAnimationState As WELDAVIKAttachments.RelayAnimationStates, _
                ByVal AlarmAnimationState As WELDAVIKAttachments.AlarmAnimationStates, _
                ByVal CommunicationAnimationState As WELDAVIKAttachments.CommunicationAnimationStates)
        Try
            ' Relay attaches are prepared after the base attaches, so each preparation resets the
            ' three relay attach fields before passing them to the helper.
            MyBase.PrepareAttachSymboslForAnimation(OpenCloseState, ArmedAnimationState, RelayAnimationState, AlarmAnimationState, CommunicationAnimationState)
            SetRelayAttachesSizeAndPosition(RelayAnimationState)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    Public Overrides Function AnimateByAppending(ByVal OpenCloseState As WELDAVIKAttachments.OpenCloseStates, _
            ByVal PreviousOpenCloseState As WELDAVIKAttachments.OpenCloseStates, _
         ByVal ArmedAnimationState As WELDAVIKAttachments.ArmedAnimationStates, _
         ByVal PreviousArmedAnimationState As WELDAVIKAttachments.ArmedAnimationStates, _
         ByVal RelayAnimationState As WELDAVIKAttachments.RelayAnimationStates, _
         ByVal PreviousRelayAnimationState As WELDAVIKAttachments.RelayAnimationStates, _
         ByVal AlarmAnimationState As WELDAVIKAttachments.AlarmAnimationStates, _
         ByVal PreviousAlarmAnimationState As WELDAVIKAttachments.AlarmAnimationStates, _
         ByVal CommunicationAnimationState As WELDAVIKAttachments.CommunicationAnimationStates, _
         ByVal PreviousCommunicationAnimationState As WELDAVIKAttachments.CommunicationAnimationStates, _
         ByVal AutoSelectLastAlarm As Boolean) As Boolean
        Try
            MyBase.AnimateByAppending(OpenCloseState, PreviousOpenCloseState, ArmedAnimationState, PreviousArmedAnimationState, RelayAnimationState, PreviousRelayAnimationState, AlarmAnimationState, PreviousAlarmAnimationState, CommunicationAnimationState, PreviousCommunicationAnimationState, AutoSelectLastAlarm)
            ' The colon keeps both calls inside the single-line If, so no relay step runs when the
            ' state is unchanged. Hiding comes before showing, and both read the
            ' RelayAnimationState field rather than this parameter. For example, if the parameter
            ' is RelayOn but the field still holds RelayAlwaysOpen, the RelayOn attach is hidden
            ' and the always-open one is shown.
            If Not RelayAnimationState = PreviousRelayAnimationState Then UnvisibleRelayAttachmentsForAnimation() : SetRelaySymbolToVisible()
            ' Runs on every call, whether or not the relay state changed.
            ClearSelectedNodesAndRefresh(AutoSelectLastAlarm)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Function
    Friend Overrides Sub UnvisibleAlarmAttachmentsForAnimation()
        Try
            MyBase.UnvisibleAlarmAttachmentsForAnimation()
            ' After the base hides its alarm attaches, extra ones are hidden according to the
            ' state. LeftOpen also hides Forced, LeftOpenForced hides LeftOpenTooLong and Forced,
            ' and any other state adds nothing.
            Select Case AlarmAnimationState
                Case WELDAVIKAttachments.AlarmAnimationStates.LeftOpen
                    ControlAttachSymbolVisibility(WELDAVIKAttachments.AttachSymbolTypes.Forced, False)
                Case WELDAVIKAttachments.AlarmAnimationStates.LeftOpenForced
                    ControlAttachSymbolVisibility(WELDAVIKAttachments.AttachSymbolTypes.LeftOpenTooLong, False)
                    ControlAttachSymbolVisibility(WELDAVIKAttachments.AttachSymbolTypes.Forced, False)
                Case Else
            End Select
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub
    Friend Sub SetRelaySymbolToVisible()
        Try
            ' The context is set before any step, so both the explicit reports below and the Catch
            ' carry this method's name.
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            Dim relayOnAttachName As String = Nothing
            Dim relayAlwaysClosedAttachName As String = Nothing
            Dim relayAlwaysOpenAttachName As String = Nothing
            ' Each attach node is looked up by the name for its attach type followed by the
            ' selected node's Tag text. The selected node therefore needs a non-null Tag, or the
            ' ToString call throws into the Catch.
            relayOnAttachName = objAttachments.ConvertAttachSymbolTypeToAttachName(WELDAVIKAttachments.AttachSymbolTypes.RelayOn) & frnSelectedNode.Tag.ToString
            relayAlwaysClosedAttachName = objAttachments.ConvertAttachSymbolTypeToAttachName(WELDAVIKAttachments.AttachSymbolTypes.RelayAlwaysClosed) & frnSelectedNode.Tag.ToString
            relayAlwaysOpenAttachName = objAttachments.ConvertAttachSymbolTypeToAttachName(WELDAVIKAttachments.AttachSymbolTypes.RelayAlwaysOpen) & frnSelectedNode.Tag.ToString
            ' Only the attach matching the stored relay state is made visible, and its adapted
            ' attach is brought to the front of the model's drawing order. Any other state changes
            ' nothing.
            Select Case RelayAnimationState
                Case WELDAVIKAttachments.RelayAnimationStates.RelayOn
                    If Not relayOnAttachName Is Nothing Then
                        objDiagram.Model.Nodes.Item(relayOnAttachName).Visible = True
                    Else
                        objComOper.SendErrorToAm5("0", "relayOnAttachName is nothing!", weldavikErrContext)
                    End If
                    objDiagram.Model.BringToFront(prvRelayOnAdaptedAttach)
                Case WELDAVIKAttachments.RelayAnimationStates.RelayAlwaysClosed
                    If Not relayAlwaysClosedAttachName Is Nothing Then
                        objDiagram.Model.Nodes.Item(relayAlwaysClosedAttachName).Visible = True
                    Else
                        objComOper.SendErrorToAm5("0", "relayAlwaysClosedAttachName is nothing!", weldavikErrContext)
                    End If
                    objDiagram.Model.BringToFront(prvRelayAlwaysClosedAdaptedAttach)
                Case WELDAVIKAttachments.RelayAnimationStates.RelayAlwaysOpen
                    If Not relayAlwaysOpenAttachName Is Nothing Then
                        objDiagram.Model.Nodes.Item(relayAlwaysOpenAttachName).Visible = True
                    Else
                        objComOper.SendErrorToAm5("0", "relayAlwaysOpenAttachName is nothing!", weldavikErrContext)
                    End If
                    objDiagram.Model.BringToFront(prvRelayAlwaysOpenAdaptedAttach)
                Case Else
            End Select
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub
    Private Sub UnvisibleRelayAttachmentsForAnimation()
        Try
            ' Hides the two relay attaches that do not match the stored state. For a state outside
            ' the three relay cases, all three are hidden.
            Select Case RelayAnimationState
                Case WELDAVIKAttachments.RelayAnimationStates.RelayOn
                    ControlAttachSymbolVisibility(WELDAVIKAttachments.AttachSymbolTypes.RelayAlwaysClosed, False)
                    ControlAttachSymbolVisibility(WELDAVIKAttachments.AttachSymbolTypes.RelayAlwaysOpen, False)
                Case WELDAVIKAttachments.RelayAnimationStates.RelayAlwaysClosed
                    ControlAttachSymbolVisibility(WELDAVIKAttachments.AttachSymbolTypes.RelayAlwaysOpen, False)
                    ControlAttachSymbolVisibility(WELDAVIKAttachments.AttachSymbolTypes.RelayOn, False)
                Case WELDAVIKAttachments.RelayAnimationStates.RelayAlwaysOpen
                    ControlAttachSymbolVisibility(WELDAVIKAttachments.AttachSymbolTypes.RelayAlwaysClosed, False)
                    ControlAttachSymbolVisibility(WELDAVIKAttachments.AttachSymbolTypes.RelayOn, False)
                Case Else
                    ControlAttachSymbolVisibility(WELDAVIKAttachments.AttachSymbolTypes.RelayOn, False)
                    ControlAttachSymbolVisibility(WELDAVIKAttachments.AttachSymbolTypes.RelayAlwaysClosed, False)
                    ControlAttachSymbolVisibility(WELDAVIKAttachments.AttachSymbolTypes.RelayAlwaysOpen, False)
            End Select
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub
    ''' <summary>
    ''' Takes the relay state as a parameter rather than reading the field, so the flags below
    ''' follow the state given to PrepareAttachSymboslForAnimation.
    ''' </summary>
    Private Sub SetRelayAttachesSizeAndPosition(ByVal RelayAnimationState As WELDAVIKAttachments.RelayAnimationStates)
        Try
            ' The three fields are cleared before being handed to the helper, so none keeps a node
            ' from an earlier preparation unless the helper assigns one.
            prvRelayOnAdaptedAttach = Nothing
            prvRelayAlwaysClosedAdaptedAttach = Nothing
            prvRelayAlwaysOpenAdaptedAttach = Nothing

            ' The flag is True only for the call whose attach matches the state. With
            ' RelayAlwaysClosed the three calls get False, True, False, and with any non-relay
            ' state all three get False.
            SetAttachSizePositionUnvisibleAndAppend("RelayOn", prvRelayOnAdaptedAttach, RelayAnimationState = WELDAVIKAttachments.RelayAnimationStates.RelayOn)
            SetAttachSizePositionUnvisibleAndAppend("RelayAlwaysClosed", prvRelayAlwaysClosedAdaptedAttach, RelayAnimationState = WELDAVIKAttachments.RelayAnimationStates.RelayAlwaysClosed)
            SetAttachSizePositionUnvisibleAndAppend("RelayAlwaysOpen", prvRelayAlwaysOpenAdaptedAttach, RelayAnimationState = WELDAVIKAttachments.RelayAnimationStates.RelayAlwaysOpen)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

End Class
