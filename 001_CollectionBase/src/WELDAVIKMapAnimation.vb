' Animates a map node on a diagram through the base line-fill-colour animation, limited to alarm
' and communication states. The constructor passes all states to the base with the fixed group
' name "InputsGroup" and both galaxy group states set to NotRelavent. It then builds the
' error-context prefix and takes the communication object from the main form. Each
' SetAnimationState call discards the open/close, armed and relay states before delegating, then
' stores the alarm state in a public field. Failures in either method are reported through
' objComOper and not rethrown.
Option Explicit On 
Option Strict On

Imports Syncfusion.Windows.Forms.Diagram

Public Class WELDAVIKMapAnimation
    Inherits WELDAVIKLineFillColorAnimation
    ''' <summary>
    ''' Holds the alarm state from the latest SetAnimationState call. It is written only after the
    ''' base call returns, so it keeps its previous value if the base throws.
    ''' </summary>
    Public AlarmAnimationState As WELDAVIKAttachments.AlarmAnimationStates
    Public Sub New(ByRef outObjDiagram As Global.WELDAVIKDiagram, _
                                ByVal SelectedNode As Node, _
                                ByVal OpenCloseState As WELDAVIKAttachments.OpenCloseStates, _
                                ByVal ArmedAnimationState As WELDAVIKAttachments.ArmedAnimationStates, _
                                ByVal RelayAnimationState As WELDAVIKAttachments.RelayAnimationStates, _
                                ByVal AlarmAnimationState As WELDAVIKAttachments.AlarmAnimationStates, _
                                ByVal CommunicationAnimationState As WELDAVIKAttachments.CommunicationAnimationStates, _
                objAttachments As WELDAVIKAttachments, _
                ByVal PaletteName As String)

        ' Base construction runs before the Try, so any exception it raises goes to the caller and
        ' is not reported below.
        MyBase.New(outObjDiagram, SelectedNode, OpenCloseState, ArmedAnimationState, RelayAnimationState, AlarmAnimationState, _
         CommunicationAnimationState, objAttachments, "InputsGroup", WELDAVIKAttachments.GalaxyGroupArmAnimationStates.NotRelavent, WELDAVIKAttachments.GalaxyGroupAlarmAnimationStates.NotRelavent)
        Try

            ' Prefix that each Catch joins with the current method name; in this constructor that
            ' name is ".ctor".
            messageWELDAVIKErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            objComOper = My.Forms.frmMain.objComOper
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            ' The Nothing check covers a failure that happens before objComOper is assigned on the
            ' line above.
            If Not objComOper Is Nothing Then objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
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
            ' Whatever the caller passes, these three states become NotRelavent. The galaxy group
            ' arguments are likewise replaced in the base call, so only alarm and communication
            ' reach it.
            OpenCloseState = WELDAVIKAttachments.OpenCloseStates.NotRelavent
            ArmedAnimationState = WELDAVIKAttachments.ArmedAnimationStates.NotRelavent
            RelayAnimationState = WELDAVIKAttachments.RelayAnimationStates.NotRelavent

            MyBase.SetAnimationState(OpenCloseState, ArmedAnimationState, RelayAnimationState, AlarmAnimationState, CommunicationAnimationState, WELDAVIKAttachments.GalaxyGroupArmAnimationStates.NotRelavent, WELDAVIKAttachments.GalaxyGroupAlarmAnimationStates.NotRelavent)
            Me.AlarmAnimationState = AlarmAnimationState
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, weldavikErrContext)
        End Try
    End Sub

End Class
