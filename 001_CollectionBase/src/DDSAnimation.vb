' Base for diagram-node animations: it holds the diagram, the selected node, the attachments, the
' palette name and the error-reporting context that subclasses share. The constructor stores these
' references and then calls the overridable SetAnimationState, which does nothing here, so a
' subclass can record its initial states. ClearSelectedNodesAndRefresh lets subclasses redraw
' after changing a node. GetHeightToWidthAttachRelation compares the selected node's shape with an
' attach symbol's. Every handler reports failures through objComOper.SendErrorToAm5, with the
' prefix plus the method name as context.
Imports System.Drawing
Imports Syncfusion.Windows.Forms.Diagram

Public Class DDSAnimation

    Public PaletteName As String

    'reference to COM object
    Friend objComOper As DDSComOper
    ''' <summary>
    ''' Prefix built from assembly name, version and type name; ddsErrContext is this prefix with
    ''' the failing method's name appended.
    ''' </summary>
    Friend messageDDSErrContext As String
    Friend objAttachments As DDSAttachments
    Friend frnSelectedNode As Node
    Friend objDiagram As DDSDiagram

    Friend ddsErrContext As String
    Friend weldavikErrContext, messageWELDAVIKErrContext As String


    ''' <summary>
    ''' Constructor - set the attachment, the selected node and the animation state
    ''' </summary>
    Public Sub New(ByRef outObjDiagram As DDSDiagram, ByVal SelectedNode As Node, _
   ByVal OpenCloseState As DDSAttachments.OpenCloseStates, ByVal ArmedAnimationState As DDSAttachments.ArmedAnimationStates, _
   ByVal RelayAnimationState As DDSAttachments.RelayAnimationStates, ByVal AlarmAnimationState As DDSAttachments.AlarmAnimationStates, _
   ByVal CommunicationAnimationState As DDSAttachments.CommunicationAnimationStates, ByVal objAttachments As DDSAttachments, ByVal PaletteName As String, ByVal GalaxyGroupArmAnimationState As DDSAttachments.GalaxyGroupArmAnimationStates, _
  ByVal GalaxyGroupAlarmAnimationState As DDSAttachments.GalaxyGroupAlarmAnimationStates)

        Dim ex As Exception
        Try
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            ' Taken from the main form's shared reference; all error reporting in this class goes
            ' through it, so it is set before anything else can fail.
            objComOper = frmMain.objComOper

            objDiagram = outObjDiagram
            Me.objAttachments = objAttachments

            frnSelectedNode = SelectedNode
            Me.PaletteName = PaletteName

            ' Called last so an override finds the diagram, node, attachments and palette name
            ' already stored. The call dispatches to the derived override before the derived
            ' constructor's own body runs, so fields set in that body are not yet assigned.
            SetAnimationState(OpenCloseState, ArmedAnimationState, RelayAnimationState, AlarmAnimationState, CommunicationAnimationState, GalaxyGroupArmAnimationState, GalaxyGroupAlarmAnimationState)


        Catch ex
            ddsErrContext = CStr(IIf(TypeOf messageDDSErrContext Is String, messageDDSErrContext, "")) & Reflection.MethodBase.GetCurrentMethod().Name
            If objComOper Is Nothing Then
            Else
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                  "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Empty here; subclasses override it to keep the states they animate. The galaxy group states
    ''' default to NotRelavent when omitted.
    ''' </summary>
    Friend Overridable Sub SetAnimationState(ByVal OpenCloseState As DDSAttachments.OpenCloseStates, ByVal ArmedAnimationState As DDSAttachments.ArmedAnimationStates, _
     ByVal RelayAnimationState As DDSAttachments.RelayAnimationStates, ByVal AlarmAnimationState As DDSAttachments.AlarmAnimationStates, _
    ByVal CommunicationAnimationaState As DDSAttachments.CommunicationAnimationStates, Optional ByVal GalaxyGroupArmAnimationState As DDSAttachments.GalaxyGroupArmAnimationStates = DDSAttachments.GalaxyGroupArmAnimationStates.NotRelavent, Optional ByVal GalaxyGroupAlarmAnimationState As DDSAttachments.GalaxyGroupAlarmAnimationStates = DDSAttachments.GalaxyGroupAlarmAnimationStates.NotRelavent)
    End Sub
    ''' <summary>
    ''' clear all the selected nodes and refresh the diagram
    ''' </summary>
    Friend Sub ClearSelectedNodesAndRefresh(ByVal AutoSelectLastAlarm As Boolean)
        ' Returns without refreshing when there is no diagram or no controller.
        Try

            'Is there an active diagram ?
            If objDiagram Is Nothing OrElse objDiagram.Controller Is Nothing Then Exit Sub

            'remove selected nodes from selection.
            If AutoSelectLastAlarm AndAlso objDiagram.Controller.SelectionList.Count > 0 Then
                ' The selection is emptied only when AutoSelectLastAlarm is True and something is
                ' selected; the refresh below runs either way.
                objDiagram.Diagram.Controller.SelectionList.Clear()
            End If

            'Update active diagram
            objDiagram.Diagram.Refresh()

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
              "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the selected node's height-to-width ratio divided by the attach symbol's. Example: a
    ''' selected node 100 wide and 50 high gives 0.5, an attach symbol 20 wide and 40 high gives 2,
    ''' so the result is 0.25. On an exception the Single default 0 is returned.
    ''' </summary>
    Friend Function GetHeightToWidthAttachRelation(ByVal AttachSymbol As Node) As Single
        Dim NodeHeight As Single
        Dim RadiusWidthRatio As Single
        Dim AttachWidth As Single
        Dim symbolCurrentSize As Size
        Dim AttacSymbolHeight, AttacSymbolWidth As Single
        symbolCurrentSize = New Size()
        Try
            'Calculate Attach node on the minimun rectangle surrounding - can handle also rotated nodes
            If AttachSymbol.Size.Width = 0 Then
                ' A zero width is replaced by 1 to avoid dividing by zero, so that node's ratio
                ' becomes its raw height.
                AttacSymbolWidth = 1
            Else
                AttacSymbolWidth = AttachSymbol.Size.Width
            End If

            If frnSelectedNode.Size.Width = 0 Then
                AttachWidth = 1
            Else
                AttachWidth = frnSelectedNode.Size.Width
            End If

            ' A selected node of zero height gives a ratio of 0 and therefore a result of 0.
            NodeHeight = frnSelectedNode.Size.Height / AttachWidth
            AttacSymbolHeight = AttachSymbol.Size.Height / AttacSymbolWidth

            ' A zero-height attach symbol would make the final division divide by zero, so its
            ' ratio is taken as 1 and the result is the selected node's own ratio.
            If AttacSymbolHeight = 0 Then
                AttacSymbolHeight = 1
            End If
            RadiusWidthRatio = NodeHeight / AttacSymbolHeight
            Return RadiusWidthRatio

        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
              "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function


End Class
