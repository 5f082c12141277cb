' Connects the symbol editor form's toolbars and menus to the Syncfusion diagram control. Load
' copies the grid and magnification state from the view, fills the Tools dictionary that maps tool
' names to bar items, and subscribes two handlers to the diagram's event sink. Click handlers
' either activate a tool by name through SetActiveTool or call controller and diagram commands
' directly. The event handlers and Application_Idle push diagram state back into check marks,
' enabled flags and the "NNN%" magnification text. Every method catches its own exceptions and
' passes the HRESULT, message and a context string to objComOper.SendErrorToAm5 instead of
' rethrowing.
#Region "Imports"
Imports System
Imports System.Reflection.Assembly
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing
Imports System.Xml
Imports Syncfusion.DiagramEventSink
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Tools.XPMenus
Imports Syncfusion.Diagram.Windows
Imports Syncfusion.Windows.Forms.Diagram.Controls
#End Region
Namespace Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool
    Partial Public Class SymbolForm
        Inherits System.Windows.Forms.Form


#Region "Windows Form Designer generated code"
        ''' <summary>
        ''' Load runs the one-time setup before the user can act. The grid check marks and
        ''' magnification text are read from the view, so the toolbar starts out matching the
        ''' diagram's real state. The Tools dictionary must be filled before any ToolActivated event
        ''' arrives, because that handler looks up bar items in it. If any step throws, the
        ''' remaining steps are skipped: later dictionary entries, the event subscriptions and the
        ''' font setup never run, and the error is only reported.
        ''' </summary>
        Private Sub SymbolForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Try
                ' The grid check marks mirror the view's grid settings. The grid click handlers
                ' later toggle these marks and write them back to the grid, so they must start out
                ' equal.
                Me.biShowGrid.Checked = Me.diagram1.View.Grid.Visible
                Me.biSnapToGrid.Checked = Me.diagram1.View.Grid.SnapToGrid

                ' Sets the magnification combo to the current value plus a percent sign, the
                ' format that comboBoxBarItemMagnification_Click strips and parses.
                UpdateMagnificationComboBox()

                ' The select button starts as the highlighted toolbar item. This happens before
                ' the controller's active tool is cleared below.
                ActiveToolBarItem = biSelect

                ' Build a dictionary of some of the available tools
                Me.Tools.Add("SelectTool", biSelect)

                ' Each key is the name the controller knows the tool by.
                ' SymbolDiagram_ToolActivated maps the activated tool's Name back to its bar item
                ' through this dictionary. A key that differs from the tool's name leaves that
                ' button unhighlighted when the tool is activated some other way.
                Me.Tools.Add("RectangleTool", biRectangle)

                Me.Tools.Add("BezierTool", biBezier)

                Me.Tools.Add("SplineTool", biSpline)

                Me.Tools.Add("DDSBitmapTool", biImage)

                Me.Tools.Add("ClosedCurveTool", biClosedCurve)

                Me.Tools.Add("CurveTool", biCurve)

                Me.Tools.Add("EllipseTool", biEllipse)

                Me.Tools.Add("RoundRectTool", biRoundRect)

                Me.Tools.Add("LineTool", biLine)

                Me.Tools.Add("RichTextTool", biRichText)

                Me.Tools.Add("TextTool", biText)

                Me.Tools.Add("ZoomTool", biZoom)

                Me.Tools.Add("PanTool", biPan)

                Me.Tools.Add("PolygonTool", biPolygon)

                Me.Tools.Add("PolyLineTool", biPolyline)

                Me.Tools.Add("LineLinkTool", biItemLink)

                Me.Tools.Add("OrthogonalLinkTool", biOrthogonalLink)

                Me.Tools.Add("DirectedLineLinkTool", biDirectedLink)

                ' Passing Nothing through the Tool overload clears the controller's active tool,
                ' so no drawing tool is armed when the form opens.
                SetActiveTool(CType(Nothing, Tool))

                ' The node-collection change event drives OnSelectionChanged, which recomputes the
                ' group/ungroup buttons and the text-formatting toolbar state.
                AddHandler CType(Me.diagram1.EventSink, EventSink).NodeCollectionChanged, New CollectionExEventHandler(AddressOf OnSelectionChanged)

                ' Property changes from the event sink reach View_PropertyChanged, which refreshes
                ' the magnification text only when magnification changes.
                AddHandler CType(Me.diagram1.EventSink, EventSink).PropertyChanged, New PropertyChangedEventHandler(AddressOf View_PropertyChanged)

                ' Focus goes to the diagram so keyboard input reaches the canvas rather than a
                ' toolbar.
                Me.diagram1.Focus()

                ' Translation runs before the custom fonts are applied. Font changes are therefore
                ' made to the already translated controls, popup menu and child frame bar manager.
                TranslateMe()
                '- Set the custom font as defined by the user
                Dim clsDDSCustomFont As New DDSCustomFont(objComOper)
                '- For all forms
                clsDDSCustomFont.SetCustomFontForAllFormControls(Me)
                '- For Child Frame Bar Manager
                clsDDSCustomFont.SetCustomFontToSyncfusionChildFrameBarManager(childFrameBarManager)
                '- For Syncfusion popup menu
                clsDDSCustomFont.SetCustomFontForSyncfusionPopuupMenu(PopupMenu1)

            Catch excpError As Exception
                ' The error context joins the form-level prefix with the name of the running
                ' method, taken by reflection, so each report names the handler that failed.
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        ''' On close, the property editor is detached from this diagram so it no longer points at
        ''' the closing form's diagram. It is skipped when no editor is present.
        ''' </summary>
        Private Sub SymbolDiagram_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
            Try

                Dim propertyEditor As PropertyEditor = Me.PropertyEditor
                If Not (propertyEditor Is Nothing) Then
                    propertyEditor.Diagram = Nothing
                End If
            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub
        ''' <summary>
        ''' This overload assigns a Tool object straight to the controller. Load passes Nothing to
        ''' clear the active tool.
        ''' </summary>
        Private Sub SetActiveTool(ByVal toolActive As Tool)
            Try

                Me.diagram1.Controller.ActiveTool = toolActive

            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub
        ''' <summary>
        ''' This overload activates a tool by its registered name. Every click handler here that
        ''' arms a tool goes through it, using the same strings as the Tools dictionary keys.
        ''' </summary>
        Private Sub SetActiveTool(ByVal toolName As String)
            Try
                ' A name the controller does not know produces whatever ActivateTool does for
                ' unknown names. Any exception is caught and reported below.
                Me.diagram1.Controller.ActivateTool(toolName)
            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try

        End Sub

        ''' <summary>
        ''' Highlights the toolbar button that belongs to the newly activated tool, so the highlight
        ''' also follows tools activated without a click on their button.
        ''' </summary>
        <EventHandlerPriorityAttribute(True)> _
        Private Sub SymbolDiagram_ToolActivated(ByVal evtArgs As ToolEventArgs)
            Try
                Dim toolName As String = evtArgs.Tool.Name
                ' The name must be non-null and present as a key in Tools. Otherwise
                ' ActiveToolBarItem keeps its previous value.
                If Not (toolName Is Nothing) AndAlso Me.Tools.Contains(toolName) Then
                    ' IIf evaluates both arguments, so the dictionary entry is read in both
                    ' branches. An entry that is not a BarItem clears ActiveToolBarItem to Nothing
                    ' rather than leaving the old highlight.
                    Me.ActiveToolBarItem = CType(IIf(TypeOf (Me.Tools(toolName)) Is BarItem, Me.Tools(toolName), Nothing), BarItem)
                End If
            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        ''' Rebuilds the group/ungroup buttons and the text-formatting toolbar from the current
        ''' selection whenever the node collection changes.
        ''' </summary>
        <EventHandlerPriorityAttribute(True)> _
        Protected Sub OnSelectionChanged(ByVal evtArgs As CollectionExEventArgs)
            Try
                ' Both flags start False, so the group and ungroup buttons end up disabled unless
                ' a rule below enables them.
                Dim CanGroup As Boolean = False
                Dim CanUnGroup As Boolean = False
                Dim controller As DiagramController = diagram1.Controller
                If Not (controller Is Nothing) AndAlso Not (controller.SelectionList Is Nothing) Then
                    CanGroup = False
                    CanUnGroup = False
                    ' Grouping needs at least two selected nodes. Example: a count of 1 leaves
                    ' CanGroup False and disables biGroup; a count of 3 enables it.
                    If controller.View.SelectionList.Count >= 2 Then
                        CanGroup = True
                    End If
                    Dim MySymbol As Node
                    ' Ungrouping is allowed as soon as any selected node is a Group. The loop
                    ' stops at the first group found, so with several groups selected only the
                    ' first one's name is stored.
                    For Each MySymbol In controller.View.SelectionList
                        If TypeOf (MySymbol) Is Group Then
                            CanUnGroup = True
                            ' The first selected group's name becomes the form's FileName.
                            Me.FileName = MySymbol.Name
                            Exit For
                        End If
                    Next
                    ' The button states are written after the loop, so a selection with no group
                    ' disables biUngroup.
                    biGroup.Enabled = CanGroup
                    biUngroup.Enabled = CanUnGroup

                    ' Change check status of text formatting toolbar items and
                    ' change the current alignment -- according to the text properties
                    ' of the node on which the selection was made.
                    Dim sf As SelectionFormat = controller.TextEditor.GetSelectionFormat(False)
                    ' GetSelectionFormat(False) gives the text format of the selection. When it is
                    ' not valid, the four style buttons are cleared in the Else branch, while the
                    ' alignment, font family and size boxes keep their previous values.
                    If sf.Valid Then

                        ' Each style is tested by masking its flag out of the combined FontStyle.
                        ' Example: Bold Or Italic has value 3; masking with Bold (1) gives 1, so
                        ' bold is checked, while masking with Underline (4) gives 0, so underline
                        ' is cleared.
                        If (sf.FontStyle And FontStyle.Bold) = FontStyle.Bold Then
                            Me.biBoldText.Checked = True
                        Else
                            Me.biBoldText.Checked = False
                        End If

                        If (sf.FontStyle And FontStyle.Underline) = FontStyle.Underline Then
                            Me.biUnderlineText.Checked = True
                        Else
                            Me.biUnderlineText.Checked = False
                        End If

                        If (sf.FontStyle And FontStyle.Italic) = FontStyle.Italic Then
                            Me.biItalicText.Checked = True
                        Else
                            Me.biItalicText.Checked = False
                        End If

                        If (sf.FontStyle And FontStyle.Strikeout) = FontStyle.Strikeout Then
                            Me.biStrikeoutText.Checked = True
                        Else
                            Me.biStrikeoutText.Checked = False
                        End If

                        ' Near, Center and Far map to the left, center and right alignment
                        ' buttons. Any other value leaves CurrentAlignment unchanged.
                        Select Case sf.Alignment
                            Case StringAlignment.Near
                                Me.CurrentAlignment = Me.biAlignTextLeft
                            Case StringAlignment.Center
                                Me.CurrentAlignment = Me.biCenterText
                            Case StringAlignment.Far
                                Me.CurrentAlignment = Me.biAlignTextRight
                        End Select

                        ' The font family box shows the selection's family exactly as the format
                        ' reports it.
                        Me.cbiFontFamily.TextBoxValue = sf.FontFamily

                        ' A font height of zero is shown as an empty size box rather than "0". Any
                        ' other height is shown through ToString, e.g. 12 becomes "12".
                        If sf.FontHeight = 0 Then
                            Me.cbiFontSize.TextBoxValue = String.Empty
                        Else
                            Me.cbiFontSize.TextBoxValue = sf.FontHeight.ToString
                        End If
                    Else
                        ' With no valid format, the style buttons are all unchecked so they do not
                        ' show a previous node's styles.
                        Me.biBoldText.Checked = False
                        Me.biItalicText.Checked = False
                        Me.biUnderlineText.Checked = False
                        Me.biStrikeoutText.Checked = False
                    End If
                End If

            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub
        ''' <summary>
        ''' Does nothing unless the diagram has a controller. Each time it runs, it re-applies the
        ''' preview lock to every node and recomputes the enabled state of the arrange menus from
        ''' the selection count.
        ''' </summary>
        Private Sub Application_Idle(ByVal sender As Object, ByVal e As EventArgs)

            Try


                If Nothing IsNot Me.Diagram.Controller Then
                    Dim oNode As Node
                    ' Node locking applies only when a symbol object is loaded and the model has
                    ' at least one node. Each nesting level guards against a missing model or node
                    ' collection.
                    If objSymbol IsNot Nothing Then

                        If diagram1.Model IsNot Nothing Then
                            If diagram1.Model.Nodes IsNot Nothing Then

                                If diagram1.Model.Nodes.Count > 0 Then
                                    Dim myModel As Model
                                    myModel = diagram1.Model

                                    ' Every node is reset on each run. In the Preview state, nodes
                                    ' become unselectable and disabled; in any other state they
                                    ' become selectable and enabled again, so leaving preview
                                    ' unlocks them.
                                    For Each oNode In myModel.Nodes

                                        ' Both settings use the same test, so AllowSelect and
                                        ' Enabled always agree for every node.
                                        oNode.EditStyle.AllowSelect = If(objSymbol.State = DDSSymbol.SymbolStates.Preview, False, True)
                                        oNode.EditStyle.Enabled = If(objSymbol.State = DDSSymbol.SymbolStates.Preview, False, True)
                                    Next

                                    myModel = Nothing

                                End If

                            End If

                        End If

                    End If

                    ' The menu state is computed from the controller's selection count, whether or
                    ' not a symbol is loaded. Example: one selected node enables the flip, order
                    ' and rotate items but leaves align, group and resize disabled; two nodes
                    ' enable all of them.
                    Dim selectionCount As Integer = Me.Diagram.Controller.SelectionList.Count
                    ' The six alignment items need two or more selected nodes.
                    Me.mnuAlgnLeft.Enabled = (selectionCount >= 2)
                    Me.mnuAlgnCenter.Enabled = (selectionCount >= 2)
                    Me.mnuAlgnRight.Enabled = (selectionCount >= 2)
                    Me.mnuAlgnTop.Enabled = (selectionCount >= 2)
                    Me.mnuAlgnMiddle.Enabled = (selectionCount >= 2)
                    Me.mnuAlgnBottom.Enabled = (selectionCount >= 2)
                    ' Flipping, reordering and rotating need at least one selected node.
                    Me.mnuFlipHoriz.Enabled = (selectionCount > 0)
                    Me.mnuFlipVert.Enabled = (selectionCount > 0)
                    Me.mnuFlipBoth.Enabled = (selectionCount > 0)
                    ' Grouping needs more than one node, matching the biGroup rule in
                    ' OnSelectionChanged.
                    Me.mnuGGroup.Enabled = (selectionCount > 1)
                    ' Ungroup stays enabled whatever the selection is, unlike biUngroup, which
                    ' OnSelectionChanged enables only when a Group is selected.
                    Me.mnuGUngroup.Enabled = (True)
                    Me.mnuOrdBTF.Enabled = (selectionCount > 0)
                    Me.mnuOrdBF.Enabled = (selectionCount > 0)
                    Me.mnuOrdSB.Enabled = (selectionCount > 0)
                    Me.mnuOrdSTB.Enabled = (selectionCount > 0)
                    Me.mnuRtClockwise.Enabled = (selectionCount > 0)
                    Me.mnuRtCClockwise.Enabled = (selectionCount > 0)
                    ' The same-size and spacing items need more than one selected node.
                    Me.mnuRsSameWidth.Enabled = (selectionCount > 1)
                    Me.mnuRsSameHeight.Enabled = (selectionCount > 1)
                    Me.mnuRsSameSize.Enabled = (selectionCount > 1)
                    Me.mnuRsSpaseAcross.Enabled = (selectionCount > 1)
                    Me.mnuRsSpaceDown.Enabled = (selectionCount > 1)
                End If

            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub
        ''' <summary>
        ''' The three link handlers activate their link tool by name. They then highlight the
        ''' clicked bar item directly, instead of relying only on the tool-activation event.
        ''' </summary>
        Private Sub barItemLinkSymbols_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biItemLink.Click
            Try
                SetActiveTool("LineLinkTool")

                ' IIf evaluates both arguments. A sender that is not a BarItem becomes Nothing,
                ' and the highlight is then left unchanged.
                Dim barItem As BarItem = CType(IIf(TypeOf (sender) Is BarItem, sender, Nothing), BarItem)
                If Not (barItem Is Nothing) Then
                    Me.ActiveToolBarItem = barItem
                End If
            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub
        ''' <summary>
        ''' Same flow as the line link handler, using the orthogonal link tool name registered in
        ''' Load.
        ''' </summary>
        Private Sub barItemOrthogonalLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biOrthogonalLink.Click
            Try
                SetActiveTool("OrthogonalLinkTool")

                Dim barItem As BarItem = CType(IIf(TypeOf (sender) Is BarItem, sender, Nothing), BarItem)
                If Not (barItem Is Nothing) Then
                    Me.ActiveToolBarItem = barItem
                End If
            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub
        ''' <summary>
        ''' Same flow as the line link handler, using the directed line link tool name registered in
        ''' Load.
        ''' </summary>
        Private Sub barItemDirectedLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biDirectedLink.Click
            Try
                SetActiveTool("DirectedLineLinkTool")

                Dim barItem As BarItem = CType(IIf(TypeOf (sender) Is BarItem, sender, Nothing), BarItem)
                If Not (barItem Is Nothing) Then
                    Me.ActiveToolBarItem = barItem
                End If
            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)

            End Try
        End Sub
        ''' <summary>
        ''' The check mark is toggled first and then copied to the grid, so the button and grid
        ''' visibility stay equal as long as they started equal in Load.
        ''' </summary>
        Private Sub barItemShowGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biShowGrid.Click
            Try
                Me.biShowGrid.Checked = Not (Me.biShowGrid.Checked)

                Me.diagram1.View.Grid.Visible = Me.biShowGrid.Checked

                ' Invalidate(True) repaints the diagram and its child controls, so the grid
                ' appears or disappears at once.
                Me.diagram1.Invalidate(True)
            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub
        ''' <summary>
        ''' The snap check mark toggles and is copied into the grid's SnapToGrid flag. No repaint is
        ''' requested here.
        ''' </summary>
        Private Sub barItemSnapToGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biSnapToGrid.Click
            Try
                Me.biSnapToGrid.Checked = Not (Me.biSnapToGrid.Checked)

                Me.diagram1.View.Grid.SnapToGrid = Me.biSnapToGrid.Checked
            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub
        ''' <summary>
        ''' Parses the magnification text into an integer percentage and applies it to the view.
        ''' </summary>
        Private Sub comboBoxBarItemMagnification_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbiMagnification.Click
            Try
                Dim txtWithPercent As String = Me.cbiMagnification.TextBoxValue
                Dim txt As String = txtWithPercent
                ' Only the first percent sign is removed. Example: "150%" becomes "150", and the
                ' view magnification becomes 150.
                Dim index As Integer = txt.IndexOf("%"c)
                If (index >= 0) Then
                    txt = txt.Remove(index, 1)
                End If
                ' Text that is not a plain integer, such as "" or "abc", makes Convert.ToInt32
                ' throw. The catch block reports it and the magnification stays unchanged.
                Dim val As Integer = Convert.ToInt32(txt)
                Me.diagram1.View.Magnification = val

            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub
        ''' <summary>
        ''' Writes the diagram's magnification with a trailing percent sign. Example: 100 becomes
        ''' "100%", which the click handler turns back into 100.
        ''' </summary>
        Private Sub UpdateMagnificationComboBox()
            Try
                Me.cbiMagnification.TextBoxValue = Me.diagram1.Magnification & "%"
            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub
        ''' <summary>
        ''' Pan and Zoom only activate their tool by name. Their button highlight is left to
        ''' SymbolDiagram_ToolActivated through the Tools dictionary.
        ''' </summary>
        Private Sub barItemPan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biPan.Click
            Try
                SetActiveTool("PanTool")
            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub
        ''' <summary>
        ''' Zoom activation follows the same name-based path as the pan handler.
        ''' </summary>
        Private Sub ZoomToolActivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biZoom.Click
            Try
                SetActiveTool("ZoomTool")
            Catch excpError As Exception
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        ''' Keeps the magnification text in step whenever the magnification changes on the view, not
        ''' only when the combo is clicked.
        ''' </summary>
        <EventHandlerPriorityAttribute(True)> _
        Private Sub View_PropertyChanged(ByVal evtArgs As PropertyChangedEventArgs)
            Try
                ' All other property changes are ignored. The text uses the same "NNN%" format
                ' that the click handler parses.
                If evtArgs.PropertyName = DPN.Magnification Then
                    Me.cbiMagnification.TextBoxValue = Me.Diagram.View.Magnification.ToString & "%"
                End If
            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub
        ''' <summary>
        ''' The toolbar button and the order menu share this handler. The controller is cast to
        ''' Controller, and a controller of another type throws InvalidCastException, which is
        ''' caught and reported.
        ''' </summary>
        Private Sub barItemBringToFront_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biBringToFront.Click, mnuOrdBTF.Click
            Try
                CType(Me.diagram1.Controller, Controller).BringToFront()
            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub
        ''' <summary>
        ''' Sends the selection to the back through the same Controller cast. The menu and toolbar
        ''' entries share this handler.
        ''' </summary>
        Private Sub barItemSendToBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biSendToBack.Click, mnuOrdSTB.Click
            Try
                CType(Me.diagram1.Controller, Controller).SendToBack()
            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub
        ''' <summary>
        ''' Moves the selection forward through the Controller cast. The menu item's enabled state
        ''' comes from Application_Idle, which requires at least one selected node.
        ''' </summary>
        Private Sub barItemBringForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biBringForward.Click, mnuOrdBF.Click
            Try
                CType(Me.diagram1.Controller, Controller).BringForward()
            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)

            End Try
        End Sub
        ''' <summary>
        ''' Moves the selection backward through the Controller cast, shared by toolbar and menu.
        ''' </summary>
        Private Sub barItemSendBackward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biSendBackward.Click, mnuOrdSB.Click
            Try
                CType(Me.diagram1.Controller, Controller).SendBackward()
            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub
        ''' <summary>
        ''' The four nudge handlers forward to the diagram's matching nudge method, with no checks
        ''' of their own.
        ''' </summary>
        Private Sub barItemNudgeUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biNudgeUp.Click
            Try
                diagram1.NudgeUp()
            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub
        Private Sub barItemNudgeDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biNudgeDown.Click
            Try
                diagram1.NudgeDown()
            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub
        Private Sub barItemNudgeLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biNudgeLeft.Click
            Try
                diagram1.NudgeLeft()
            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub
        Private Sub barItemNudgeRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biNudgeRight.Click
            Try
                diagram1.NudgeRight()
            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub
        ''' <summary>
        ''' Rotates by -90 degrees, a single-precision literal, as the counterclockwise command. The
        ''' menu and toolbar share it.
        ''' </summary>
        Private Sub barItemRotateLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biRotate90CounterClockwise.Click, mnuRtCClockwise.Click
            Try
                Me.diagram1.Rotate(-90.0!)
            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub
        ''' <summary>
        ''' Rotates by +90 degrees as the clockwise command, shared by the toolbar button and the
        ''' menu item.
        ''' </summary>
        Private Sub barItemRotateRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biRotate90Clockwise.Click, mnuRtClockwise.Click
            Try
                Me.diagram1.Rotate(90.0!)
            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub
        ''' <summary>
        ''' Vertical and horizontal flips are forwarded to diagram1. The menu items' enabled state
        ''' comes from the selection count in Application_Idle.
        ''' </summary>
        Private Sub barItemFlipVertical_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biFlipVertical.Click, mnuFlipVert.Click
            Try
                Me.diagram1.FlipVertical()
            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub
        Private Sub barItemFlipHorizontal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biFlipHorizontal.Click, mnuFlipHoriz.Click
            Try
                Me.diagram1.FlipHorizontal()
            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub
        ''' <summary>
        ''' Flips horizontally, then vertically, through Me.Diagram. Both calls share one Try, so if
        ''' the first flip throws, the second is skipped.
        ''' </summary>
        Private Sub mnuFlipBoth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFlipBoth.Click
            Try
                Me.Diagram.FlipHorizontal()
                Me.Diagram.FlipVertical()
            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub
        ''' <summary>
        ''' The image and Bezier handlers activate their tools under names that match the Tools keys
        ''' from Load. This lets SymbolDiagram_ToolActivated find their buttons.
        ''' </summary>
        Private Sub barItemImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biImage.Click
            Try
                SetActiveTool("DDSBitmapTool")
            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub
        Private Sub BezierToolActivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biBezier.Click
            Try
                SetActiveTool("BezierTool")
            Catch excpError As Exception
                ddsErrContext = messageDDSErrContext & Reflection.MethodBase.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(excpError).ToString, "Fatal Error:" + excpError.Message, ddsErrContext)
            End Try
        End Sub
#End Region

    End Class

End Namespace
