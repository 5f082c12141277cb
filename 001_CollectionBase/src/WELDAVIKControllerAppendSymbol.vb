' Animates a controller symbol on the diagram by showing one of two overlay attachments, CommError
' or NotActive, to match the controller's communication state. SetAnimationState stores that state
' in the public CommunicationAnimationState field, and the two private helpers read that field
' rather than any parameter, so it must be called before AnimateByAppending.
' PrepareAttachSymboslForAnimation resets the two private adapted attachment nodes and hands each
' to SetAttachTheSameSizeUnvisibleAndAppend. AnimateByAppending first runs the base animation.
' Only when the communication state has changed does it hide the overlay that does not match, show
' the one that does, bring its adapted node to the front, and clear the selection.
Option Strict Off
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Tools
Imports DotNetTools
Imports DotNetTools.SharedFunctions
Imports DDSAttachments

Public Class WELDAVIKControllerAppendSymbol
    Inherits WELDAVIKAppendSymbol
    ''' <summary>
    ''' Written by SetAnimationState. Read by UnvisibleControllerAttachmentsForAnimation and
    ''' SetControllerAttachSymbolToVisible to decide which overlay to hide and which to show.
    ''' </summary>
    Public CommunicationAnimationState As CommunicationAnimationStates
    ''' <summary>
    ''' Adapted CommError attachment node. It is reset in PrepareAttachSymboslForAnimation and later
    ''' passed to BringToFront when the state is CommError.
    ''' </summary>
    Dim prvCommErrorAdaptedAttach As Node
    ''' <summary>
    ''' Adapted NotActive attachment node, handled the same way as the CommError one but for the
    ''' NotActive state.
    ''' </summary>
    Dim prvNotActiveAdaptedAttach As Node

    Public Sub New(ByRef outObjDiagram As WELDAVIKDiagram, ByVal SelectedNode As Node, _
                                                ByVal OpenCloseState As OpenCloseStates, _
                                                ByVal ArmedAnimationState As ArmedAnimationStates, _
                                                ByVal RelayAnimationState As RelayAnimationStates, _
                                                ByVal AlarmAnimationState As AlarmAnimationStates, _
                                                ByVal CommunicationAnimationState As CommunicationAnimationStates, _
                                                ByVal objAttachments As WELDAVIKAttachments, _
                                                ByVal PaletteName As String)
        ' Every state is passed straight to the base symbol. The two galaxy group states are fixed
        ' at NotRelavent for this symbol type.
        MyBase.New(outObjDiagram, SelectedNode, OpenCloseState, ArmedAnimationState, _
            RelayAnimationState, AlarmAnimationState, CommunicationAnimationState, _
             objAttachments, PaletteName, GalaxyGroupArmAnimationStates.NotRelavent, GalaxyGroupAlarmAnimationStates.NotRelavent)

        Try
            ' Builds the error context prefix from the assembly name, version and this type's
            ' name. Each catch block appends the current method name to it before reporting.
            messageWELDAVIKErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            objComOper = frmMain.objComOper
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            ' The report is guarded because the exception may have been raised before objComOper
            ' was assigned.
            If objComOper IsNot Nothing Then objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' Call the parent set symbol state animation method, then set the communication state.
    ''' </summary>
    Friend Overrides Sub SetAnimationState(ByVal OpenCloseState As OpenCloseStates, ByVal ArmedAnimationState As ArmedAnimationStates, ByVal RelayAnimationState As RelayAnimationStates, ByVal AlarmAnimationState As AlarmAnimationStates, ByVal CommunicationAnimationState As CommunicationAnimationStates, Optional ByVal GalaxyGroupArmAnimationState As GalaxyGroupArmAnimationStates = GalaxyGroupArmAnimationStates.NotRelavent, Optional ByVal GalaxyGroupAlarmAnimationState As GalaxyGroupAlarmAnimationStates = GalaxyGroupAlarmAnimationStates.NotRelavent)
        ' The four non-communication parameters are overwritten with NotRelavent before the base
        ' call, so anything a caller passes for them is ignored. For example, a call with an armed
        ' state and CommError reaches the base as NotRelavent plus CommError.
        Try
            'set states
            OpenCloseState = OpenCloseStates.NotRelavent
            ArmedAnimationState = ArmedAnimationStates.NotRelavent
            RelayAnimationState = RelayAnimationStates.NotRelavent
            AlarmAnimationState = AlarmAnimationStates.NotRelavent

            ' Call the parent set symbol state animation method, then set the communication state.
            MyBase.SetAnimationState(OpenCloseState, ArmedAnimationState, RelayAnimationState, AlarmAnimationState, CommunicationAnimationState, _
                                     GalaxyGroupArmAnimationStates.NotRelavent, GalaxyGroupAlarmAnimationStates.NotRelavent)

            ' Stored after the base call. Both private helpers read this field, so
            ' AnimateByAppending acts on the state set here and not on its own parameter.
            Me.CommunicationAnimationState = CommunicationAnimationState

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    Friend Overrides Sub PrepareAttachSymboslForAnimation(ByVal OpenCloseState As OpenCloseStates, ByVal ArmedAnimationState As ArmedAnimationStates,
                                                ByVal RelayAnimationState As RelayAnimationStates, ByVal AlarmAnimationState As AlarmAnimationStates, ByVal CommunicationAnimationState As CommunicationAnimationStates)
        ' Just load the Communication animation state. Need to clear previously appended adapted attach symbols first.
        Try

            ' The base prepares its own attachments first. The controller-specific overlays are
            ' added after it.
            MyBase.PrepareAttachSymboslForAnimation(OpenCloseState, ArmedAnimationState, RelayAnimationState, AlarmAnimationState, CommunicationAnimationState)

            ' The context is set before any work so that the catch block reports this method's
            ' name.
            weldavikErrContext = messageWELDAVIKErrContext & Reflection.MethodBase.GetCurrentMethod.Name

            ' Both nodes are cleared so that nothing from an earlier preparation is carried over
            ' into the calls below.
            prvCommErrorAdaptedAttach = Nothing
            prvNotActiveAdaptedAttach = Nothing

            ' The third argument is True only for the overlay that matches the current state. With
            ' CommError, the CommError call gets True and the NotActive call gets False; with OK,
            ' both get False.
            SetAttachTheSameSizeUnvisibleAndAppend("CommError", prvCommErrorAdaptedAttach, CommunicationAnimationState = CommunicationAnimationStates.CommError)
            SetAttachTheSameSizeUnvisibleAndAppend("NotActive", prvNotActiveAdaptedAttach, CommunicationAnimationState = CommunicationAnimationStates.NotActive)

        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Animate the symbol by appending it. First call the GenericAnimateBySymbol which 
    ''' call SetSymbolVisibility first.
    ''' </summary>
    Public Overrides Function AnimateByAppending(ByVal OpenCloseState As OpenCloseStates, ByVal PreviousOpenCloseState As OpenCloseStates, _
    ByVal ArmedAnimationState As ArmedAnimationStates, ByVal PreviousArmedAnimationState As ArmedAnimationStates,
    ByVal RelayAnimationState As RelayAnimationStates, ByVal PreviousRelayAnimationState As RelayAnimationStates,
    ByVal AlarmAnimationState As AlarmAnimationStates, ByVal PreviousAlarmAnimationState As AlarmAnimationStates,
    ByVal CommunicationAnimationState As CommunicationAnimationStates, ByVal PreviousCommunicationAnimationState As CommunicationAnimationStates,
    ByVal AutoSelectLastAlarm As Boolean) As Boolean
        ' NOTE: If the previous communication animation is the same as the current one, then the symbol doesn't need to be animated.
        Try
            ' The base handles the open/close, armed, relay and alarm animation. The communication
            ' overlays below are touched only when that state differs from the previous one.
            MyBase.AnimateByAppending(OpenCloseState, PreviousOpenCloseState, ArmedAnimationState, PreviousArmedAnimationState, RelayAnimationState,
                                 PreviousRelayAnimationState,
                                 AlarmAnimationState, PreviousAlarmAnimationState,
                                 CommunicationAnimationState, PreviousCommunicationAnimationState,
                                 AutoSelectLastAlarm)

            ' Call the parent animation method, then animate the communication state.
            If Not CommunicationAnimationState = PreviousCommunicationAnimationState Then
                ' The order is hide, then show, then clear and refresh. This way the outgoing
                ' overlay is gone before the matching one is made visible and redrawn.
                UnvisibleControllerAttachmentsForAnimation()
                SetControllerAttachSymbolToVisible()
                ClearSelectedNodesAndRefresh(AutoSelectLastAlarm)
            End If

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:armed or alarmed animation error" & ex.Message, weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Hides whichever overlay does not match the stored state. For OK or any other value, both are
    ''' hidden. The matching overlay is never hidden here; making it visible is left to
    ''' SetControllerAttachSymbolToVisible.
    ''' </summary>
    Private Sub UnvisibleControllerAttachmentsForAnimation()
        Try

            Select Case Me.CommunicationAnimationState
                Case CommunicationAnimationStates.CommError
                    ControlAttachSymbolVisibility(AttachSymbolTypes.NotActive, False)
                Case CommunicationAnimationStates.NotActive
                    ControlAttachSymbolVisibility(AttachSymbolTypes.CommError, False)
                Case Else
                    ControlAttachSymbolVisibility(AttachSymbolTypes.NotActive, False)
                    ControlAttachSymbolVisibility(AttachSymbolTypes.CommError, False)
            End Select

        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Builds each overlay's node key by appending the selected node's Tag to the attachment name
    ''' for its type, for example the CommError name followed by 42 for a Tag of 42. It then makes
    ''' the node with that key visible in the diagram model. States other than CommError and
    ''' NotActive show nothing.
    ''' </summary>
    Private Sub SetControllerAttachSymbolToVisible()
        Dim ExpectedCommErrorAttachName As String
        Dim ExpectedNotActiveAttachName As String

        Try
            ' The context is set first so that every error report below carries this method's
            ' name.
            weldavikErrContext = messageWELDAVIKErrContext & Reflection.MethodBase.GetCurrentMethod.Name

            ExpectedCommErrorAttachName = Nothing
            ExpectedNotActiveAttachName = Nothing

            ExpectedCommErrorAttachName = objAttachments.ConvertAttachSymbolTypeToAttachName(AttachSymbolTypes.CommError) &
                Me.frnSelectedNode.Tag.ToString()
            ExpectedNotActiveAttachName = objAttachments.ConvertAttachSymbolTypeToAttachName(AttachSymbolTypes.NotActive) &
                Me.frnSelectedNode.Tag.ToString()

            Select Case Me.CommunicationAnimationState
                Case CommunicationAnimationStates.CommError
                    If ExpectedCommErrorAttachName IsNot Nothing Then
                        objDiagram.Model.Nodes(ExpectedCommErrorAttachName).Visible = True
                    Else
                        objComOper.SendErrorToAm5("0", "CommError Attachments Name is nothing!", weldavikErrContext)
                    End If
                    ' Depends on PrepareAttachSymboslForAnimation having run, because that is
                    ' where this adapted node is set. Bringing it to the front draws it above the
                    ' other nodes.
                    objDiagram.Model.BringToFront(Me.prvCommErrorAdaptedAttach)
                Case CommunicationAnimationStates.NotActive
                    If ExpectedNotActiveAttachName IsNot Nothing Then
                        objDiagram.Model.Nodes(ExpectedNotActiveAttachName).Visible = True
                    Else
                        objComOper.SendErrorToAm5("0", "NotActive Attachments Name is nothing!", weldavikErrContext)
                    End If
                    ' Same step as for CommError, applied to the NotActive adapted node.
                    objDiagram.Model.BringToFront(Me.prvNotActiveAdaptedAttach)
            End Select

        Catch ex As Exception
            objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub


End Class
