' Shows the live state of a door symbol on a diagram by switching between its open and closed
' pictures and laying overlay symbols over it for the armed, relay and alarm states. A caller sets
' the four states through the constructor or SetAnimationState, then calls
' PrepareAttachSymbolForAnimationState. That method looks up the open and closed pictures and the
' overlays in two palettes, then sizes and places each overlay around the door picture now on the
' diagram. AnimateByAppending then appends the overlays the states call for and removes the ones
' they exclude. Relay sizes saved during preparation can be restored by the SetOriginal methods,
' and the blink methods animate a symbol by pumping messages and sleeping on the calling thread.
' Each method catches its own failures and reports them through the shared objComOper, tagged with
' the assembly, version, type and method name.
#Region " Imports "

Imports Syncfusion.Windows.Forms.Diagram
Imports System.Reflection
Imports System.Threading

#End Region

''' <summary>
''' Each instance works on one diagram and one selected door node. The prv fields hold the nodes it
''' looks up and resizes, so the preparation step must run before appending or blinking.
''' </summary>
Public Class WELDAVIKDoorAppendSymbol

#Region " Error Variables Defined "

    'Error Variables Defined
    Public Const ARMED As String = "Armed"
    ''' <summary>
    ''' These names are the lookup keys for overlays in the attachment palette. AnimateByAppending
    ''' also uses ARMED directly as a node name in the diagram model.
    ''' </summary>
    Public Const NEW_ALARM As String = "NewAlarm"
    Public Const ACKNOWLEDGED As String = "Acknowledged"
    Public Const RELAY_ON As String = "RelayOn"
    Public Const RELAY_ALWAYS_CLOSED As String = "RelayAlwaysClosed"
    Public Const RELAY_ALWAYS_OPEN As String = "RelayAlwaysOpen"
    Public Const FORCED As String = "Forced"
    Public Const LEFT_OPEN_TOO_LONG As String = "LeftOpenTooLong"
    ''' <summary>
    ''' Holds the prefix plus the name of the method that last reported.
    ''' GetHeightToWidthAttachRelation sets it on every call; the other methods set it only in their
    ''' handlers.
    ''' </summary>
    Friend weldavikErrContext As String
    'Class Error  Info
    Friend messageWELDAVIKErrContext As String
    Friend ddsErrContext, messageDDSErrContext As String

#End Region

#Region " Objects Defined "

    ''' <summary>
    ''' Error sink taken from the main form in the constructor and used by every handler in this
    ''' class.
    ''' </summary>
    Friend objComOper As WELDAVIKComOper
    Friend prvOutDiagram As Syncfusion.Windows.Forms.Diagram.Controls.Diagram
    'Objects Defined
    Friend prvRelayOnOriginalSize As SizeF
    ''' <summary>
    ''' Sizes saved just before the matching relay overlay is scaled and read back by the
    ''' SetOriginal methods. They stay at zero until the matching SizeAndPosition method has run, so
    ''' restoring before that applies a zero size.
    ''' </summary>
    Friend prvRelayAlwaysOpenOriginalSize As SizeF
    Friend prvRelayAlwaysClosedOriginalSize As SizeF
    ''' <summary>
    ''' Palette of overlay symbols (armed, relay and alarm frames). ObjPalette supplies the door's
    ''' open and closed pictures.
    ''' </summary>
    Friend objAttachmentPalette As WELDAVIKPalette
    Friend ObjPalette As WELDAVIKPalette
    ''' <summary>
    ''' Starts as the node passed in. PrepareAttachSymbolForAnimationState replaces it with the open
    ''' or closed picture now on the diagram, and all later sizes and positions are measured from
    ''' it.
    ''' </summary>
    Friend prvSelectedNode As Syncfusion.Windows.Forms.Diagram.Node
    ''' <summary>
    ''' Open and closed pictures fetched from ObjPalette by PrepareOpenCloseSymbols and placed at
    ''' the selected node's pin point.
    ''' </summary>
    Friend prvOpenSymbol As Syncfusion.Windows.Forms.Diagram.Node
    Friend prvCloseSymbol As Syncfusion.Windows.Forms.Diagram.Node
    Friend prvArmedAttachSymbol As Syncfusion.Windows.Forms.Diagram.Node
    Friend prvRelayOnAttachSymbol As Syncfusion.Windows.Forms.Diagram.Node
    Friend prvRelayAlwaysOpenAttachSymbol As Syncfusion.Windows.Forms.Diagram.Node
    Friend prvRelayAlwaysClosedAttachSymbol As Syncfusion.Windows.Forms.Diagram.Node
    ''' <summary>
    ''' Set only in the alarm cases that name a frame. It keeps its earlier value for NoAlarm and
    ''' Confirmed.
    ''' </summary>
    Friend prvAlarmAttachSymbol As Syncfusion.Windows.Forms.Diagram.Node

#End Region

#Region " Enumerations Defined "

    ''' <summary>
    ''' Values start at 1, so a field left at 0 is neither state. GetOpenOrCloseSymbol treats
    ''' anything other than Open as closed.
    ''' </summary>
    Enum OpenCloseStates
        Open = 1
        Close = 2
    End Enum

    ''' <summary>
    ''' Only Armed adds the armed overlay. NoArm and NotArmed both lead AnimateByAppending to remove
    ''' it.
    ''' </summary>
    Enum ArmedAnimationStates
        NoArm = 0
        Armed
        NotArmed
    End Enum

    ''' <summary>
    ''' NoRelay matches no case in either Select, so relay overlays are left as they are. RelayOff
    ''' removes all three.
    ''' </summary>
    Enum RelayAnimationStates
        NoRelay = 0
        RelayOn
        RelayOff
        AlwaysOpen
        AlwaysClosed
    End Enum

    ''' <summary>
    ''' Confirmed and NoAlarm both clear every alarm frame. Each of the other three adds its own
    ''' frame.
    ''' </summary>
    Enum AlarmAnimationStates
        NoAlarm = 0
        Forced
        LeftOpenTooLong
        Acknowledged
        Confirmed
    End Enum

    Enum PositionTypes
        Center = 1
        MiddleRight = 2
    End Enum

    ''' <summary>
    ''' Only LeftOpenTooLong gets its own size and offset in SetFrameSizeAndPosition. The other two
    ''' share the default.
    ''' </summary>
    Enum FrameTypes
        Forced = 1
        LeftOpenTooLong = 2
        Acknowledged = 3
    End Enum

#End Region

#Region " Properties Defined "

    ''' <summary>
    ''' Setting these fields alone changes nothing on screen until the prepare and append methods
    ''' run again.
    ''' </summary>
    Public OpenCloseState As OpenCloseStates

    Public ArmedAnimationState As ArmedAnimationStates

    Public RelayAnimationState As RelayAnimationStates

    Public AlarmAnimationState As AlarmAnimationStates

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Stores the diagram, node and palettes and records the states without touching the diagram,
    ''' so PrepareAttachSymbolForAnimationState and AnimateByAppending must follow.
    ''' </summary>
    Public Sub New(ByRef outDiagram As Syncfusion.Windows.Forms.Diagram.Controls.Diagram, _
        ByVal SelectedNode As Syncfusion.Windows.Forms.Diagram.Node, _
        ByVal OpenCloseState As OpenCloseStates, _
        ByVal ArmedAnimationState As ArmedAnimationStates, _
        ByVal RelayAnimationState As RelayAnimationStates, _
        ByVal AlarmAnimationState As AlarmAnimationStates, _
        ByVal objAttachmentPalette As WELDAVIKPalette, _
        ByVal objPalette As WELDAVIKPalette)
        Try
            ' Builds the error prefix from assembly name, version and type name, each followed by
            ' an underscore, so a method name can be appended directly.
            Me.messageWELDAVIKErrContext = My.Application.Info.AssemblyName _
            & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            ' Reuses the main form's shared instance. If it is Nothing, the handler below skips
            ' reporting.
            Me.objComOper = Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool.frmMain.objComOper
            Me.prvOutDiagram = outDiagram
            Me.prvSelectedNode = SelectedNode
            Me.objAttachmentPalette = objAttachmentPalette
            Me.ObjPalette = objPalette
            ' SetAnimationState is overridable, so a derived override runs here before the derived
            ' constructor body has set its own fields.
            SetAnimationState(OpenCloseState, ArmedAnimationState, _
            RelayAnimationState, AlarmAnimationState)
        Catch ex As Exception
            Me.weldavikErrContext = Me.messageWELDAVIKErrContext & MethodInfo.GetCurrentMethod.Name
            If Not Me.objComOper Is Nothing Then
                Me.objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                      "Fatal Error:" & ex.Message, Me.weldavikErrContext)
            End If
        End Try
    End Sub

#End Region

#Region " Public region "

    ''' <summary>
    ''' Restores the relay-on overlay to the size saved by SetRelayOnAttachSizeAndPosition. It is
    ''' skipped when PrepareAttachSymbols has not filled the field.
    ''' </summary>
    Public Sub SetOriginalRelayOnSizes()
        Try
            If Not Me.prvRelayOnAttachSymbol Is Nothing Then
                Me.prvRelayOnAttachSymbol.Size = prvRelayOnOriginalSize
            End If
        Catch ex As Exception
            Me.weldavikErrContext = Me.messageWELDAVIKErrContext & MethodInfo.GetCurrentMethod.Name
            Me.objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, Me.weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Same restore for the always-open overlay, using the size saved by
    ''' SetRelayAlwaysOpenAttachSizeAndPosition.
    ''' </summary>
    Public Sub SetOriginalRelayAlwaysOpenSizes()
        Try
            If Not Me.prvRelayAlwaysOpenAttachSymbol Is Nothing Then
                Me.prvRelayAlwaysOpenAttachSymbol.Size = prvRelayAlwaysOpenOriginalSize
            End If
        Catch ex As Exception
            Me.weldavikErrContext = Me.messageWELDAVIKErrContext & MethodInfo.GetCurrentMethod.Name
            Me.objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, Me.weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Same restore for the always-closed overlay, using the size saved by
    ''' SetRelayAlwaysClosedSymbolSizeAndPosition.
    ''' </summary>
    Public Sub SetOriginalRelayAlwaysClosedSizes()
        Try
            If Not Me.prvRelayAlwaysClosedAttachSymbol Is Nothing Then
                Me.prvRelayAlwaysClosedAttachSymbol.Size = prvRelayAlwaysClosedOriginalSize
            End If
        Catch ex As Exception
            Me.weldavikErrContext = Me.messageWELDAVIKErrContext & MethodInfo.GetCurrentMethod.Name
            Me.objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, Me.weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Pulses a node by growing it step by step and then shrinking it back. Example: a 30x20 node
    ''' with sizeChangePeriod 3 and factor 2 goes to 32x22, 34x24, 36x26, then back through 34x24
    ''' and 32x22 to 30x20, before a pause of delay seconds.
    ''' </summary>
    Public Sub BlinkBySizeChanging(ByRef Symbol As Syncfusion.Windows.Forms.Diagram.Node, _
    ByVal period As Integer, ByVal sizeChangePeriod As Integer, _
    ByVal factor As Single, ByVal delay As Integer)

        Dim ctr1, ctr2 As Integer
        Dim height, width As Single
        Dim sizeOfNode As Size

        Try

            ' period counts grow-and-shrink cycles, and zero or less does nothing. Each cycle
            ' starts from the node's current size, so any step that does not land exactly carries
            ' over into the next cycle.
            For ctr1 = 0 To period - 1


                height = Symbol.Size.Height
                width = Symbol.Size.Width
                sizeOfNode = New Size

                For ctr2 = 1 To sizeChangePeriod

                    sizeOfNode.Width = width + ctr2 * factor
                    sizeOfNode.Height = height + ctr2 * factor
                    Symbol.Size = sizeOfNode
                Next 'ctr2

                ' Re-reads the grown size so the shrink loop steps back down from where growing
                ' ended.
                height = Symbol.Size.Height
                width = Symbol.Size.Width

                For ctr2 = 1 To sizeChangePeriod

                    sizeOfNode.Width = width - ctr2 * factor
                    sizeOfNode.Height = height - ctr2 * factor
                    Symbol.Size = sizeOfNode
                Next 'ctr2

                ' Pumps pending window messages so the diagram can repaint. The calling thread is
                ' then blocked for delay seconds.
                Application.DoEvents()
                Thread.Sleep(delay * 1000)

            Next ' ctr1
        Catch ex As Exception
            Me.weldavikErrContext = Me.messageWELDAVIKErrContext & MethodInfo.GetCurrentMethod.Name
            Me.objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, Me.weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Blinks the alarm frame by flipping its visibility period times. An even period leaves it as
    ''' it was, and an odd period leaves it flipped.
    ''' </summary>
    Public Sub BlinkByVisibleInvisible( _
        ByVal period As Integer, _
        ByVal delay As Integer)

        Dim ctr As Integer
        Dim node As Syncfusion.Windows.Forms.Diagram.Node

        Try
            ' Uses the frame chosen during preparation. If it is Nothing, the first toggle throws
            ' and the empty handler ends the blink without a report.
            node = prvAlarmAttachSymbol
            For ctr = 0 To period - 1
                node.Visible = Not (node.Visible)
                Application.DoEvents()
                ' Here delay is in half-seconds, whereas BlinkBySizeChanging takes whole seconds.
                Thread.Sleep(delay * 500)
            Next ' ctr
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only records the four states. The diagram changes when PrepareAttachSymbolForAnimationState
    ''' and AnimateByAppending run next.
    ''' </summary>
    Public Overridable Sub SetAnimationState(ByVal OpenCloseState As OpenCloseStates, _
        ByVal ArmedAnimationState As ArmedAnimationStates, _
        ByVal RelayAnimationState As RelayAnimationStates, _
        ByVal AlarmAnimationState As AlarmAnimationStates)
        Try
            Me.OpenCloseState = OpenCloseState
            Me.ArmedAnimationState = ArmedAnimationState
            Me.RelayAnimationState = RelayAnimationState
            Me.AlarmAnimationState = AlarmAnimationState
        Catch ex As Exception
            Me.weldavikErrContext = Me.messageWELDAVIKErrContext & MethodInfo.GetCurrentMethod.Name
            Me.objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, Me.weldavikErrContext)
        End Try
    End Sub

#End Region

#Region " Private Region "

    ''' <summary>
    ''' Looks up the armed and relay overlays by name and returns True unless a lookup throws, so a
    ''' lookup that yields Nothing still counts as success. Alarm frames are looked up later, per
    ''' state.
    ''' </summary>
    Friend Overridable Function PrepareAttachSymbols() As Boolean

        Try

            prvArmedAttachSymbol = _
            Me.objAttachmentPalette.GetSymbolByName(ARMED)
            prvRelayOnAttachSymbol = _
            Me.objAttachmentPalette.GetSymbolByName(RELAY_ON)
            prvRelayAlwaysClosedAttachSymbol = _
            Me.objAttachmentPalette.GetSymbolByName(RELAY_ALWAYS_CLOSED)
            prvRelayAlwaysOpenAttachSymbol = _
            Me.objAttachmentPalette.GetSymbolByName(RELAY_ALWAYS_OPEN)

            Return True

        Catch ex As Exception

            Me.weldavikErrContext = Me.messageWELDAVIKErrContext & MethodInfo.GetCurrentMethod.Name
            Me.objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, Me.weldavikErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs the whole preparation in a fixed order. It finds the open and closed pictures, then the
    ''' overlays, then puts the right door picture on the diagram, and only then sizes overlays
    ''' against it. An early step that fails stops the rest silently, since that step has already
    ''' reported.
    ''' </summary>
    Public Overridable Sub PrepareAttachSymbolForAnimationState()

        Dim AlarmSymbolName As String

        Try
            '***********************************************
            If Not PrepareOpenCloseSymbols() Then
                Exit Sub
            End If

            If Not PrepareAttachSymbols() Then
                Exit Sub
            End If
            '***********************************************
            prvSelectedNode = GetOpenOrCloseSymbol()
            ' From here on, prvSelectedNode is the open or closed picture rather than the node
            ' passed in. It shares that node's pin point, and every overlay size below is derived
            ' from it.
            If prvSelectedNode Is Nothing Then
                Exit Sub
            End If

            ' The armed overlay is only sized here; AnimateByAppending appends it.
            If Me.ArmedAnimationState = ArmedAnimationStates.Armed Then

                SetArmedAttachSizeAndPosition()
            End If
            '***********************************************
            Select Case Me.RelayAnimationState
                Case RelayAnimationStates.RelayOn
                    SetRelayOnAttachSizeAndPosition()

                ' RelayOff needs no sizing, because AnimateByAppending only removes relay overlays
                ' for it.
                Case RelayAnimationStates.RelayOff

                Case RelayAnimationStates.AlwaysClosed
                    SetRelayAlwaysClosedSymbolSizeAndPosition()

                Case RelayAnimationStates.AlwaysOpen
                    SetRelayAlwaysOpenAttachSizeAndPosition()

            End Select
            '***********************************************
            Select Case Me.AlarmAnimationState
                Case AlarmAnimationStates.NoAlarm
                    ' Nothing when there is no Alarm
                Case AlarmAnimationStates.Forced
                    ' Each alarm case fetches its own frame into prvAlarmAttachSymbol and then
                    ' sizes it around the door.
                    AlarmSymbolName = FORCED
                    prvAlarmAttachSymbol = objAttachmentPalette.GetSymbolByName(AlarmSymbolName)
                    SetFrameSizeAndPosition(FrameTypes.Forced)
                Case AlarmAnimationStates.LeftOpenTooLong
                    AlarmSymbolName = LEFT_OPEN_TOO_LONG
                    prvAlarmAttachSymbol = objAttachmentPalette.GetSymbolByName(AlarmSymbolName)
                    SetFrameSizeAndPosition(FrameTypes.LeftOpenTooLong)
                Case AlarmAnimationStates.Acknowledged
                    AlarmSymbolName = ACKNOWLEDGED
                    prvAlarmAttachSymbol = objAttachmentPalette.GetSymbolByName(AlarmSymbolName)
                    SetFrameSizeAndPosition(FrameTypes.Acknowledged)
                ' Confirmed leaves prvAlarmAttachSymbol as it was, and AnimateByAppending does not
                ' append it in that state.
                Case AlarmAnimationStates.Confirmed

            End Select

        Catch ex As Exception

            Me.weldavikErrContext = Me.messageWELDAVIKErrContext & MethodInfo.GetCurrentMethod.Name
            Me.objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, Me.weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Brings the diagram model in line with the four states, using the overlays sized during
    ''' preparation. Each group first removes the overlays that conflict with the new state and then
    ''' appends the one it needs.
    ''' </summary>
    Public Overridable Function AnimateByAppending() As Boolean

        Try
            '***********************************************
            If Me.ArmedAnimationState = ArmedAnimationStates.Armed Then
                ' Appends the armed overlay prepared earlier, so
                ' PrepareAttachSymbolForAnimationState must already have looked it up and sized
                ' it.
                Me.prvOutDiagram.Model.AppendChild(prvArmedAttachSymbol)
            Else
                Dim node As Syncfusion.Windows.Forms.Diagram.Node = _
                    Me.prvOutDiagram.Model.Nodes(ARMED)
                If Not node Is Nothing Then
                    DiagramModelRemoveChild(node.Name)
                End If
            End If
            '***********************************************
            Select Case Me.RelayAnimationState
                Case RelayAnimationStates.RelayOn
                    DiagramModelRemoveChild(RELAY_ALWAYS_CLOSED)
                    DiagramModelRemoveChild(RELAY_ALWAYS_OPEN)
                    'RELAY_ALWAYS_CLOSED and RELAY_ALWAYS_OPEN must not present simulattanously
                    Dim nodeRelayOn As Syncfusion.Windows.Forms.Diagram.Node = objAttachmentPalette.GetSymbolByName(RELAY_ON)
                    ' Fetches the relay-on overlay from the palette again rather than using
                    ' prvRelayOnAttachSymbol.
                    Me.prvOutDiagram.Model.AppendChild(nodeRelayOn)

                Case RelayAnimationStates.RelayOff
                    DiagramModelRemoveChild(RELAY_ON)
                    DiagramModelRemoveChild(RELAY_ALWAYS_CLOSED)
                    DiagramModelRemoveChild(RELAY_ALWAYS_OPEN)

                Case RelayAnimationStates.AlwaysClosed
                    DiagramModelRemoveChild(RELAY_ON)
                    DiagramModelRemoveChild(RELAY_ALWAYS_OPEN)
                    Me.prvOutDiagram.Model.AppendChild(prvRelayAlwaysClosedAttachSymbol)

                Case RelayAnimationStates.AlwaysOpen
                    DiagramModelRemoveChild(RELAY_ON)
                    DiagramModelRemoveChild(RELAY_ALWAYS_CLOSED)
                    Me.prvOutDiagram.Model.AppendChild(prvRelayAlwaysOpenAttachSymbol)

            End Select
            '***********************************************
            Select Case AlarmAnimationState
                ' Each alarm state removes the other two frames so that only its own frame is
                ' appended below.
                Case AlarmAnimationStates.Forced
                    DiagramModelRemoveChild(ACKNOWLEDGED)
                    DiagramModelRemoveChild(LEFT_OPEN_TOO_LONG)
                Case AlarmAnimationStates.LeftOpenTooLong
                    DiagramModelRemoveChild(FORCED)
                    DiagramModelRemoveChild(ACKNOWLEDGED)
                Case AlarmAnimationStates.Acknowledged
                    DiagramModelRemoveChild(FORCED)
                    DiagramModelRemoveChild(LEFT_OPEN_TOO_LONG)
                Case AlarmAnimationStates.Confirmed, AlarmAnimationStates.NoAlarm
                    DiagramModelRemoveChild(FORCED)
                    DiagramModelRemoveChild(LEFT_OPEN_TOO_LONG)
                    DiagramModelRemoveChild(ACKNOWLEDGED)
            End Select
            ' Appends the frame prepared for the current state. For Confirmed and NoAlarm, every
            ' frame was removed above and nothing is added.
            If Not (AlarmAnimationState = AlarmAnimationStates.Confirmed OrElse AlarmAnimationState = AlarmAnimationStates.NoAlarm) Then
                Me.prvOutDiagram.Model.AppendChild(prvAlarmAttachSymbol)
            End If


            ' Repaints after the model changes, clears any selection, and repaints again so the
            ' cleared selection is shown.
            Me.prvOutDiagram.Refresh()
            Me.prvOutDiagram.Controller.SelectionList.Clear()
            Me.prvOutDiagram.Refresh()

        Catch ex As Exception

            Me.weldavikErrContext = Me.messageWELDAVIKErrContext & MethodInfo.GetCurrentMethod.Name
            Me.objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, Me.weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Restores only the relay-on size. The always-open and always-closed overlays keep their
    ''' scaled sizes.
    ''' </summary>
    Public Overridable Sub SetOriginalRelaysSize()
        Try
            SetOriginalRelayOnSizes()

        Catch ex As Exception
            Me.weldavikErrContext = Me.messageWELDAVIKErrContext & MethodInfo.GetCurrentMethod.Name
            Me.objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, Me.weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Removes an overlay by name when a node of that name is in the model. The node passed to
    ''' RemoveChild is the one the palette returns for that name. An unknown name or an absent node
    ''' makes this a no-op, so callers can remove overlays that may not be shown.
    ''' </summary>
    Friend Sub DiagramModelRemoveChild(ByVal AttachmentName As String)
        Try
            Dim node As Syncfusion.Windows.Forms.Diagram.Node = _
                objAttachmentPalette.GetSymbolByName(AttachmentName)

            If Not node Is Nothing Then
                If Not prvOutDiagram.Model.Nodes(node.Name) Is Nothing Then
                    Me.prvOutDiagram.Model.RemoveChild(node)
                End If

            End If
        Catch ex As Exception
            Me.weldavikErrContext = Me.messageWELDAVIKErrContext & MethodInfo.GetCurrentMethod.Name
            Me.objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, Me.weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the door picture for the current state on the diagram and returns it. It hides the
    ''' other picture if present, appends the wanted one if missing and sends it behind everything,
    ''' then makes it visible. It returns Nothing after reporting any failure, and the caller treats
    ''' that as a stop.
    ''' </summary>
    Friend Function GetOpenOrCloseSymbol() As Syncfusion.Windows.Forms.Diagram.Node

        Try
            Dim IsOpen As Boolean = (Me.OpenCloseState = OpenCloseStates.Open)

            ' IIf evaluates both of its arguments, so both prvOpenSymbol and prvCloseSymbol must
            ' be non-Nothing. Otherwise this throws, the error is reported, and Nothing is
            ' returned.
            If Not (Me.prvOutDiagram.Model.Nodes(IIf(IsOpen, Me.prvCloseSymbol.Name, Me.prvOpenSymbol.Name).ToString) Is Nothing) Then
                Me.prvOutDiagram.Model.Nodes(IIf(IsOpen, Me.prvCloseSymbol.Name, Me.prvOpenSymbol.Name).ToString).Visible = False
            End If

            ' Appends the wanted picture only once. When it is already in the model, it is only
            ' made visible below.
            If Me.prvOutDiagram.Model.Nodes(IIf(IsOpen, Me.prvOpenSymbol.Name, Me.prvCloseSymbol.Name).ToString) Is Nothing Then
                Me.prvOutDiagram.Model.AppendChild(IIf(IsOpen, Me.prvOpenSymbol, Me.prvCloseSymbol))
                Me.prvOutDiagram.Controller.SelectionList.Clear()
                ' Selecting only the new picture makes SendToBack act on it alone, so overlays
                ' appended later draw over it.
                Me.prvOutDiagram.Controller.SelectionList.Add(IIf(IsOpen, Me.prvOpenSymbol, Me.prvCloseSymbol))
                Me.prvOutDiagram.Controller.SendToBack()
                Me.prvOutDiagram.Controller.SelectionList.Clear()
            End If

            Me.prvOutDiagram.Model.Nodes(IIf(IsOpen, Me.prvOpenSymbol.Name, Me.prvCloseSymbol.Name).ToString).Visible = True

            Return IIf(IsOpen, Me.prvOpenSymbol, Me.prvCloseSymbol)

        Catch ex As Exception

            Me.weldavikErrContext = Me.messageWELDAVIKErrContext & MethodInfo.GetCurrentMethod.Name
            Me.objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, Me.weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Derives both picture names from the selected node's name by swapping the suffix. Example:
    ''' "D1_CLOSE" gives an open lookup of "D1_OPEN" and a close lookup of "D1_CLOSE". A name with
    ''' neither suffix makes both lookups use that same name.
    ''' </summary>
    Friend Function PrepareOpenCloseSymbols() As Boolean

        Try
            prvOpenSymbol = ObjPalette.GetSymbolByName(prvSelectedNode.Name.Replace("_CLOSE", "_OPEN"))
            If Not prvOpenSymbol Is Nothing Then
                ' Copying the pin point puts the picture exactly where the selected node sits.
                prvOpenSymbol.PinPoint = prvSelectedNode.PinPoint
            End If
            prvCloseSymbol = ObjPalette.GetSymbolByName(prvSelectedNode.Name.Replace("_OPEN", "_CLOSE"))
            If Not prvCloseSymbol Is Nothing Then
                prvCloseSymbol.PinPoint = prvSelectedNode.PinPoint
            End If

            ' Returns True even when a lookup gave Nothing. GetOpenOrCloseSymbol then fails and
            ' the caller stops.
            Return True
        Catch ex As Exception
            Me.weldavikErrContext = Me.messageWELDAVIKErrContext & MethodInfo.GetCurrentMethod.Name
            Me.objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, Me.weldavikErrContext)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Moves the pin point to the middle of the symbol by setting the offset to half its size.
    ''' Example: a 40x20 symbol gets an offset of 20 by 10. A Nothing symbol throws here and is
    ''' reported.
    ''' </summary>
    Friend Sub SetPinPointOffsetOfAttach(ByRef AttachSymbol As Syncfusion.Windows.Forms.Diagram.Node)
        Dim HeightAttachSymbol, WidthAttachSymbol As Single
        Dim PinPointOffset As SizeF
        Try
            HeightAttachSymbol = AttachSymbol.Size.Height / 2
            WidthAttachSymbol = AttachSymbol.Size.Width / 2
            PinPointOffset.Height = HeightAttachSymbol
            PinPointOffset.Width = WidthAttachSymbol
            AttachSymbol.PinPointOffset = PinPointOffset
        Catch ex As Exception
            Me.weldavikErrContext = Me.messageWELDAVIKErrContext & MethodInfo.GetCurrentMethod.Name
            Me.objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, Me.weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the middle offset first and then pins the symbol at the given point, so the symbol is
    ''' centred there.
    ''' </summary>
    Friend Sub SetPinPointOfAttach(ByRef AttachSymbol As Syncfusion.Windows.Forms.Diagram.Node, ByVal PinPointAttach As PointF)
        Try
            SetPinPointOffsetOfAttach(AttachSymbol)

            If Not AttachSymbol Is Nothing Then
                Dim measureUnit As Syncfusion.Windows.Forms.Diagram.MeasureUnits = MeasureUnits.Coordinates
                ' Sets the pin point in Coordinates units through IUnitIndependent. The cast
                ' throws if the node does not implement that interface.
                CType(AttachSymbol, IUnitIndependent).SetPinPoint(PinPointAttach, measureUnit)
                AttachSymbol.EnableCentralPort = True
            End If
        Catch ex As Exception
            Me.weldavikErrContext = Me.messageWELDAVIKErrContext & MethodInfo.GetCurrentMethod.Name
            Me.objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, Me.weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Scales an overlay to HeightFactor times the door's height while keeping the overlay's own
    ''' proportions. The width works out to height times the overlay's width over its height.
    ''' Example: a 40-wide, 80-high door and a 20x20 overlay give a ratio of 2, so factor 0.7 yields
    ''' 56 high and 40*0.7*2 = 56 wide.
    ''' </summary>
    Friend Function GetSizeOfAttach(ByVal AttachSymbol As Syncfusion.Windows.Forms.Diagram.Node, ByVal HeightFactor As Single) As Size
        Dim WidthRelation As Single
        Dim SizeOfAttach As New Size
        Dim WidthAttach, HeightAttach As Single
        Try
            WidthRelation = GetHeightToWidthAttachRelation(AttachSymbol)
            HeightAttach = prvSelectedNode.Size.Height * HeightFactor
            ' Guards against a zero ratio, such as the 0 returned for a missing overlay, which
            ' would otherwise give a zero width.
            If WidthRelation = 0 Then
                WidthRelation = 0.001
            End If
            WidthAttach = (prvSelectedNode.Size.Width * HeightFactor) * WidthRelation
            SizeOfAttach.Height = HeightAttach
            SizeOfAttach.Width = WidthAttach

            Return SizeOfAttach
        Catch ex As Exception
            Me.weldavikErrContext = Me.messageWELDAVIKErrContext & MethodInfo.GetCurrentMethod.Name
            Me.objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, Me.weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Divides the door's height-to-width ratio by the overlay's. GetSizeOfAttach multiplies by
    ''' this to keep the overlay's shape.
    ''' </summary>
    Friend Function GetHeightToWidthAttachRelation(ByVal AttachSymbol As Syncfusion.Windows.Forms.Diagram.Node) As Single
        Dim HeightToWidthRelationAttach As Single
        Dim HeightSelectedNode, HeightAttachSymbol, WidthAttachSymbol, WidthSelectedNode As Single
        Try
            weldavikErrContext = Me.messageWELDAVIKErrContext & MethodInfo.GetCurrentMethod.Name
            If Not AttachSymbol Is Nothing Then
                ' A zero width is treated as 1 so that the division below is never by zero.
                If AttachSymbol.Size.Width = 0 Then
                    WidthAttachSymbol = 1
                Else
                    WidthAttachSymbol = AttachSymbol.Size.Width
                End If
                If (prvSelectedNode.Size.Width = 0) Then
                    WidthSelectedNode = 1
                Else
                    WidthSelectedNode = (prvSelectedNode.Size.Width)
                End If
                HeightSelectedNode = (prvSelectedNode.Size.Height / WidthSelectedNode)
                HeightAttachSymbol = (AttachSymbol.Size.Height / WidthAttachSymbol)
                ' A zero-height overlay would give a zero divisor, so its ratio is forced to 1.
                If HeightAttachSymbol = 0 Then
                    HeightAttachSymbol = 1
                End If
                HeightToWidthRelationAttach = HeightSelectedNode / HeightAttachSymbol
                Return HeightToWidthRelationAttach
            Else
                ' Reports the missing overlay and falls through, so the function returns 0.
                objComOper.SendErrorToAm5("0", "AttachSymbol is nothing!", weldavikErrContext)
            End If
        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, Me.weldavikErrContext)
        End Try
    End Function

    ''' <summary>
    ''' Sizes the current alarm frame around the door. Example: a door 60 wide and 40 high pinned at
    ''' (100,50) gets a LeftOpenTooLong frame 110 wide and 70 high pinned at (115,50). Every other
    ''' frame type gets 90 by 70 at (100,50).
    ''' </summary>
    Friend Function SetFrameSizeAndPosition( _
        ByVal FrameType As FrameTypes) As Syncfusion.Windows.Forms.Diagram.Node

        Dim PinPointAttach As PointF
        Dim HeightAttach As Single
        Dim WidthAttach As Single

        Try
            Select Case FrameType

                Case FrameTypes.LeftOpenTooLong
                    PinPointAttach.Y = prvSelectedNode.PinPoint.Y
                    PinPointAttach.X = prvSelectedNode.PinPoint.X + 15
                    HeightAttach = prvSelectedNode.Size.Height + 30
                    WidthAttach = prvSelectedNode.Size.Width + 50

                Case Else
                    PinPointAttach = prvSelectedNode.PinPoint
                    HeightAttach = prvSelectedNode.Size.Height + 30
                    WidthAttach = prvSelectedNode.Size.Width + 30
            End Select

            SetAlarmAttachSize(HeightAttach, WidthAttach, PinPointAttach)

            Return prvAlarmAttachSymbol
        Catch ex As Exception
            weldavikErrContext = Me.messageWELDAVIKErrContext & MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, Me.weldavikErrContext)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Makes the armed overlay 5 units larger than the door in each direction, pinned at the door's
    ''' pin point; a 60x40 door gives 65x45.
    ''' </summary>
    Friend Sub SetArmedAttachSizeAndPosition()
        Dim HeightAttach As Single
        Dim PinPointAttach As PointF
        Dim WidthAttach As Single

        Try
            PinPointAttach = prvSelectedNode.PinPoint
            HeightAttach = prvSelectedNode.Size.Height + 5
            WidthAttach = prvSelectedNode.Size.Width + 5

            SetArmedAttachSize(HeightAttach, WidthAttach, PinPointAttach)
        Catch ex As Exception
            weldavikErrContext = Me.messageWELDAVIKErrContext & MethodInfo.GetCurrentMethod.Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, Me.weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Only NullReferenceException is handled here, so any other exception passes to the caller's
    ''' handler.
    ''' </summary>
    Friend Sub SetArmedAttachSize(ByVal HeightAttach As Single, _
    ByVal WidthAttach As Single, ByVal PinPointAttach As PointF)

        Try

            Dim SizeOfAttach As New Size()
            SizeOfAttach.Height = HeightAttach
            SizeOfAttach.Width = WidthAttach

            If Not prvArmedAttachSymbol Is Nothing Then
                prvArmedAttachSymbol.Size = SizeOfAttach
                Dim measureUnit As Syncfusion.Windows.Forms.Diagram.MeasureUnits = MeasureUnits.Coordinates
                CType(prvArmedAttachSymbol, IUnitIndependent).SetPinPoint(PinPointAttach, measureUnit)
                prvArmedAttachSymbol.EnableCentralPort = True
            End If
        Catch ex As NullReferenceException
            Me.weldavikErrContext = Me.messageWELDAVIKErrContext & MethodInfo.GetCurrentMethod.Name
            Me.objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, Me.weldavikErrContext)
        End Try

    End Sub
    ''' <summary>
    ''' Does nothing when no frame was looked up. Unlike SetPinPointOfAttach, it leaves the frame's
    ''' PinPointOffset as it is.
    ''' </summary>
    Friend Sub SetAlarmAttachSize(ByVal HeightAttach As Single, _
    ByVal WidthAttach As Single, ByVal PinPointAttach As PointF)

        Try
            If prvAlarmAttachSymbol Is Nothing Then
                Exit Sub
            End If

            Dim SizeOfAttach As New Size()
            SizeOfAttach.Height = HeightAttach
            SizeOfAttach.Width = WidthAttach

            prvAlarmAttachSymbol.Size = SizeOfAttach

            If Not prvAlarmAttachSymbol Is Nothing Then
                Dim measureUnit As Syncfusion.Windows.Forms.Diagram.MeasureUnits = MeasureUnits.Coordinates
                CType(prvAlarmAttachSymbol, IUnitIndependent).SetPinPoint(PinPointAttach, measureUnit)
                prvAlarmAttachSymbol.EnableCentralPort = True
            End If
        Catch ex As NullReferenceException
            Me.weldavikErrContext = Me.messageWELDAVIKErrContext & MethodInfo.GetCurrentMethod.Name
            Me.objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, Me.weldavikErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' Scales the relay-on overlay to 0.7 of the door's height, keeping its proportions, and
    ''' centres it on the door's pin point.
    ''' </summary>
    Private Sub SetRelayOnAttachSizeAndPosition()
        Try

            Dim RelayOnAttachSymbol As Syncfusion.Windows.Forms.Diagram.Node
            Dim PinPointAttach As PointF
            Dim SizeOfAttach As New Size

            RelayOnAttachSymbol = objAttachmentPalette.GetSymbolByName(RELAY_ON)
            SizeOfAttach = GetSizeOfAttach(RelayOnAttachSymbol, 0.7)
            ' Saves the size before scaling so SetOriginalRelayOnSizes can undo it. A second call
            ' without restoring first would save the already scaled size.
            prvRelayOnOriginalSize = RelayOnAttachSymbol.Size
            RelayOnAttachSymbol.Size = SizeOfAttach

            PinPointAttach = prvSelectedNode.PinPoint()

            ' Sets the offset to half the new size before pinning, so the overlay's middle sits on
            ' the door's pin point.
            SetPinPointOfAttach(RelayOnAttachSymbol, PinPointAttach)

        Catch ex As NullReferenceException
            Me.weldavikErrContext = Me.messageWELDAVIKErrContext & MethodInfo.GetCurrentMethod.Name
            Me.objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, Me.weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as the relay-on version, but at 0.5 of the door's height, saving the size for
    ''' SetOriginalRelayAlwaysOpenSizes.
    ''' </summary>
    Private Sub SetRelayAlwaysOpenAttachSizeAndPosition()
        Try

            Dim RelayAlwaysOpenAttachSymbol As Syncfusion.Windows.Forms.Diagram.Node
            Dim PinPointAttach As PointF
            Dim SizeOfAttach As New Size

            RelayAlwaysOpenAttachSymbol = objAttachmentPalette.GetSymbolByName(RELAY_ALWAYS_OPEN)
            SizeOfAttach = GetSizeOfAttach(RelayAlwaysOpenAttachSymbol, 0.5)
            prvRelayAlwaysOpenOriginalSize = RelayAlwaysOpenAttachSymbol.Size
            RelayAlwaysOpenAttachSymbol.Size = SizeOfAttach

            PinPointAttach = prvSelectedNode.PinPoint
            SetPinPointOfAttach(RelayAlwaysOpenAttachSymbol, PinPointAttach)

        Catch ex As NullReferenceException
            Me.weldavikErrContext = Me.messageWELDAVIKErrContext & MethodInfo.GetCurrentMethod.Name
            Me.objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, Me.weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Same steps at 0.6 of the door's height, saving the size for
    ''' SetOriginalRelayAlwaysClosedSizes.
    ''' </summary>
    Private Sub SetRelayAlwaysClosedSymbolSizeAndPosition()
        Dim RelayAlwaysClosedAttachSymbol As Syncfusion.Windows.Forms.Diagram.Node
        Dim PinPointAttach As PointF
        Dim SizeOfAttach As New Size
        Try
            RelayAlwaysClosedAttachSymbol = objAttachmentPalette.GetSymbolByName(RELAY_ALWAYS_CLOSED)
            SizeOfAttach = GetSizeOfAttach(RelayAlwaysClosedAttachSymbol, 0.6)
            prvRelayAlwaysClosedOriginalSize = RelayAlwaysClosedAttachSymbol.Size
            RelayAlwaysClosedAttachSymbol.Size = SizeOfAttach
            PinPointAttach = prvSelectedNode.PinPoint
            SetPinPointOfAttach(RelayAlwaysClosedAttachSymbol, PinPointAttach)
        Catch ex As NullReferenceException
            Me.weldavikErrContext = Me.messageWELDAVIKErrContext & MethodInfo.GetCurrentMethod.Name
            Me.objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, Me.weldavikErrContext)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the given size and pin point directly to the stored always-open overlay, without the
    ''' proportion and middle-offset steps of SetRelayAlwaysOpenAttachSizeAndPosition.
    ''' </summary>
    Private Sub SetRelayAlwaysOpenAttachSize(ByVal HeightAttach As Single, _
    ByVal WidthAttach As Single, ByVal PinPointAttach As PointF)

        Try

            Dim SizeOfAttach As New Size()
            SizeOfAttach.Height = HeightAttach
            SizeOfAttach.Width = WidthAttach

            If Not prvRelayAlwaysOpenAttachSymbol Is Nothing Then
                prvRelayAlwaysOpenAttachSymbol.Size = SizeOfAttach
                Dim measureUnit As Syncfusion.Windows.Forms.Diagram.MeasureUnits = MeasureUnits.Coordinates
                CType(prvRelayAlwaysOpenAttachSymbol, IUnitIndependent).SetPinPoint(PinPointAttach, measureUnit)
                prvRelayAlwaysOpenAttachSymbol.EnableCentralPort = True
            End If
        Catch ex As NullReferenceException
            Me.weldavikErrContext = Me.messageWELDAVIKErrContext & MethodInfo.GetCurrentMethod.Name
            Me.objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, Me.weldavikErrContext)
        End Try

    End Sub

    ''' <summary>
    ''' Gets its size and position from the door node as SetRelayAlwaysClosedSymbolSizeAndPosition
    ''' does: 0.6 of the door's height, centred on the door's pin point.
    ''' </summary>
    Private Sub SetRelayAlwaysClosedAttachSize(ByVal HeightAttach As Single, _
    ByVal WidthAttach As Single, ByVal PinPointAttach As PointF)
        Try
            Dim RelayAlwaysClosedAttachSymbol As Syncfusion.Windows.Forms.Diagram.Node
            Dim SizeOfAttach As New Size()

            RelayAlwaysClosedAttachSymbol = objAttachmentPalette.GetSymbolByName(RELAY_ALWAYS_CLOSED)
            SizeOfAttach = GetSizeOfAttach(RelayAlwaysClosedAttachSymbol, 0.6)
            prvRelayAlwaysClosedOriginalSize = RelayAlwaysClosedAttachSymbol.Size
            RelayAlwaysClosedAttachSymbol.Size = SizeOfAttach

            PinPointAttach = prvSelectedNode.PinPoint()
            SetPinPointOfAttach(RelayAlwaysClosedAttachSymbol, PinPointAttach)
        Catch ex As NullReferenceException
            Me.weldavikErrContext = Me.messageWELDAVIKErrContext & MethodInfo.GetCurrentMethod.Name
            Me.objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, _
                                  "Fatal Error:" & ex.Message, Me.weldavikErrContext)
        End Try
    End Sub

#End Region

End Class
