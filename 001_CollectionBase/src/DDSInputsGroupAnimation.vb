' Line-fill color animation for inputs-group symbols, where only the alarm and communication
' states matter. The constructor hands the base the "InputsGroup" name with both Galaxy group
' states fixed at NotRelavent. SetAnimationState forces the open/close, armed and relay states to
' NotRelavent before passing them through, then records the alarm state in a public field.
Imports System.Reflection

Public Class DDSInputsGroupAnimation
    Inherits DDSLineFillColorAnimation

#Region "Variables"
    ''' <summary>
    ''' Alarm state from the last successful SetAnimationState call, readable by other code.
    ''' </summary>
    Public AlarmAnimationState As DDSAttachments.AlarmAnimationStates
#End Region

    Public Sub New(ByRef outObjDiagram As DDSDiagram, ByVal SelectedNode As Syncfusion.Windows.Forms.Diagram.Node, _
            ByVal OpenCloseState As DDSAttachments.OpenCloseStates, ByVal ArmedAnimationState As DDSAttachments.ArmedAnimationStates, _
            ByVal RelayAnimationState As DDSAttachments.RelayAnimationStates, _
            ByVal AlarmAnimationState As DDSAttachments.AlarmAnimationStates, _
            ByVal CommunicationAnimationState As DDSAttachments.CommunicationAnimationStates, _
            ByVal objAttachments As DDSAttachments, ByVal PaletteName As String)

        ' The base constructor runs before the error prefix and com operator below are set.
        MyBase.New(outObjDiagram, SelectedNode, OpenCloseState, ArmedAnimationState, RelayAnimationState, AlarmAnimationState, CommunicationAnimationState, _
            objAttachments, "InputsGroup", DDSAttachments.GalaxyGroupArmAnimationStates.NotRelavent, DDSAttachments.GalaxyGroupAlarmAnimationStates.NotRelavent)
        Try

            ' Error prefix of assembly name, version and type name, used when building
            ' ddsErrContext.
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"

            ' initialize an instance of the com operator 
            objComOper = My.Forms.frmMain.objComOper
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            If objComOper IsNot Nothing Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The Galaxy group arguments are not forwarded, so the base call receives its own optional
    ''' defaults.
    ''' </summary>
    Friend Overrides Sub SetAnimationState(ByVal OpenCloseState As DDSAttachments.OpenCloseStates, _
            ByVal ArmedAnimationState As DDSAttachments.ArmedAnimationStates, _
            ByVal RelayAnimationState As DDSAttachments.RelayAnimationStates, _
            ByVal AlarmAnimationState As DDSAttachments.AlarmAnimationStates, _
            ByVal CommunicationAnimationState As DDSAttachments.CommunicationAnimationStates, _
            Optional ByVal GalaxyGroupArmAnimationState As DDSAttachments.GalaxyGroupArmAnimationStates = DDSAttachments.GalaxyGroupArmAnimationStates.NotRelavent, _
            Optional ByVal GalaxyGroupAlarmAnimationState As DDSAttachments.GalaxyGroupAlarmAnimationStates = DDSAttachments.GalaxyGroupAlarmAnimationStates.NotRelavent)
        Try
            ' Overwriting these ByVal parameters affects only the values passed to the base in
            ' this call.
            OpenCloseState = DDSAttachments.OpenCloseStates.NotRelavent
            ArmedAnimationState = DDSAttachments.ArmedAnimationStates.NotRelavent
            RelayAnimationState = DDSAttachments.RelayAnimationStates.NotRelavent
            MyBase.SetAnimationState(OpenCloseState, ArmedAnimationState, RelayAnimationState, AlarmAnimationState, CommunicationAnimationState)
            ' Stored after the base call, so it keeps its earlier value if that call throws.
            Me.AlarmAnimationState = AlarmAnimationState
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
        Return
    End Sub
End Class
