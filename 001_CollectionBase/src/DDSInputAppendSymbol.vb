' Extends the output append-symbol with three alarm frames (Forced, LeftOpenTooLong, Acknowledged)
' and an Armed attachment drawn around the selected diagram node. SetAnimationState first stores
' the armed and alarm states in fields that later visibility steps read.
' PrepareAttachSymboslForAnimation then runs the base preparation and clones, sizes, rotates,
' names and appends each frame, leaving only the one for the current alarm state visible.
' AnimateByAppending adds or removes the Armed attachment when the armed state changes and, when
' the alarm state changes, hides the other frames and shows the matching one. Two endless loops
' blink or pulse the Forced frame, sending each change to the diagram control's thread, and most
' methods report failures through objComOper.SendErrorToAm5 instead of throwing.
Imports Syncfusion.Windows.Forms.Diagram, System.Reflection
Imports DDSAttachments


Public Class DDSInputAppendSymbol
   Inherits DDSOutputAppendSymbol
   ''' <summary>
   ''' Armed attachment fetched and sized by SetArmedAttachSize; AnimateByAppending appends it when
   ''' the state becomes Armed, so SetArmedAttachSize has to run before that for the field to hold a
   ''' node.
   ''' </summary>
   Friend frnArmedAdaptedAttach As Node
   ''' <summary>
   ''' These three frames are filled through ByRef arguments by SetAlarmAttachesSizeAndPosition,
   ''' which resets all of them to Nothing before rebuilding them.
   ''' </summary>
   Friend frnForcedAdaptedAttach As Node
   Friend frnLeftOpenTooLongAdaptedAttach As Node
   Friend frnAckAdaptedAttach As Node
   Public Shared atCol As NodeCollection
   ''' <summary>
   ''' Both state fields are written by SetAnimationState; UnvisibleAlarmAttachmentsForAnimation and
   ''' SetAttachSymbolsToVisible read the alarm field, not the method parameters that share its
   ''' name.
   ''' </summary>
   Public ArmedAnimationState As ArmedAnimationStates
   Public AlarmAnimationState As AlarmAnimationStates


   ''' <summary>
   ''' Runs the base constructor with every argument unchanged, then prepares the error-context
   ''' prefix and the error reporter used by the handlers in this class.
   ''' </summary>
   Public Sub New(ByRef outObjDiagram As DDSDiagram, ByVal SelectedNode As Node, ByVal OpenCloseState As OpenCloseStates, ByVal ArmedAnimationState As ArmedAnimationStates, ByVal RelayAnimationState As RelayAnimationStates, ByVal AlarmAnimationState As AlarmAnimationStates, ByVal CommunicationAnimationState As CommunicationAnimationStates, ByVal objAttachments As DDSAttachments, ByVal PaletteName As String)
      MyBase.New(outObjDiagram, SelectedNode, OpenCloseState, ArmedAnimationState, RelayAnimationState, AlarmAnimationState, CommunicationAnimationState, objAttachments, PaletteName)
   Try
      ' Prefix is the assembly name, version and this instance's ToString text; each handler
      ' appends its own method name to it.
      messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & ToString() & "_"
      objComOper = frmMain.objComOper
   Catch ex As Exception
      ' A failure can happen before the prefix or reporter are set, so a missing prefix becomes
      ' empty text and, with no reporter, the error is not sent.
      ddsErrContext = If(messageDDSErrContext IsNot Nothing, messageDDSErrContext, "") & MethodBase.GetCurrentMethod.Name
      If objComOper IsNot Nothing Then objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
   End Try
   End Sub

#Region "Blink Armed, Test blink relay symbols "
   ''' <summary>
   ''' Blinks the Forced frame of the node whose Tag is given: the key is the Forced attachment name
   ''' followed by the Tag, so Tag 17 gives that name plus "17". The loop has no exit condition and
   ''' ends only when an exception is raised and reported.
   ''' </summary>
   Public Overrides Sub AnimateByVisibleUnvisible(ByVal Tag As Long)
   Dim AKey As String

      Try
         AKey = objAttachments.ConvertAttachSymbolTypeToAttachName(AttachSymbolTypes.Forced) & Tag.ToString
         Dim forcedNode As Node = objDiagram.Model.Nodes(AKey)
         Do
            ' Each cycle toggles, handles pending window messages of the calling thread, waits two
            ' seconds and toggles again; the second toggle of one cycle is followed at once by the
            ' first toggle of the next.
            Call VisibleUnvisibleSymbol(forcedNode)
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(2000)
            Call VisibleUnvisibleSymbol(forcedNode)
         Loop
      Catch ex As Exception
         ddsErrContext = messageDDSErrContext & MethodBase.GetCurrentMethod.Name
         objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
      Finally
      End Try
   End Sub

   ''' <summary>
   ''' Same signature as VisibleUnvisibleSymbol so the method can hand itself to the diagram
   ''' control's thread.
   ''' </summary>
   Private Delegate Sub VisibleUnvisibleSymbolDelegate(ByRef Symbol As Node)
   Private Sub VisibleUnvisibleSymbol(ByRef Symbol As Node)
   Dim Ax As IAsyncResult = Nothing
   Dim dlg As VisibleUnvisibleSymbolDelegate
   Dim args As Object()

      Try
         ' Off the control's thread the method posts itself with BeginInvoke and returns without
         ' waiting; the posted call then runs on the control's thread, where InvokeRequired is
         ' False and the toggle happens.
         If objDiagram.Diagram.InvokeRequired Then
            dlg = AddressOf VisibleUnvisibleSymbol
            args = New Object() {Symbol}
            Ax = objDiagram.Diagram.BeginInvoke(dlg, args)
         Else
            ' Flips the current value, so two calls bring the frame back to its starting
            ' visibility.
            Symbol.Visible = Not Symbol.Visible
            If Ax IsNot Nothing Then
               objDiagram.Diagram.EndInvoke(Ax)
            End If
         End If
      Catch ex As Exception
         ddsErrContext = messageDDSErrContext & MethodBase.GetCurrentMethod.Name
         objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
      End Try
   End Sub
   ''' <summary>
   ''' Pulses the Forced frame of the node with the given Tag: grow, shrink back, wait one second,
   ''' repeated with no exit condition, so it ends only through a reported exception.
   ''' </summary>
   Public Overrides Sub AnimateBySizeChanging(ByVal Tag As Long)
   Dim relayStateLoop As New Object
   Dim startValue As Integer = 4
   Dim endValue As Integer = 1
   Dim i As Integer
   Dim interval As Single = 20.0F
   Dim AKey As String
   Dim key As New Object
   Dim standBySymbol As Node, currentHeight As Single, currentWidth As Single
   Dim newSize As Size
   Dim sleepInterval As Integer = 1

      Try
         AKey = objAttachments.ConvertAttachSymbolTypeToAttachName(AttachSymbolTypes.Forced) & Tag.ToString
         standBySymbol = objDiagram.Model.Nodes(AKey)
         Do
            currentHeight = standBySymbol.Size.Height : currentWidth = standBySymbol.Size.Width
            newSize = New Size
            ' endValue is 1, so each loop runs once: a 40 by 30 frame grows by interval 20 on both
            ' sides to 60 by 50, and the second loop brings it back to 40 by 30.
            For i = 1 To endValue
               newSize.Width = currentWidth + i * interval : newSize.Height = currentHeight + i * interval
               Call ChangeSymbolSize(standBySymbol, newSize)
            Next i

            ' The size is read again after the grow; because ChangeSymbolSize uses synchronous
            ' Invoke, the grow is already applied when this read happens.
            currentHeight = standBySymbol.Size.Height : currentWidth = standBySymbol.Size.Width
            For i = 1 To endValue
               newSize.Width = currentWidth - i * interval : newSize.Height = currentHeight - i * interval
               Call ChangeSymbolSize(standBySymbol, newSize)
            Next i
            System.Windows.Forms.Application.DoEvents()
            ' sleepInterval counts seconds, so this waits 1000 ms per cycle.
            System.Threading.Thread.Sleep(sleepInterval * 1000)
         Loop
      Catch ex As Exception
         ddsErrContext = messageDDSErrContext & MethodBase.GetCurrentMethod.Name
         objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
      Finally
      End Try
   End Sub

   ''' <summary>
   ''' Same signature as ChangeSymbolSize so the method can pass itself to the diagram control's
   ''' thread.
   ''' </summary>
   Private Delegate Sub ChangeSymbolSizeDelegate(ByRef Symbol As Node, ByVal NewSize As Size)
   Private Sub ChangeSymbolSize(ByRef Symbol As Node, ByVal NewSize As Size)
   Dim Ax As IAsyncResult = Nothing
   Dim dlg As ChangeSymbolSizeDelegate
   Dim args As Object()

      Try
         ' Uses synchronous Invoke, unlike VisibleUnvisibleSymbol, so the caller blocks until the
         ' new size is set on the control's thread.
         If objDiagram.Diagram.InvokeRequired Then
            dlg = AddressOf ChangeSymbolSize
            args = New Object() {Symbol, NewSize}
            objDiagram.Diagram.Invoke(dlg, args)
         Else
            Symbol.Size = NewSize
         End If
      Catch ex As Exception
         ddsErrContext = messageDDSErrContext & MethodBase.GetCurrentMethod.Name
         objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
      End Try
   End Sub
#End Region

   'This routine sets size and positioning of the alarm frame attachments'
   Friend Overridable Sub SetAlarmAttachesSizeAndPosition(ByVal ArmedAnimationState As ArmedAnimationStates, ByVal RelayAnimationState As RelayAnimationStates, ByVal AlarmAnimationState As AlarmAnimationStates)
   Try
      ' Clearing first means a frame that fails to build ends up as Nothing instead of keeping the
      ' node from an earlier call.
      frnForcedAdaptedAttach = Nothing : frnLeftOpenTooLongAdaptedAttach = Nothing : frnAckAdaptedAttach = Nothing
      ' All three frames are rebuilt and appended on every call; only the one whose name matches
      ' the alarm state starts visible, and in the Normal state none does.
      SetBorderSizePositionUnvisibleAndAppend("Forced", frnForcedAdaptedAttach, AlarmAnimationState = AlarmAnimationStates.Forced)
      SetBorderSizePositionUnvisibleAndAppend("LeftOpenTooLong", frnLeftOpenTooLongAdaptedAttach, AlarmAnimationState = AlarmAnimationStates.LeftOpenTooLong)
      SetBorderSizePositionUnvisibleAndAppend("Acknowledged", frnAckAdaptedAttach, AlarmAnimationState = AlarmAnimationStates.Acknowledged)

   Catch ex As Exception
      ddsErrContext = messageDDSErrContext & MethodBase.GetCurrentMethod.Name
      objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
   Finally
   End Try
   End Sub

   'This routine Unvisible all the attachments that does not participate in animation process '
   Friend Overridable Sub UnvisibleAlarmAttachmentsForAnimation()
   Dim animationState As AlarmAnimationStates
      Try
         'Get the value of animation type and do for each animation'
         'type the related attachments are set as invisible'
         animationState = AlarmAnimationState
         ' Uses the field set by SetAnimationState. For Forced, LeftOpenTooLong or Acknowledged
         ' the two other frames are hidden; Normal hides all three; any other value hides nothing.
         Select Case animationState
         Case AlarmAnimationStates.Forced : ControlAttachSymbolVisibility(AttachSymbolTypes.LeftOpenTooLong, False) : ControlAttachSymbolVisibility(AttachSymbolTypes.Acknowledged, False)
         Case AlarmAnimationStates.LeftOpenTooLong : ControlAttachSymbolVisibility(AttachSymbolTypes.Forced, False) : ControlAttachSymbolVisibility(AttachSymbolTypes.Acknowledged, False)
         Case AlarmAnimationStates.Acknowledged : ControlAttachSymbolVisibility(AttachSymbolTypes.Forced, False) : ControlAttachSymbolVisibility(AttachSymbolTypes.LeftOpenTooLong, False)
         Case AlarmAnimationStates.Normal : ControlAttachSymbolVisibility(AttachSymbolTypes.Acknowledged, False) : ControlAttachSymbolVisibility(AttachSymbolTypes.Forced, False) : ControlAttachSymbolVisibility(AttachSymbolTypes.LeftOpenTooLong, False)
         End Select
      Catch ex As Exception
         ddsErrContext = messageDDSErrContext & MethodBase.GetCurrentMethod.Name
         objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
      End Try
   End Sub

   ''' <summary>
   ''' Runs the base appending first, then applies this class's armed and alarm changes, and finally
   ''' clears the selection and refreshes, which happens even when no state changed.
   ''' </summary>
   Public Overrides Function AnimateByAppending(ByVal OpenCloseState As OpenCloseStates, ByVal PreviousOpenCloseState As OpenCloseStates, _
                                                ByVal ArmedAnimationState As ArmedAnimationStates, ByVal PreviousArmedAnimationState As ArmedAnimationStates, _
                                                ByVal RelayAnimationState As RelayAnimationStates, ByVal PreviousRelayAnimationState As RelayAnimationStates, _
                                                ByVal AlarmAnimationState As AlarmAnimationStates, ByVal PreviousAlarmAnimationState As AlarmAnimationStates, _
                                                ByVal CommunicationAnimationState As CommunicationAnimationStates, ByVal PreviousCommunicationAnimationState As CommunicationAnimationStates, ByVal AutoSelectLastAlarm As Boolean) As Boolean
   Dim attSymbol As Node
   Dim animationState As AlarmAnimationStates
      Try
         MyBase.AnimateByAppending(OpenCloseState, PreviousOpenCloseState, ArmedAnimationState, PreviousArmedAnimationState, _
                            RelayAnimationState, PreviousRelayAnimationState, AlarmAnimationState, PreviousAlarmAnimationState, _
                            CommunicationAnimationState, PreviousCommunicationAnimationState, AutoSelectLastAlarm)

         'This logic added on 27/9/12'
         If ArmedAnimationState <> PreviousArmedAnimationState Then
            ' Armed appends the attachment prepared by SetArmedAttachSize; any other armed state
            ' removes the node found under the literal key "Armed", which carries no Tag suffix,
            ' if such a node exists.
            If ArmedAnimationState = DDSAttachments.ArmedAnimationStates.Armed Then
               objDiagram.Model.AppendChild(frnArmedAdaptedAttach)
            Else
               attSymbol = objDiagram.Model.Nodes("Armed")
               If attSymbol IsNot Nothing Then objDiagram.Model.RemoveChild(attSymbol) 'Removing Armed"
            End If
         End If

         ' The two visibility helpers read the AlarmAnimationState field, not this parameter, so
         ' SetAnimationState must already have stored the new state for the right frame to appear.
         If (AlarmAnimationState <> PreviousAlarmAnimationState) Then
            Call UnvisibleAlarmAttachmentsForAnimation()      'Unvisible all other animations that should not participate in the animation process'
            Call SetAttachSymbolsToVisible()                  'Set the related attachment for the relay animation visible'
            animationState = AlarmAnimationState

            ' Only records in the log which alarm animation started; Normal writes nothing.
            Select Case animationState
            Case AlarmAnimationStates.Normal
            Case AlarmAnimationStates.Acknowledged : frmMain.objLogFile.WriteLineToTextFile("Acknowledge animation ...")
            Case AlarmAnimationStates.Forced : frmMain.objLogFile.WriteLineToTextFile("Forced Alarm animation ...")
            Case AlarmAnimationStates.LeftOpenTooLong : frmMain.objLogFile.WriteLineToTextFile("LeftOpenTooLong Alarm animation ...")
            End Select
         End If

         'Clear Selected nodes and refresh '
         ClearSelectedNodesAndRefresh(AutoSelectLastAlarm)

      Catch ex As Exception
         ddsErrContext = messageDDSErrContext & MethodBase.GetCurrentMethod.Name
         objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:armed or alarmed animation error" & ex.Message, ddsErrContext)
      End Try
   End Function

   ''' <summary>
   ''' Passes five states to the base, which leaves the base's two optional group states at their
   ''' defaults, and keeps the armed and alarm states in this class's fields for the later
   ''' visibility steps.
   ''' </summary>
   Friend Overrides Sub SetAnimationState(ByVal OpenCloseState As OpenCloseStates, ByVal ArmedAnimationState As ArmedAnimationStates, ByVal RelayAnimationState As RelayAnimationStates, ByVal AlarmAnimationState As AlarmAnimationStates, ByVal CommunicationAnimationState As CommunicationAnimationStates, Optional ByVal GalaxyGroupArmAnimationState As GalaxyGroupArmAnimationStates = GalaxyGroupArmAnimationStates.NotRelavent, Optional ByVal GalaxyGroupAlarmAnimationState As GalaxyGroupAlarmAnimationStates = GalaxyGroupAlarmAnimationStates.NotRelavent)
   Try
      'Call base\original class routine'
      Call MyBase.SetAnimationState(OpenCloseState, ArmedAnimationState, RelayAnimationState, AlarmAnimationState, CommunicationAnimationState)
      Me.ArmedAnimationState = ArmedAnimationState : Me.AlarmAnimationState = AlarmAnimationState
   Catch ex As Exception
      ddsErrContext = messageDDSErrContext & MethodBase.GetCurrentMethod.Name
      objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
   End Try
   End Sub

   'This routine set size, pinpoint, and show\unshow the attachments which should be animated'
   Friend Overrides Sub PrepareAttachSymboslForAnimation(ByVal OpenCloseState As OpenCloseStates, ByVal ArmedAnimationState As ArmedAnimationStates, ByVal RelayAnimationState As RelayAnimationStates, ByVal AlarmAnimationState As AlarmAnimationStates, ByVal CommunicationAnimationState As CommunicationAnimationStates)
   Try
      ' Base preparation runs first, then the three alarm frames are rebuilt around the selected
      ' node.
      Call MyBase.PrepareAttachSymboslForAnimation(OpenCloseState, ArmedAnimationState, RelayAnimationState, AlarmAnimationState, CommunicationAnimationState)
      Call SetAlarmAttachesSizeAndPosition(ArmedAnimationState, RelayAnimationState, AlarmAnimationState)
   Catch ex As Exception
      ddsErrContext = messageDDSErrContext & MethodBase.GetCurrentMethod.Name
      objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
   End Try
   End Sub

   'This routine visible the alarm/armed attachments which related to SELECTED NODE.'
   '- The SELECTED NODE is in visible\unvisible opertion before appending in DDSDiagram__MyDiagram_Append.'
   '-  It does not visible itself. '
   Friend Sub SetAttachSymbolsToVisible()
   Dim ackAttSymbolName As String, armedAttSymbolName As String, leftTooLongOpenAttSymbolName As String

      Try
         ' Keys are each type's attachment name followed by the selected node's Tag, the same
         ' suffix HandleVisibilityAndAppendBorderAttach adds when appending; armedAttSymbolName
         ' holds the Forced name.
         armedAttSymbolName = objAttachments.ConvertAttachSymbolTypeToAttachName(AttachSymbolTypes.Forced) & frnSelectedNode.Tag.ToString
         leftTooLongOpenAttSymbolName = objAttachments.ConvertAttachSymbolTypeToAttachName(AttachSymbolTypes.LeftOpenTooLong) & frnSelectedNode.Tag.ToString
         ackAttSymbolName = objAttachments.ConvertAttachSymbolTypeToAttachName(AttachSymbolTypes.Acknowledged) & frnSelectedNode.Tag.ToString
         ' Shows only the frame for the stored alarm state, and Normal shows none; a failed lookup
         ' is caught and reported with a message naming the three symbols.
         Select Case AlarmAnimationState
         Case AlarmAnimationStates.Forced : objDiagram.Model.Nodes(armedAttSymbolName).Visible = True
         Case AlarmAnimationStates.LeftOpenTooLong : objDiagram.Model.Nodes(leftTooLongOpenAttSymbolName).Visible = True
         Case AlarmAnimationStates.Acknowledged : objDiagram.Model.Nodes(ackAttSymbolName).Visible = True
         End Select
      Catch ex As Exception
         ddsErrContext = messageDDSErrContext & MethodBase.GetCurrentMethod.Name
         objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:when visibling forced/LeftTooLongOpen/Ack symbol. " & ex.Message, ddsErrContext)
      End Try
   End Sub

   ''' <summary>
   ''' Builds just the Acknowledged frame, visible only when the given state is Acknowledged, and
   ''' appends it; SetBorderSizePositionUnvisibleAndAppend does the same for any frame name.
   ''' </summary>
   Friend Sub SetAcknowledgedSizeAndPositionUnvisibleAndAppend(ByVal AlarmAnimationState As AlarmAnimationStates)
   Dim acknowledgeAdaptedAttach As Node
   Dim acknowledgeAnimationVisible As Boolean

      Try
         ' The new Group is a placeholder: SetFrameSizeAndPosition replaces it through ByRef, and
         ' SetFrameAttachSize leaves Nothing when the named symbol cannot be cloned, which the
         ' check below detects.
         acknowledgeAdaptedAttach = New Group
         Call SetFrameSizeAndPosition("Acknowledged", acknowledgeAdaptedAttach)

         If acknowledgeAdaptedAttach Is Nothing Then
            ddsErrContext = messageDDSErrContext & MethodBase.GetCurrentMethod.Name
            objComOper.SendErrorToAm5("0", "acknowledgeAdaptedAttach is nothing/not found!", ddsErrContext)
            Exit Sub
         End If
         acknowledgeAnimationVisible = AlarmAnimationState = AlarmAnimationStates.Acknowledged
         Call HandleVisibilityAndAppendBorderAttach(acknowledgeAdaptedAttach, acknowledgeAnimationVisible)
      Catch ex As Exception
         ddsErrContext = messageDDSErrContext & MethodBase.GetCurrentMethod.Name
         objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
      End Try
   End Sub

   ''' <summary>
   ''' borderAdaptedAttach is ByRef so the caller's field receives the built frame, or Nothing when
   ''' no symbol could be cloned.
   ''' </summary>
   Friend Sub SetBorderSizePositionUnvisibleAndAppend(ByVal BorderAttachName As String, ByRef borderAdaptedAttach As Node, ByVal IsVisible As Boolean)

      Try
         ' Set before the work so both the not-found report and the handler below carry this
         ' method's name.
         ddsErrContext = messageDDSErrContext & MethodBase.GetCurrentMethod.Name
         ' Placeholder replaced through ByRef by SetFrameSizeAndPosition, as in
         ' SetAcknowledgedSizeAndPositionUnvisibleAndAppend.
         borderAdaptedAttach = New Group
         Call SetFrameSizeAndPosition(BorderAttachName, borderAdaptedAttach)

         If borderAdaptedAttach Is Nothing Then
            objComOper.SendErrorToAm5("0", "borderAdaptedAttach is nothing/not found!", ddsErrContext) : Exit Sub
         End If

         Call HandleVisibilityAndAppendBorderAttach(borderAdaptedAttach, IsVisible)
      Catch ex As Exception
         objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
      End Try
   End Sub

   Private Sub HandleVisibilityAndAppendBorderAttach(ByRef BorderAdaptedAttach As Node, ByVal IsVisible As Boolean)

      Try
         ddsErrContext = messageDDSErrContext & MethodBase.GetCurrentMethod.Name
         ' Adding the selected node's Tag gives frames of different nodes distinct keys: a symbol
         ' named Frame on a node with Tag 17 becomes Frame17, the form SetAttachSymbolsToVisible
         ' looks up.
         BorderAdaptedAttach.Name = BorderAdaptedAttach.Name & frnSelectedNode.Tag.ToString
         BorderAdaptedAttach.Visible = IsVisible
         ' Visibility is set before appending, so the frame enters the model already shown or
         ' hidden; a result of -1 from AppendChild is treated as failure and reported.
         If objDiagram.Model.AppendChild(BorderAdaptedAttach) = -1 Then
            objComOper.SendErrorToAm5("0", "borderAdaptedAttach cannot be appended to the model!", ddsErrContext)
            Exit Sub
         End If
      Catch ex As Exception
         ddsErrContext = messageDDSErrContext & MethodBase.GetCurrentMethod.Name
         objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
      End Try
   End Sub

   Friend Sub SetArmedAttachSizeAndPosition()
   Dim heightAttach As Single, pinPointAttach As PointF, widthAttach As Single

      Try
         ' The Armed attachment shares the node's pin point and is 5 larger each way, so a 40 by
         ' 30 node gives 45 by 35.
         pinPointAttach = frnSelectedNode.PinPoint
         heightAttach = frnSelectedNode.Size.Height + 5 : widthAttach = frnSelectedNode.Size.Width + 5
         Call SetArmedAttachSize(heightAttach, widthAttach, pinPointAttach)
      Catch ex As Exception
         ' Rethrows instead of reporting, so the caller handles any failure here.
         Throw
      End Try
   End Sub

   Friend Sub SetArmedAttachSize(ByVal HeightAttach As Single, ByVal WidthAttach As Single, ByVal PinPointAttach As PointF)
   Dim SymbolSize As New Size
      Try
         SymbolSize.Height = HeightAttach : SymbolSize.Width = WidthAttach
         ' Fetched anew on each call; when no Armed symbol is returned the method exits silently
         ' and the field stays Nothing.
         frnArmedAdaptedAttach = objAttachments.GetAttachSymbol(AttachSymbolTypes.Armed)
         If frnArmedAdaptedAttach Is Nothing Then Exit Sub
         frnArmedAdaptedAttach.Size = SymbolSize
         If frnArmedAdaptedAttach IsNot Nothing Then
            CType(frnArmedAdaptedAttach, IUnitIndependent).SetPinPoint(PinPointAttach, CType(MeasureUnits.Pixel, MeasureUnits))
            frnArmedAdaptedAttach.EnableCentralPort = True
         End If
      Catch ex As Exception
         ddsErrContext = messageDDSErrContext & MethodBase.GetCurrentMethod.Name
         objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
      End Try
   End Sub

   ''' <summary>
   ''' Clones the named attachment symbol into outAttachSymbol and gives it the size, rotation and
   ''' pixel pin point worked out by SetFrameSizeAndPosition; only NullReferenceException is handled
   ''' here, so other errors reach the caller's handler.
   ''' </summary>
   Friend Sub SetFrameAttachSize(ByVal AttachName As String, ByRef outAttachSymbol As Node, ByVal HeightAttach As Single, ByVal WidthAttach As Single, ByVal PinPointAttach As PointF, ByVal PinPointAttachOffset As SizeF, ByVal RotationAngle As Single)
   Dim SymbolSize As New Size

      Try
         ddsErrContext = messageDDSErrContext & MethodBase.GetCurrentMethod.Name
         'Take from the Galaxy references the specific symbol / defined new one '
         'for every animation according to list of relations design'
         outAttachSymbol = Nothing
         ' The output was cleared first, so if GetSymbolByName yields Nothing and Clone raises a
         ' NullReferenceException, the caller still sees Nothing and reports the frame as not
         ' found.
         outAttachSymbol = objAttachments.GetSymbolByName(DDSPositionSymbol.SymbolTypes.Attachments, AttachName).Clone
         If outAttachSymbol Is Nothing Then
            objComOper.SendErrorToAm5("0", "frame attachment symbol is nothing or not found!", ddsErrContext)
            Exit Sub
         End If
         With SymbolSize : .Height = HeightAttach : .Width = WidthAttach : End With
         outAttachSymbol.Size = SymbolSize
         outAttachSymbol.RotationAngle = RotationAngle
         CType(outAttachSymbol, IUnitIndependent).SetPinPoint(PinPointAttach, CType(MeasureUnits.Pixel, MeasureUnits))
         outAttachSymbol.EnableCentralPort = True
      Catch ex As NullReferenceException
         objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
      End Try
   End Sub

   Friend Sub SetFrameSizeAndPosition(ByVal AttachName As String, ByRef outAttachSymbol As Node)
   Dim pinPointAttachOffset As SizeF
   Dim RotationAngle As Single
   Dim heightAttach As Single, pinPointAttach As PointF, widthAttach As Single

      Try
         pinPointAttach = frnSelectedNode.PinPoint
         ' LeftOpenTooLong gets a frame 20 larger each way with its pin moved 10 to the right;
         ' every other name gets one 7 larger at the node's own pin. For a 40 by 30 node at (100,
         ' 50): LeftOpenTooLong is 60 by 50 at (110, 50), the others 47 by 37 at (100, 50).
         Select Case AttachName
         Case "LeftOpenTooLong"
            pinPointAttach.Y = frnSelectedNode.PinPoint.Y : pinPointAttach.X = frnSelectedNode.PinPoint.X + 10
            heightAttach = frnSelectedNode.Size.Height + 20 : widthAttach = frnSelectedNode.Size.Width + 20
         Case Else
            pinPointAttach = frnSelectedNode.PinPoint : heightAttach = frnSelectedNode.Size.Height + 7 : widthAttach = frnSelectedNode.Size.Width + 7
         End Select
         ' Frames copy the node's rotation angle so they stay lined up with a rotated node.
         RotationAngle = frnSelectedNode.RotationAngle
         Call SetFrameAttachSize(AttachName, outAttachSymbol, heightAttach, widthAttach, pinPointAttach, pinPointAttachOffset, RotationAngle)
      Catch ex As Exception
         ddsErrContext = messageDDSErrContext & MethodBase.GetCurrentMethod.Name
         objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
      End Try
   End Sub
End Class
