' Handles an output-type diagram symbol that is drawn as a pair of nodes: the selected node serves
' as the closed picture, and a matching open picture is looked up by name in the attachments.
' PrepareAttachSymboslForAnimation calls PrepareOpenCloseSymbols, which finds the open node, gives
' it the closed node's tag and geometry, appends it to the diagram model and sends it to the back.
' SetAnimationState stores the open/close state in a field. AnimateByAppending then calls
' VisibleOpenOrCloseAdaptedSymbol when the state changed, and that method hides one node and shows
' the other. The switch reads the stored field rather than its caller's arguments, so
' SetAnimationState must run before AnimateByAppending, and the preparation step before either.
Imports Syncfusion.Diagram
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Syncfusion.Windows.Forms.Tools

Public Class DDSOutputAppendSymbol
    Inherits DDSAppendSymbol
    Friend frnOpenSymbol As Syncfusion.Windows.Forms.Diagram.Node
    Friend frnCloseSymbol As Syncfusion.Windows.Forms.Diagram.Node
    ''' <summary>
    ''' Read by VisibleOpenOrCloseAdaptedSymbol and written only by SetAnimationState; the
    ''' constructor's parameter of the same name goes to the base class and does not set this field.
    ''' </summary>
    Public OpenCloseState As DDSAttachments.OpenCloseStates


    Sub New(ByRef outObjDiagram As DDSDiagram, _
            ByVal SelectedNode As Syncfusion.Windows.Forms.Diagram.Node, _
            ByVal OpenCloseState As DDSAttachments.OpenCloseStates, _
            ByVal ArmedAnimationState As DDSAttachments.ArmedAnimationStates, _
            ByVal RelayAnimationState As DDSAttachments.RelayAnimationStates, _
            ByVal AlarmAnimationState As DDSAttachments.AlarmAnimationStates, _
            ByVal CommunicationAnimationState As DDSAttachments.CommunicationAnimationStates, _
            ByVal objAttachments As DDSAttachments, _
            ByVal PaletteName As String)

        ' Galaxy group arm and alarm states are passed as NotRelavent because this symbol only
        ' animates open/close.
        MyBase.New(outObjDiagram, SelectedNode, OpenCloseState, ArmedAnimationState, RelayAnimationState, _
            AlarmAnimationState, CommunicationAnimationState, objAttachments, PaletteName, DDSAttachments.GalaxyGroupArmAnimationStates.NotRelavent, _
            DDSAttachments.GalaxyGroupAlarmAnimationStates.NotRelavent)
        Try
            Me.messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
            ' Same error-reporting setup as the other DDS types: prefix of assembly, version and
            ' type, plus the sender from frmMain.
            objComOper = frmMain.objComOper
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            objComOper?.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Public Overrides Function AnimateByAppending(ByVal OpenCloseState As DDSAttachments.OpenCloseStates, ByVal PreviousOpenCloseState As DDSAttachments.OpenCloseStates, ByVal ArmedAnimationState As DDSAttachments.ArmedAnimationStates, ByVal PreviousArmedAnimationState As DDSAttachments.ArmedAnimationStates, ByVal RelayAnimationState As DDSAttachments.RelayAnimationStates, ByVal PreviousRelayAnimationState As DDSAttachments.RelayAnimationStates, ByVal AlarmAnimationState As DDSAttachments.AlarmAnimationStates, ByVal PreviousAlarmAnimationState As DDSAttachments.AlarmAnimationStates, ByVal CommunicationAnimationState As DDSAttachments.CommunicationAnimationStates, ByVal PreviousCommunicationAnimationState As DDSAttachments.CommunicationAnimationStates, ByVal AutoSelectLastAlarm As Boolean) As Boolean
        Try
            ' Only the open/close pair drives this symbol; the armed, relay, alarm and
            ' communication pairs are ignored. Example: previous Close and current Open triggers
            ' the switch, while an unchanged state only refreshes.
            If OpenCloseState <> PreviousOpenCloseState Then
                ' Uses Me.OpenCloseState, not the OpenCloseState argument, so the field must
                ' already hold the new state.
                Me.VisibleOpenOrCloseAdaptedSymbol()
            End If

            Me.ClearSelectedNodesAndRefresh(AutoSelectLastAlarm)
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            Me.objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function
    Friend Overrides Sub SetAnimationState(ByVal OpenCloseState As DDSAttachments.OpenCloseStates, ByVal ArmedAnimationState As DDSAttachments.ArmedAnimationStates, ByVal RelayAnimationState As DDSAttachments.RelayAnimationStates, ByVal AlarmAnimationState As DDSAttachments.AlarmAnimationStates, ByVal CommunicationAnimationState As DDSAttachments.CommunicationAnimationStates, Optional ByVal GalaxyGroupArmAnimationState As DDSAttachments.GalaxyGroupArmAnimationStates = DDSAttachments.GalaxyGroupArmAnimationStates.NotRelavent, Optional ByVal GalaxyGroupAlarmAnimationState As DDSAttachments.GalaxyGroupAlarmAnimationStates = DDSAttachments.GalaxyGroupAlarmAnimationStates.NotRelavent)
        Try
            ' Only the open/close state is kept; the other animation states passed here have no
            ' effect on this symbol.
            Me.OpenCloseState = OpenCloseState
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            Me.objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub


    Friend Overrides Sub PrepareAttachSymboslForAnimation(ByVal OpenCloseState As DDSAttachments.OpenCloseStates, ByVal ArmedAnimationState As DDSAttachments.ArmedAnimationStates, ByVal RelayAnimationState As DDSAttachments.RelayAnimationStates, ByVal AlarmAnimationState As DDSAttachments.AlarmAnimationStates, ByVal CommunicationAnimationState As DDSAttachments.CommunicationAnimationStates)
        Try
            If Not Me.PrepareOpenCloseSymbols(OpenCloseState, ArmedAnimationState, RelayAnimationState, _
                AlarmAnimationState, CommunicationAnimationState) Then
                Exit Sub
            End If
        Catch ex As Exception
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            Me.objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

    Friend Function PrepareOpenCloseSymbols(ByVal OpenCloseState As DDSAttachments.OpenCloseStates, ByVal ArmedAnimationState As DDSAttachments.ArmedAnimationStates, ByVal RelayAnimationState As DDSAttachments.RelayAnimationStates, ByVal AlarmAnimationState As DDSAttachments.AlarmAnimationStates, ByVal CommunicationAnimationState As DDSAttachments.CommunicationAnimationStates) As Boolean
        Dim frnOpenSymbolName As String
        Dim SymbolType As DDSPositionSymbol.SymbolTypes
        Try
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            ' The symbol type comes from the palette name via its palette ID.
            SymbolType = DDSPositionSymbol.ConvertTypeIDToSymbolType(DDSPalette.GetPaletteIDByName(Me.PaletteName))
            Select Case SymbolType
                ' Groups and maps have no open/close pair, so they count as prepared without any
                ' lookup.
                Case DDSPositionSymbol.SymbolTypes.InputsGroup, DDSPositionSymbol.SymbolTypes.Map
                    Return True
                ' These types fall through to the open-symbol lookup below.
                Case DDSPositionSymbol.SymbolTypes.Input, DDSPositionSymbol.SymbolTypes.Door, DDSPositionSymbol.SymbolTypes.Output
                Case Else
                    objComOper.SendErrorToAm5("0", "Symbol type is not door, input or output!", ddsErrContext)
                    Return False
            End Select
            ' The selected node is treated as the closed picture of the pair.
            frnCloseSymbol = Me.frnSelectedNode
            ' Derives the open name from the last "_CLOSE", or failing that the last "(":
            ' "Door_CLOSE" and "Door(2)" both become "Door_OPEN"; a name already ending in "_OPEN"
            ' is kept; "Door" with neither marker becomes "Door_OPEN".
            Dim pos As Integer = Me.frnSelectedNode.Name.LastIndexOf("_CLOSE")
            If pos < 0 Then
                pos = Me.frnSelectedNode.Name.LastIndexOf("(")
            End If
            If pos >= 0 Then
                ' "_CLOSE" or "(" found - Removes from there..
                frnOpenSymbolName = Me.frnSelectedNode.Name.Substring(0, pos)
            Else
                frnOpenSymbolName = Me.frnSelectedNode.Name
            End If
            If Not frnOpenSymbolName.EndsWith("_OPEN") Then
                frnOpenSymbolName &= "_OPEN"
            End If
            frnOpenSymbol = Me.objAttachments.GetSymbolByName(SymbolType, frnOpenSymbolName)
            If frnOpenSymbol Is Nothing Then
                ' Search again, with removing open or "_Inh_xxx"
                If frnOpenSymbolName.EndsWith("_OPEN") Then
                    ' Replace removes every "_OPEN" in the name, not just a trailing one; "_OPEN"
                    ' is added back below before the second lookup.
                    frnOpenSymbolName = frnOpenSymbolName.Replace("_OPEN", "")
                End If
                DDSSymbol.RemoveSyncfusionCounter(frnOpenSymbolName)
                DDSSymbol.RemoveOurSymbolNameSuffix(frnOpenSymbolName)
                DDSSymbol.RemoveOurSymbolNameSuffix(frnOpenSymbolName)
                If Not frnOpenSymbolName.EndsWith("_OPEN") Then
                    frnOpenSymbolName &= "_OPEN"
                End If
                frnOpenSymbol = Me.objAttachments.GetSymbolByName(SymbolType, frnOpenSymbolName)
                If frnOpenSymbol Is Nothing Then
                    ' A missing tag is shown as 0 in the report.
                    Dim CurrentSelectedNodeTag As Int64
                    If Me.frnSelectedNode.Tag Is Nothing Then
                        CurrentSelectedNodeTag = 0
                    Else
                        CurrentSelectedNodeTag = CType(Me.frnSelectedNode.Tag, Int64)
                    End If
                    objComOper.SendErrorToAm5("0", "Cannot find the open symbol '" & frnOpenSymbolName & "' and tag = '" & CurrentSelectedNodeTag.ToString & "'", ddsErrContext)
                    Return False
                End If

            End If
            ' The found node takes the derived name and the closed node's tag, so both nodes of
            ' the pair share one tag.
            frnOpenSymbol.Name = frnOpenSymbolName
            frnOpenSymbol.Tag = Me.frnSelectedNode.Tag

            ' Copies size, position and rotation so the open picture sits exactly over the closed
            ' one; it starts visible only when the state passed in is Open.
            With frnOpenSymbol
                .Size = Me.frnSelectedNode.Size
                .PinPoint = Me.frnSelectedNode.PinPoint
                .PinPointOffset = Me.frnSelectedNode.PinPointOffset
                .RotationAngle = Me.frnSelectedNode.RotationAngle
                .Visible = OpenCloseState = DDSAttachments.OpenCloseStates.Open
            End With
            ' AppendChild's result is checked for -1, which this code treats as the node not being
            ' added.
            If objDiagram.Model.AppendChild(frnOpenSymbol) = -1 Then
                Dim CurrentOpenSymbolTag As Int64
                If frnOpenSymbol.Tag Is Nothing Then
                    CurrentOpenSymbolTag = 0
                Else
                    CurrentOpenSymbolTag = CType(frnOpenSymbol.Tag, Int64)
                End If
                objComOper.SendErrorToAm5("0", "Symbol '" & frnOpenSymbol.Name & "' with tag = '" & CurrentOpenSymbolTag.ToString & "' Cannot be appended to the Model!", ddsErrContext)
                Return False
            End If
            ' The selection is used only to send the open node behind the others, then cleared so
            ' no node stays selected.
            objDiagram.Controller.SelectionList.Clear()
            objDiagram.Controller.SelectionList.Add(frnOpenSymbol)
            objDiagram.Controller.SendToBack()
            objDiagram.Controller.SelectionList.Clear()
            Return True
        Catch ex As Exception
            ' After reporting, the function ends without a Return, so it yields the default False.
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Function

    Friend Sub VisibleOpenOrCloseAdaptedSymbol()
        Try
            ddsErrContext = messageDDSErrContext & Reflection.MethodInfo.GetCurrentMethod.Name
            ' Any state other than Open or Close leaves both nodes as they are.
            If Me.OpenCloseState <> DDSAttachments.OpenCloseStates.Close AndAlso Me.OpenCloseState <> DDSAttachments.OpenCloseStates.Open Then
                Exit Sub
            End If
            ' PrepareOpenCloseSymbols must have succeeded first; otherwise there is no open node
            ' to switch to.
            If Me.frnOpenSymbol Is Nothing Then
                Me.objComOper.SendErrorToAm5("0", "'" & Me.frnCloseSymbol?.Name & "' open symbol not be loaded!", ddsErrContext)
                Exit Sub
            End If
            Dim frnOpenSymbol As Syncfusion.Windows.Forms.Diagram.Node = Me.frnOpenSymbol
            ' Both names must still resolve in the model's node collection, since the switch works
            ' on the model's nodes by name.
            If Me.objDiagram.Model.Nodes.Item(frnOpenSymbol.Name) Is Nothing OrElse Me.objDiagram.Model.Nodes.Item(Me.frnCloseSymbol.Name) Is Nothing Then
                Me.objComOper.SendErrorToAm5("0", "'" & frnOpenSymbol.Name & "' symbol not found in the Model!", ddsErrContext)
                Exit Sub
            End If
            Dim IsOpen As Boolean = Me.OpenCloseState = DDSAttachments.OpenCloseStates.Open
            frmMain.objLogFile.WriteLineToTextFile("Input Is *** " & IIf(IsOpen, "Opened", "Closed").ToString & " ***")
            frmMain.objLogFile.WriteLineToTextFile("'" & IIf(IsOpen, frnOpenSymbol.Name, Me.frnCloseSymbol.Name).ToString & "' is visible")
            ' Hides the inactive node, then shows the active one. For Open the close node is
            ' hidden and the open node shown; for Close it is the reverse.
            Me.objDiagram.Model.Nodes.Item(IIf(IsOpen, Me.frnCloseSymbol.Name, frnOpenSymbol.Name).ToString).Visible = False
            Me.objDiagram.Model.Nodes.Item(IIf(IsOpen, frnOpenSymbol.Name, Me.frnCloseSymbol.Name).ToString).Visible = True
            ' The open node was sent to the back when it was appended, so when it is visible it
            ' takes the closed node's ZOrder and flips to appear in the same place and
            ' orientation.
            If frnOpenSymbol.Visible Then
                Dim ZOrder As Integer = Me.frnCloseSymbol.ZOrder
                frnOpenSymbol.ZOrder = ZOrder
                frnOpenSymbol.FlipX = Me.frnCloseSymbol.FlipX
                frnOpenSymbol.FlipY = Me.frnCloseSymbol.FlipY
            End If

        Catch ex As Exception
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
        End Try
    End Sub

End Class
