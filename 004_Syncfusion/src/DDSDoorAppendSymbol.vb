' Provides the append-symbol animators for inputs and outputs, and the animation-tree group for
' outputs. DDSInputAppendSymbol stores the open/close, armed and alarm states. It fetches the
' armed and alarm indicator symbols from the attachment palette and sizes them against the open or
' close symbol. It then swaps those indicators in the diagram model and redraws.
' DDSOutputAppendSymbol derives from it but keeps only the open/close state and only redraws.
' DDSOutputAnimationGroup narrows the input animation group to its open and close tree nodes.
' PrepareAttachSymbolForAnimationState has to run before AnimateByAppending, because
' AnimateByAppending appends the symbols that the prepare step fetched.
Option Strict On
Option Explicit On

Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool

Public Class DDSInputAppendSymbol
    Inherits DDSDoorAppendSymbol

    Public Sub New(ByRef outDiagram As Diagram, ByVal SelectedNode As Node, ByVal OpenCloseState As OpenCloseStates, ByVal ArmedAnimationState As ArmedAnimationStates, ByVal RelayAnimationState As RelayAnimationStates, ByVal AlarmAnimationState As AlarmAnimationStates, ByVal objAttachmentPalette As DDSPalette, ByVal objPalette As DDSPalette)
        MyBase.New(outDiagram, SelectedNode, OpenCloseState, ArmedAnimationState, RelayAnimationState, AlarmAnimationState, objAttachmentPalette, objPalette)
        Try
            ' The prefix combines the assembly name, its version and this object's ToString text;
            ' each error handler appends the failing method's name to it.
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            ' The error reporter comes from the main form; if it is still Nothing, the handler
            ' below skips reporting and the failure is dropped.
            objComOper = frmMain.objComOper
        Catch excp As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            ' The exception is reported as the HRESULT it maps to, in text form, together with its
            ' message and the context string.
            If objComOper IsNot Nothing Then objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excp).ToString, "Fatal Error:" & excp.Message, ddsErrContext)
        End Try
    End Sub


    ''' <summary>
    ''' The relay state is accepted to match the base signature but is not stored, so relay changes
    ''' have no effect on input symbols.
    ''' </summary>
    Public Overrides Sub SetAnimationState(ByVal OpenCloseState As DDSDoorAppendSymbol.OpenCloseStates, ByVal ArmedAnimationState As DDSDoorAppendSymbol.ArmedAnimationStates, ByVal RelayAnimationState As DDSDoorAppendSymbol.RelayAnimationStates, ByVal AlarmAnimationState As DDSDoorAppendSymbol.AlarmAnimationStates)
        Try
            With Me
                .OpenCloseState = OpenCloseState
                .ArmedAnimationState = ArmedAnimationState
                .AlarmAnimationState = AlarmAnimationState
            End With
        Catch excp As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(excp).ToString, "Fatal Error:" & excp.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Only the armed indicator is fetched here; the alarm indicator is fetched per state in
    ''' PrepareAttachSymbolForAnimationState. A failure is reported and returns False, which stops
    ''' the caller before any positioning.
    ''' </summary>
    Friend Overrides Function PrepareAttachSymbols() As Boolean
        Try
            prvArmedAttachSymbol = objAttachmentPalette.GetSymbolByName(ARMED)

            Return True
        Catch excp As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(excp).ToString, "Fatal Error:" & excp.Message, ddsErrContext)

            Return False
        End Try
    End Function

    Public Overrides Sub PrepareAttachSymbolForAnimationState()
        ' With On Error Resume Next, a statement that throws is skipped and the next one runs, so
        ' a lookup that throws leaves its field holding its earlier value instead of aborting.
        On Error Resume Next

        ' First prepare  symbols for open close state to get the reference node

        If PrepareOpenCloseSymbols() Then

            ' Both preparation steps must succeed; otherwise prvSelectedNode and the indicator
            ' symbols keep whatever they held before.
            If PrepareAttachSymbols() Then
                ' Get the open/close node
                prvSelectedNode = GetOpenOrCloseSymbol()

                ' Without the open or close symbol there is nothing to size or place the
                ' indicators against, so the method stops here.
                If prvSelectedNode Is Nothing Then Exit Sub

                ' Adjust the size and the position of the armed state symbol
                If ArmedAnimationState = ArmedAnimationStates.Armed Then SetArmedAttachSizeAndPosition()

                ' When there is an armed state and a alarm state
                Select Case AlarmAnimationState
                    ' Each alarm case fetches its indicator and sizes and positions a frame of the
                    ' matching type. NoAlarm has no case, so, like Confirmed, it leaves
                    ' prvAlarmAttachSymbol as it was; AnimateByAppending never appends it in those
                    ' two states.
                    Case AlarmAnimationStates.Forced
                        prvAlarmAttachSymbol = objAttachmentPalette.GetSymbolByName(FORCED)

                        SetFrameSizeAndPosition(FrameTypes.Forced)

                    Case AlarmAnimationStates.LeftOpenTooLong
                        prvAlarmAttachSymbol = objAttachmentPalette.GetSymbolByName(LEFT_OPEN_TOO_LONG)

                        SetFrameSizeAndPosition(FrameTypes.LeftOpenTooLong)

                    Case AlarmAnimationStates.Acknowledged
                        prvAlarmAttachSymbol = objAttachmentPalette.GetSymbolByName(ACKNOWLEDGED)

                        SetFrameSizeAndPosition(FrameTypes.Acknowledged)

                    Case AlarmAnimationStates.Confirmed
                        'Do Nothing

                End Select

            End If
        End If

    End Sub

    ''' <summary>
    ''' Removes armed and alarm indicators that don't match the current states, then appends the
    ''' armed indicator when armed and the alarm indicator for the current state.
    ''' </summary>
    Public Overrides Function AnimateByAppending() As Boolean
        ' Errors are skipped statement by statement, so a failed removal or append doesn't prevent
        ' the refresh and selection clearing at the end.
        On Error Resume Next
        Dim ArmedNode As Node

        ' When armed, the indicator is removed by its own name before it is appended again, so
        ' repeated calls replace it rather than add another. When not armed, the node named ARMED
        ' is removed only if the model has one.
        If ArmedAnimationState = ArmedAnimationStates.Armed Then
            DiagramModelRemoveChild(prvArmedAttachSymbol.Name)
            prvOutDiagram.Model.AppendChild(prvArmedAttachSymbol)
        Else
            ArmedNode = prvOutDiagram.Model.Nodes(ARMED)

            If ArmedNode IsNot Nothing Then
                DiagramModelRemoveChild(ArmedNode.Name)
            End If

        End If

        ' Removes the children with alarms
        Select Case AlarmAnimationState
            ' Each alarm state removes the other two indicators. Only Forced, LeftOpenTooLong and
            ' Acknowledged then append their own; for example, Acknowledged ends with FORCED and
            ' LEFT_OPEN_TOO_LONG removed and ACKNOWLEDGED appended.
            Case AlarmAnimationStates.Forced
                DiagramModelRemoveChild(ACKNOWLEDGED)
                DiagramModelRemoveChild(LEFT_OPEN_TOO_LONG)

            Case AlarmAnimationStates.LeftOpenTooLong
                DiagramModelRemoveChild(FORCED)
                DiagramModelRemoveChild(ACKNOWLEDGED)

            Case AlarmAnimationStates.Acknowledged
                DiagramModelRemoveChild(FORCED)
                DiagramModelRemoveChild(LEFT_OPEN_TOO_LONG)

            ' Confirmed and NoAlarm remove all three alarm indicators and append nothing.
            Case AlarmAnimationStates.Confirmed, AlarmAnimationStates.NoAlarm
                DiagramModelRemoveChild(FORCED)
                DiagramModelRemoveChild(LEFT_OPEN_TOO_LONG)
                DiagramModelRemoveChild(ACKNOWLEDGED)

        End Select

        ' Set object properties same as symbol to which appends and append the new symbol

        If AlarmAnimationState <> AlarmAnimationStates.Confirmed AndAlso AlarmAnimationState <> AlarmAnimationStates.NoAlarm Then prvOutDiagram.Model.AppendChild(prvAlarmAttachSymbol)

        ' The model changes are shown by redrawing, and the selection list is emptied afterwards.
        prvOutDiagram.Refresh()
        prvOutDiagram.Controller.SelectionList.Clear()
    End Function

    ''' <summary>
    ''' Relays are not resized for input symbols; this override does nothing.
    ''' </summary>
    Public Overrides Sub SetOriginalRelaysSize()
    End Sub

End Class

''' <summary>
''' Handles only the open and close states: it names the outputs palette and skips the armed and
''' alarm defaults, nodes and validation that the input group handles.
''' </summary>
Public Class DDSOutputAnimationGroup
    Inherits DDSInputAnimationGroup

    Public Sub New(ByVal trvaAnimations As TreeViewAdv, ByVal objPalette As DDSPalette, ByVal inObjTranslation As DDSTranslation, ByVal IsSymbolOpen As Boolean, ByVal inObjTrans As DotNetTools.Translation)
        MyBase.New(trvaAnimations, objPalette, inObjTranslation, IsSymbolOpen, inObjTrans)

    End Sub

    Friend Overrides Function AnimationPaletteName() As String
        Try
            Return objTranslation.OUTPUTS_ANIMATION
        Catch excp As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(excp).ToString, "Fatal Error:" & excp.Message, ddsErrContext)

            Return Nothing
        End Try
    End Function


    Friend Overrides Sub SetDefaultStates()

        Try
            ' Only the open/close defaults are set, and their result is ignored because no armed
            ' or alarm defaults follow.
            SetOpenCloseDefaultStates(isSymbolOpen)

        Catch excp As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(excp).ToString, "Fatal Error:" & excp.Message, ddsErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' Only fetch counts 1 and 2 are mapped, to the open and close nodes. Any other count is
    ''' ignored, so the armed and alarm nodes are never assigned here.
    ''' </summary>
    Friend Overrides Sub SetNode(ByVal trvaSubNode As TreeNodeAdv, ByVal NumOfFetchedStates As Integer)
        Try
            With Me
                Select Case NumOfFetchedStates
                    Case 1
                        .OpenNode = trvaSubNode
                    Case 2
                        .CloseNode = trvaSubNode

                    Case Else
                End Select
            End With

        Catch excp As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(excp).ToString, "Fatal Error:" & excp.Message, ddsErrContext)

        End Try
    End Sub


    ''' <summary>
    ''' Only the open/close checkboxes are validated; the input group's armed and alarm checks are
    ''' not run.
    ''' </summary>
    Public Overrides Sub ValidateOptions()
        Try
            With Me
                '  Door open/close uncheck both checkboxes

                ValidateOpenCloseCheckBoxes()

            End With

        Catch excp As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(excp).ToString, "Fatal Error:" & excp.Message, ddsErrContext)

        End Try
    End Sub

End Class

''' <summary>
''' Reuses the input append-symbol's construction and error context but drops armed and alarm
''' handling: only the open/close state is stored, and animating just redraws.
''' </summary>
Public Class DDSOutputAppendSymbol
    Inherits DDSInputAppendSymbol

    Public Sub New(ByRef outDiagram As Diagram, ByVal SelectedNode As Node, ByVal OpenCloseState As OpenCloseStates, ByVal ArmedAnimationState As ArmedAnimationStates, ByVal RelayAnimationState As RelayAnimationStates, ByVal AlarmAnimationState As AlarmAnimationStates, ByVal objAttachmentPalette As DDSPalette, ByVal objPalette As DDSPalette)
        MyBase.New(outDiagram, SelectedNode, OpenCloseState, ArmedAnimationState, RelayAnimationState, AlarmAnimationState, objAttachmentPalette, objPalette)

    End Sub

    Public Overrides Sub SetAnimationState(ByVal OpenCloseState As DDSDoorAppendSymbol.OpenCloseStates, ByVal ArmedAnimationState As DDSDoorAppendSymbol.ArmedAnimationStates, ByVal RelayAnimationState As DDSDoorAppendSymbol.RelayAnimationStates, ByVal AlarmAnimationState As DDSDoorAppendSymbol.AlarmAnimationStates)
        Try
            ' The armed, relay and alarm arguments are not stored here; only the open/close state
            ' changes.
            Me.OpenCloseState = OpenCloseState

        Catch excp As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(excp).ToString, "Fatal Error:" & excp.Message, ddsErrContext)

        End Try
    End Sub

    ''' <summary>
    ''' No indicator is fetched; returning True lets PrepareAttachSymbolForAnimationState go on and
    ''' look up the open or close symbol.
    ''' </summary>
    Friend Overrides Function PrepareAttachSymbols() As Boolean

        Return True

    End Function


    Public Overrides Sub PrepareAttachSymbolForAnimationState()
        Try
            If PrepareOpenCloseSymbols() Then
                If PrepareAttachSymbols() Then
                    ' Get the open/close node
                    prvSelectedNode = GetOpenOrCloseSymbol()

                    ' Nothing follows the lookup, so no indicators are positioned for outputs
                    ' either way.
                    If prvSelectedNode Is Nothing Then Exit Sub

                End If
            End If

        Catch excp As Exception
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod.Name

            objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(excp).ToString, "Fatal Error:" & excp.Message, ddsErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Appends nothing; it only redraws the diagram and clears the selection so that an open/close
    ''' change becomes visible.
    ''' </summary>
    Public Overrides Function AnimateByAppending() As Boolean
        On Error Resume Next

        prvOutDiagram.Refresh()
        prvOutDiagram.Controller.SelectionList.Clear()


    End Function

    Public Overrides Sub SetOriginalRelaysSize()

    End Sub
End Class
