' Drives a diagram node's action animation from the galaxy group arm state, on top of the
' line-and-fill colour animation it inherits. The constructor passes every state to the base. It
' then records the error-context prefix, the communication object and the two galaxy group states.
' SetAnimationState forces the open/close, armed and relay states to NotRelavent before
' delegating, and keeps the alarm and galaxy states in this class's fields.
' AnimateByLineAndFillColor reads those fields to paint the selected node red or restore its
' original colours, then refreshes the diagram.
Imports System.Drawing
Imports Syncfusion.Windows.Forms.Diagram

Public Class DDSActionAnimation

    Inherits DDSLineFillColorAnimation


    Public AlarmAnimationState As DDSAttachments.AlarmAnimationStates
    Public GalaxyGroupArmAnimationState As DDSAttachments.GalaxyGroupArmAnimationStates
    Public GalaxyGroupAlarmAnimationState As DDSAttachments.GalaxyGroupAlarmAnimationStates

    ''' <summary>
    ''' Constructor - sets the error context and keeps the galaxy group animation states
    ''' </summary>
    Public Sub New(ByRef outObjDiagram As DDSDiagram, ByVal SelectedNode As Syncfusion.Windows.Forms.Diagram.Node, _
  ByVal OpenCloseState As DDSAttachments.OpenCloseStates, ByVal ArmedAnimationState As DDSAttachments.ArmedAnimationStates, _
 ByVal RelayAnimationState As DDSAttachments.RelayAnimationStates, ByVal AlarmAnimationState As DDSAttachments.AlarmAnimationStates, _
 ByVal CommunicationAnimationState As DDSAttachments.CommunicationAnimationStates, ByVal objAttachments As DDSAttachments, _
 ByVal PaletteName As String, ByVal GalaxyGroupArmAnimationState As DDSAttachments.GalaxyGroupArmAnimationStates, _
 ByVal GalaxyGroupAlarmAnimationState As DDSAttachments.GalaxyGroupAlarmAnimationStates)

        ' The base receives the literal string "NOTHING" as its palette name, so the PaletteName
        ' argument given here does not reach it.
        MyBase.New(outObjDiagram, SelectedNode, OpenCloseState, ArmedAnimationState, RelayAnimationState, AlarmAnimationState, _
        CommunicationAnimationState, objAttachments, "NOTHING", GalaxyGroupArmAnimationState, GalaxyGroupAlarmAnimationState)

        Dim ex As Exception
        Try

            ' The prefix is the assembly name, version and type name joined by underscores; each
            ' error handler appends the failing method's name to it.
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"

            objComOper = frmMain.objComOper
            ' Overwrites whatever the base construction left in these fields, so
            ' AnimateByLineAndFillColor starts from the galaxy states given to this constructor.
            Me.GalaxyGroupArmAnimationState = GalaxyGroupArmAnimationState
            Me.GalaxyGroupAlarmAnimationState = GalaxyGroupAlarmAnimationState

        Catch ex
            ' TypeOf ... Is String is False when the prefix is Nothing, so a failure before the
            ' prefix is built yields a context of just the method name.
            ddsErrContext = CStr(IIf(TypeOf messageDDSErrContext Is String, messageDDSErrContext, "")) & Reflection.MethodBase.GetCurrentMethod().Name
            ' Without a communication object the exception is dropped with no report.
            If objComOper Is Nothing Then
            Else
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                  "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' disable the open/close, armed and relay states and keep the alarm states
    ''' </summary>
    Friend Overrides Sub SetAnimationState(ByVal OpenCloseState As DDSAttachments.OpenCloseStates, ByVal ArmedAnimationState As DDSAttachments.ArmedAnimationStates, _
 ByVal RelayAnimationState As DDSAttachments.RelayAnimationStates, ByVal AlarmAnimationState As DDSAttachments.AlarmAnimationStates, _
 ByVal CommunicationAnimationState As DDSAttachments.CommunicationAnimationStates, Optional ByVal GalaxyGroupArmAnimationState As DDSAttachments.GalaxyGroupArmAnimationStates = DDSAttachments.GalaxyGroupArmAnimationStates.NotRelavent, Optional ByVal GalaxyGroupAlarmAnimationState As DDSAttachments.GalaxyGroupAlarmAnimationStates = DDSAttachments.GalaxyGroupAlarmAnimationStates.NotRelavent)
        Try
            ' The arguments are overwritten locally, so the base always sees NotRelavent for
            ' open/close, armed and relay. The alarm, communication and both galaxy states pass
            ' through unchanged.
            OpenCloseState = DDSAttachments.OpenCloseStates.NotRelavent
            ArmedAnimationState = DDSAttachments.ArmedAnimationStates.NotRelavent
            RelayAnimationState = DDSAttachments.RelayAnimationStates.NotRelavent
            MyBase.SetAnimationState(OpenCloseState, ArmedAnimationState, RelayAnimationState, AlarmAnimationState, CommunicationAnimationState, GalaxyGroupArmAnimationState, GalaxyGroupAlarmAnimationState)
            ' Kept in this class's own fields so AnimateByLineAndFillColor can act on them later
            ' without being passed the galaxy state.
            Me.AlarmAnimationState = AlarmAnimationState
            Me.GalaxyGroupArmAnimationState = GalaxyGroupArmAnimationState
            Me.GalaxyGroupAlarmAnimationState = GalaxyGroupAlarmAnimationState

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
              "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub


    ''' <summary>
    ''' Both alarm-state parameters are ignored; only the stored GalaxyGroupArmAnimationState
    ''' chooses the look. No Return statement is reached, so callers receive False, the Boolean
    ''' default, on success and on error alike.
    ''' </summary>
    Public Overrides Function AnimateByLineAndFillColor(ByVal AlarmAnimationState As DDSAttachments.AlarmAnimationStates, ByVal PreviousAlarmAnimationState As DDSAttachments.AlarmAnimationStates, ByVal AutoSelectLastAlarm As Boolean) As Boolean
        Try
            'Animation is performed only for the galaxy group arm state
            Select Case GalaxyGroupArmAnimationState
                ' Animate paints the node's outline red at width 5 and fills it red. Every other
                ' value, NotRelavent included, restores the line colour, width and fill held as
                ' the originals.
                Case DDSAttachments.GalaxyGroupArmAnimationStates.Animate
                    'Speacial Alarm animation for Combined symbol
                    SetLineColorAndWidth(frnSelectedNode, Color.Red, 5)
                    SetFillColor(frnSelectedNode, Color.Red)
                    frmMain.objLogFile.WriteLineToTextFile("Galaxy symbol in ram animate state ...")
                Case Else
                    'Restore original attributes
                    SetLineColorAndWidth(frnSelectedNode, originalLineColor, originalLineWidth) 'Syncfusion control
                    SetFillColor(frnSelectedNode, originalFillColor) 'Syncfusion control
            End Select

            ' Runs after both branches so the change is redrawn; the selection is cleared only
            ' when AutoSelectLastAlarm is True.
            ClearSelectedNodesAndRefresh(AutoSelectLastAlarm)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
              "Fatal Error:armed or alarmed animation error" & ex.Message, ddsErrContext)
        End Try
    End Function


End Class
