' Implements the symbol diagram form's startup, context menu, selection feedback and toolbar
' handling on top of a Syncfusion Diagram control. Load builds the model, fills the zoom list,
' maps tool names to toolbar buttons and subscribes OnSelectionChanged and View_PropertyChanged to
' the diagram's event sink. From then on, selection changes drive the grouping items and the
' text-style toolbar, and button clicks hand tool names or commands to the diagram controller.
' Every handler wraps its work in Try/Catch and reports failures through
' objComOper.SendErrorToAm5, building a context string from messageDDSErrContext plus the current
' method name.
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.ComponentModel
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports DotNetTools.FolderBrowser
Imports DotNetTools.SharedLibrary

Namespace Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool

    Partial Public Class SymbolForm
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' This function initializes various members and properties of SymbolDiagram.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub SymbolForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' Any exception in this block is reported rather than rethrown, so the form still
            ' opens with whatever setup had finished before the failure.
            Try
                ' The model is created first because OnSelectionChanged later passes objModel to
                ' DDSSymbolAnalyzer.
                Me.objModel = New DDSModel
                Dim arrlstMagnificationValues As ArrayList
                Dim i As Integer
                arrlstMagnificationValues = DDSPublicConstants.GetZoomValuesCollection()
                ' Each zoom value gets a "%" suffix, so 75 becomes "75%";
                ' comboBoxBarItemMagnification_Click strips that suffix again before parsing.
                For i = 0 To arrlstMagnificationValues.Count - 1
                    'Fills magnification dropdownlist with the values
                    Me.cbiMagnification.ChoiceList.Add(arrlstMagnificationValues(i).ToString() & "%")
                Next

                'Sets the initial magnification value to be shown in the magnification dropdownlist
                UpdateMagnificationComboBox(100)

                'Assiging biSelect button to be the current Active toolbar item.
                ActiveToolBarItem = biSelect

                'Populating Tools Hashtable with barItem ans ToolBarItem key and value pairs.
                Me.Tools.Add("SelectTool", biSelect)
                ' Each key is the tool name that the click handlers pass to SetActiveTool(String),
                ' paired with the button that represents it, so the keys must match those strings
                ' exactly.
                Me.Tools.Add("RectangleTool", biRectangle)
                Me.Tools.Add("BezierTool", biBezier)
                Me.Tools.Add("SplineTool", biSpline)
                Me.Tools.Add("BitmapTool", biImage)
                Me.Tools.Add("ClosedCurveTool", biClosedCurve)
                Me.Tools.Add("CurveTool", biCurve)
                Me.Tools.Add("EllipseTool", biEllipse)
                Me.Tools.Add("RoundRectTool", biRoundRect)
                Me.Tools.Add("LineTool", biLine)
                Me.Tools.Add("RichTextTool", biRichText)
                Me.Tools.Add("TextTool", biText)
                Me.Tools.Add("ZoomTool", Me.biZoom)
                Me.Tools.Add("PanTool", Me.biPan)
                Me.Tools.Add("PolygonTool", Me.biPolygon)
                Me.Tools.Add("PolyLineTool", Me.biPolyline)
                Me.Tools.Add("LineLinkTool", Me.biItemLink)
                Me.Tools.Add("OrthogonalLinkTool", Me.biOrthogonalLink)
                Me.Tools.Add("DirectedLineLinkTool", Me.biDirectedLink)

                ' Add collection changed listener.
                Dim sink As EventSink
                ' NodeCollectionChanged drives the grouping and text-style state in
                ' OnSelectionChanged, and PropertyChanged keeps the zoom box in step with the
                ' view's magnification.
                sink = diagram2.EventSink
                AddHandler sink.NodeCollectionChanged, AddressOf Me.OnSelectionChanged
                AddHandler sink.PropertyChanged, AddressOf Me.View_PropertyChanged
                diagram2.Focus()

                ' Locks every bar in the child frame manager so users cannot customise, hide or
                ' reorder toolbar items.
                Dim bar As Syncfusion.Windows.Forms.Tools.XPMenus.Bar
                For Each bar In CType(childFrameBarManager, Syncfusion.Windows.Forms.Tools.XPMenus.BarManager).Bars
                    bar.AllowCustomizing = False
                    bar.AllowHiding = False
                    bar.AllowItemsReorderOnShrunk = False
                Next
                'Calling TranslateMe() to translate objects of SymbolDiagram
                TranslateMe()
                'Sets the custom font for each controls in the form
                objCustomFont = New DDSCustomFont(objComOper)
                ' Fonts are applied after TranslateMe, so the custom font also covers the
                ' translated captions, the bar manager and the popup menu.
                objCustomFont.SetCustomFontForAllFormControls(Me)
                objCustomFont.SetCustomFontToSyncfusionChildFrameBarManager(Me.childFrameBarManager)
                objCustomFont.SetCustomFontForSyncfusionPopuupMenu(Me.PopupMenu1)
            Catch ex As Exception
                ' A null messageDDSErrContext is replaced with an empty string, so the context is
                ' at least the method name, "SymbolForm_Load".
                ddsErrContext = If(messageDDSErrContext IsNot Nothing, messageDDSErrContext, "") & System.Reflection.MethodInfo.GetCurrentMethod.Name
                If (objComOper IsNot Nothing) Then
                    ' Errors are only sent when objComOper exists; otherwise the exception is
                    ' dropped silently.
                    objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Occurs before menu is popped up
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub PopupMenu1_BeforePopup(ByVal sender As System.Object, ByVal e As Syncfusion.Windows.Forms.CancelMouseEventArgs) Handles PopupMenu1.BeforePopup
            ' Decides whether the context menu opens and which of its items are enabled, based on
            ' the node under the mouse and the current selection.
            Try
                ' Reset on every popup because a previous multi-selection popup may have disabled
                ' it.
                Me.biOpenSymbolProperty.Enabled = True ' Enable to open symbol property always.
                Dim objController As DiagramController = Me.Diagram.Controller
                ' Hit-tests the controller's last mouse location, which is where the right click
                ' happened.
                selectedNode = objController.GetNodeAtPoint(Me.Diagram.Controller.MouseLocation)

                ' With nothing selected and no node under the cursor there is nothing for the menu
                ' to act on, so the popup is cancelled.
                If objController.View.SelectionList.Count = 0 AndAlso selectedNode Is Nothing Then 'Right clicked not on any existing symbol and also has zero selection
                    e.Cancel = True
                    Exit Sub
                End If

                If selectedNode IsNot Nothing Then 'Right Clicked on the symbol
                    With objController.View
                        ' Right-clicking a node outside the current selection replaces the whole
                        ' selection with that node, so menu commands apply to what was clicked.
                        If .SelectionList.Count = 0 OrElse (.SelectionList.Count > 0 AndAlso Not .SelectionList.Contains(selectedNode)) Then
                            'Clear the selection and set selection to the symbol on which right clicked
                            .SelectionList.Clear()
                            .SelectionList.Add(selectedNode)
                        ' Reached only when the clicked node is already part of a selection of two
                        ' or more; the property dialog is then disabled because it applies to one
                        ' symbol.
                        ElseIf .SelectionList.Count > 1 Then
                            Me.biOpenSymbolProperty.Enabled = False
                        End If
                    End With

                    ' Passing False lets custom type descriptors contribute properties, so a node
                    ' that exposes a FillStyle property, directly or through a descriptor, enables
                    ' Fill Color.
                    Dim propertyDescriptorCollection As PropertyDescriptorCollection = TypeDescriptor.GetProperties(selectedNode, False)
                    ' When the popup is opened over an empty spot with an existing selection, this
                    ' line is skipped and biFillColor keeps its previous state.
                    Me.biFillColor.Enabled = (propertyDescriptorCollection("FillStyle") IsNot Nothing)
                End If
                objController = Nothing
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        ''' This function hides EditorProperty of SymbolDiagram upon closing to release bound Datasource.
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub SymbolDiagram_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
            ' Setting Diagram to Nothing unbinds the property editor from the diagram before the
            ' form closes; a missing editor is simply skipped.
            Try
                Dim proEditorPropety As PropertyEditor
                proEditorPropety = Me.PropertyEditor
                If proEditorPropety IsNot Nothing Then
                    proEditorPropety.Diagram = Nothing
                End If
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        ''' Sets the current tool in the current window.
        ''' </summary>
        Private Sub SetActiveTool(ByVal toolActive As Tool)
            Try
                ' Overload that installs an already constructed Tool instance on the controller.
                diagram2.Controller.ActiveTool = toolActive
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        ''' Sets the active tool.
        ''' </summary>
        Private Sub SetActiveTool(ByVal toolName As String)
            Try
                ' Overload that activates a tool by its registered name, such as "PanTool"; the
                ' names match the keys stored in Tools during Load.
                diagram2.Controller.ActivateTool(toolName)
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        ''' Handles when the selection changes.
        ''' </summary>
        ''' <param name="evtArgs"></param>
        <EventHandlerPriority(True)>
        Protected Sub OnSelectionChanged(ByVal evtArgs As CollectionExEventArgs)
            ' Runs on each node collection change and recomputes the group/ungroup availability,
            ' may redirect the selection to a parent node, and refreshes the text-style toolbar.
            Try
                ' Resets the selection handle colour on each change.
                Me.diagram2.View.HandleColor = System.Drawing.Color.CornflowerBlue
                Dim objController As DiagramController
                objController = Me.diagram2.Controller
                ' Create a symbol analyzer with current model object
                Dim objSymbolAnalyzer As DDSSymbolAnalyzer
                ' Created before the null check; the analyzer fills ObjPositionSymbol2 and
                ' bIsSymbolLabel through its ByRef-style arguments.
                objSymbolAnalyzer = New DDSSymbolAnalyzer(Me.objModel, Me.diagram2, Me.objIni, Me.objMapDiagram)
                If objController Is Nothing OrElse objController.SelectionList Is Nothing Then
                    Exit Sub
                End If

                Dim oNode As Node
                Dim isMultiSelection As Boolean = False
                Dim isGroup As Boolean = False
                Dim bIsSymbolLabel As Boolean
                ' True only when a drawing tool was marked as selected and this change inserted a
                ' node; any other change type clears the flag.
                Me.prvIsDrawingToolInserted = (Me.prvIsDrawingToolSelected AndAlso evtArgs.ChangeType = CollectionExChangeType.Insert)
                'Enable grouping and ungrouping menu-item if more than one symbol is selected
                If objController.View.SelectionList.Count >= 2 Then
                    ' Grouping stays enabled only while every analyzed node has
                    ' SymbolPositionTagID <= 0; the first node that fails this check disables it
                    ' and ends the scan.
                    isMultiSelection = True
                    For Each oNode In objController.View.SelectionList
                        If TypeOf oNode Is Node Then
                            ' A node that cannot be analyzed clears ObjPositionSymbol2 and leaves
                            ' the handler at once, so the z-order items and text toolbar below are
                            ' not updated for this change.
                            If objSymbolAnalyzer.AnalyzeSymbolCaptured(oNode, Me.ObjPositionSymbol2, False, Me.prvShortDiagramName, False, bIsSymbolLabel, False) = False Then
                                Me.ObjPositionSymbol2 = Nothing
                                Me.biGroup.Enabled = False
                                Exit Sub
                            Else
                                ' For example, IDs 0, -1 and 0 keep grouping enabled, while an ID
                                ' of 5 on the second node disables it and exits the loop.
                                Me.biGroup.Enabled = (Me.ObjPositionSymbol2.SymbolPositionTagID <= 0)
                            End If

                            If Me.biGroup.Enabled = False Then
                                Exit For
                            End If
                        End If
                    Next
                Else
                    ' With fewer than two nodes selected, grouping is never allowed; an empty
                    ' selection only reaches the shared steps below.
                    Me.biGroup.Enabled = False
                    If objController.View.SelectionList.Count = 1 Then
                        oNode = objController.View.SelectionList(0)
                        If TypeOf oNode Is Node Then
                            ' For a single node, analysis failure enables UnGroup before exiting,
                            ' which is the opposite of the multi-selection branch.
                            If objSymbolAnalyzer.AnalyzeSymbolCaptured(oNode, Me.ObjPositionSymbol2, False, Me.prvShortDiagramName, False, bIsSymbolLabel, False) = False Then
                                Me.ObjPositionSymbol2 = Nothing
                                Me.biUnGroup.Enabled = True
                                Exit Sub
                            Else
                                ' CLng on the node's Tag treats a missing Tag (Nothing) as 0, so
                                ' untagged nodes count as <= 0 and keep pbiGrouping enabled.
                                Me.biUnGroup.Enabled = (Me.ObjPositionSymbol2.SymbolPositionTagID <= 0)
                                ' Disable UnGroup menu for diagram nodes
                                Me.pbiGrouping.Enabled = (CLng(oNode.Tag) <= 0)

                            End If
                        End If
                    End If
                End If
                ' A single selected node whose Tag is <= 0 and whose parent is a Node is replaced
                ' in the selection by that parent, so clicking a child part selects the enclosing
                ' symbol.
                If objController.View.SelectionList.Count = 1 AndAlso TypeOf objController.View.SelectionList(0) Is Node Then
                    Dim iNode As Node = objController.View.SelectionList(0)

                    If CLng(iNode.Tag) <= 0 AndAlso TypeOf iNode.Parent Is Node Then
                        objController.View.SelectionList.Clear()
                        objController.View.SelectionList.Add(iNode.Parent)
                    End If
                End If

                ' barItemUngroup is enabled as soon as any selected item is a Group; the scan
                ' stops at the first one found.
                For Each oNode In objController.View.SelectionList
                    If TypeOf oNode Is Group Then
                        isGroup = True
                        Exit For
                    End If
                Next

                ' barItemGroup follows only the selection count (two or more), independent of the
                ' biGroup tag checks above.
                Me.barItemGroup.Enabled = isMultiSelection
                Me.barItemUngroup.Enabled = isGroup

                'Get text style

                Dim style As Syncfusion.Windows.Forms.Diagram.SelectionFormat
                ' Reads the text formatting of the current text-editor selection; Valid is False
                ' when there is no text selection to describe.
                style = objController.TextEditor.GetSelectionFormat(False)

                If style.Valid Then
                    'Update text style toolbar         
                    If (style.FontStyle And FontStyle.Bold) = FontStyle.Bold Then
                        Me.biBoldText.Checked = True
                    Else
                        Me.biBoldText.Checked = False
                    End If

                    If (style.FontStyle And FontStyle.Underline) = FontStyle.Underline Then
                        Me.biUnderlineText.Checked = True
                    Else
                        Me.biUnderlineText.Checked = False
                    End If

                    If (style.FontStyle And FontStyle.Italic) = FontStyle.Italic Then
                        Me.biItalicText.Checked = True
                    Else
                        Me.biItalicText.Checked = False
                    End If

                    If (style.FontStyle And FontStyle.Strikeout) = FontStyle.Strikeout Then
                        Me.biStrikeoutText.Checked = True
                    Else
                        Me.biStrikeoutText.Checked = False
                    End If

                    ' Near, Center and Far map to left, centre and right; any other value leaves
                    ' CurrentAlignment unchanged.
                    Select Case style.Alignment
                        Case StringAlignment.Near
                            CurrentAlignment = Me.biAlignTextLeft
                        Case StringAlignment.Center
                            CurrentAlignment = Me.biCenterText
                        Case StringAlignment.Far
                            CurrentAlignment = Me.biAlignTextRight
                    End Select

                    Me.cbiFontFamily.TextBoxValue = style.FontFamily

                    ' A height of 0 is shown as an empty font-size box rather than "0".
                    If style.FontHeight = 0 Then
                        Me.cbiFontSize.TextBoxValue = String.Empty
                    Else
                        Me.cbiFontSize.TextBoxValue = style.FontHeight.ToString()
                    End If
                Else
                    ' With no valid style only the four style toggles are cleared; the alignment,
                    ' font family and size boxes keep their last values.
                    Me.biBoldText.Checked = False
                    Me.biItalicText.Checked = False
                    Me.biUnderlineText.Checked = False
                    Me.biStrikeoutText.Checked = False
                End If
            Catch ex As Exception
                ' Unlike most handlers here, this one rethrows when no objComOper is available to
                ' report to.
                ddsErrContext = If(messageDDSErrContext IsNot Nothing, messageDDSErrContext, "") & System.Reflection.MethodInfo.GetCurrentMethod.Name
                If (objComOper IsNot Nothing) Then
                    objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
                Else
                    Throw
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Occures upon application idle
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub Application_Idle(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Checks each selected node's bounding rectangle against a 25-unit margin inside the
            ' model's minimum size, and undoes the last history action when a node comes too close
            ' to an edge.
            Try
                Dim tmpNode As Node
                Dim i As Integer
                Dim diff_Left As Single
                Dim diff_Right As Single
                Dim diff_Top As Single
                Dim diff_Bottom As Single
                If Me.Diagram.Controller IsNot Nothing AndAlso Me.Diagram.Controller.SelectionList.Count >= 1 Then
                    For i = 0 To Me.Diagram.Controller.SelectionList.Count - 1
                        tmpNode = Me.Diagram.Controller.SelectionList(i)
                        If tmpNode IsNot Nothing Then

                            diff_Left = tmpNode.BoundingRectangle.Left
                            diff_Right = tmpNode.BoundingRectangle.Right
                            diff_Top = tmpNode.BoundingRectangle.Top
                            diff_Bottom = tmpNode.BoundingRectangle.Bottom
                            ' Left or top count only when they are greater than 0 and no more than
                            ' 25; right must exceed width - 25 and bottom must be at least height
                            ' - 25. For example, with a MinimumSize of 500 by 400, a node spanning
                            ' 30..480 horizontally triggers Undo because 480 > 475, while one at
                            ' Left = 0 does not trigger on the left edge alone.
                            If ((diff_Left > 0 AndAlso diff_Left <= 25) OrElse (diff_Top > 0 AndAlso diff_Top <= 25)) OrElse (diff_Right > Me.Diagram.Model.MinimumSize.Width - 25) OrElse (diff_Bottom >= Me.Diagram.Model.MinimumSize.Height - 25) Then
                                ' Undo is called once for each offending node in the loop, so two
                                ' nodes near edges produce two undo steps.
                                Me.Diagram.Model.HistoryManager.Undo()
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception
                ddsErrContext = If(messageDDSErrContext IsNot Nothing, messageDDSErrContext, "") & System.Reflection.MethodInfo.GetCurrentMethod.Name
                If (objComOper IsNot Nothing) Then
                    objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
                Else
                    ' Rethrows only when there is no objComOper to send the error to.
                    Throw
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Try activating LineLinkTool to link two symbols considering them as one whole item.
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub barItemLinkSymbols_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biItemLink.Click
            ' The three link handlers share one pattern: activate the named tool, then record the
            ' clicked BarItem as the active toolbar item.
            Dim currentBarItem As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            Try
                SetActiveTool("LineLinkTool")
                ' IIf evaluates both branches, but both are plain values here; a sender that is
                ' not a BarItem yields Nothing and leaves ActiveToolBarItem unchanged.
                currentBarItem = IIf(TypeOf sender Is Syncfusion.Windows.Forms.Tools.XPMenus.BarItem, sender, Nothing)
                If currentBarItem IsNot Nothing Then
                    Me.ActiveToolBarItem = currentBarItem
                End If
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        ''' Try activation OrthogonalLinkTool to link two symbols considering them as one whole item.
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub barItemOrthogonalLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biOrthogonalLink.Click
            Dim currentBarItem As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            Try
                ' Uses the same name that Load registers in Tools for biOrthogonalLink.
                SetActiveTool("OrthogonalLinkTool")
                currentBarItem = IIf(TypeOf sender Is Syncfusion.Windows.Forms.Tools.XPMenus.BarItem, sender, Nothing)
                If currentBarItem IsNot Nothing Then
                    Me.ActiveToolBarItem = currentBarItem
                End If
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        ''' Try activating DirectedLineTool to link two symbols considering them as one whole item.
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub barItemDirectedLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biDirectedLink.Click
            Dim currentBarItem As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            Try
                ' The tool name is "DirectedLineLinkTool", which matches the key stored in Tools
                ' for biDirectedLink.
                SetActiveTool("DirectedLineLinkTool")
                currentBarItem = IIf(TypeOf sender Is Syncfusion.Windows.Forms.Tools.XPMenus.BarItem, sender, Nothing)
                If currentBarItem IsNot Nothing Then
                    Me.ActiveToolBarItem = currentBarItem
                End If
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        ''' Displays the grid.
        ''' </summary>
        Private Sub barItemShowGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biShowGrid.Click
            Try
                ' The button's checked state is the source of truth: it is toggled first, and the
                ' grid's visibility is then copied from it.
                Me.biShowGrid.Checked = Not Me.biShowGrid.Checked
                Me.diagram2.View.Grid.Visible = Me.biShowGrid.Checked
                ' Passing True also invalidates child controls, so the grid is repainted at once.
                Me.diagram2.Invalidate(True)
            Catch exp As Exception
                ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(exp).ToString(), "Fatal Error:" + exp.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        ''' Snap to grid.
        ''' </summary>
        Private Sub barItemSnapToGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biSnapToGrid.Click
            Try
                ' As with the grid toggle, the button state is flipped first and snapping follows
                ' it.
                Me.biSnapToGrid.Checked = Not Me.biSnapToGrid.Checked
                Me.diagram2.View.Grid.SnapToGrid = Me.biSnapToGrid.Checked
            Catch exp As Exception
                ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(exp).ToString(), "Fatal Error:" + exp.Message, ddsErrContext)
            End Try
        End Sub
        ''' <summary>
        ''' Sets a new magnification value to this Diagram's view.        
        ''' </summary>        
        ''' <remarks></remarks>
        Private Sub comboBoxBarItemMagnification_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbiMagnification.Click
            Try
                Dim sNewValue As String
                Dim nIdx As Integer
                Dim nMagnificationValue As Integer
                ' Accepts text typed with or without "%"; only the first "%" is removed, so "150%"
                ' becomes "150" and then 150.
                sNewValue = Me.cbiMagnification.TextBoxValue
                nIdx = sNewValue.IndexOf("%"c)
                If nIdx >= 0 Then
                    sNewValue = sNewValue.Remove(nIdx, 1)
                End If
                ' Non-numeric text such as "abc" makes Convert.ToInt32 throw, and the error is
                ' reported while the magnification stays as it was.
                nMagnificationValue = Convert.ToInt32(sNewValue)
                Me.diagram2.View.Magnification = nMagnificationValue
            Catch exp As Exception
                ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(exp).ToString(), "Fatal Error:" + exp.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        ''' Writes the value into the zoom box with a "%" suffix and applies it to the view, so both
        ''' show the same value; Load uses it to start at 100%.
        ''' </summary>
        Private Sub UpdateMagnificationComboBox(ByVal MagnificationValue As Integer)
            Try
                Me.cbiMagnification.TextBoxValue = MagnificationValue.ToString() & "%"
                Me.Diagram.View.Magnification = MagnificationValue
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Sub


        ''' <summary>
        ''' Activates PanTool.
        ''' </summary>
        Private Sub biPan_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles biPan.Click
            Try
                ' Pan, Zoom and Select are kept mutually exclusive in their checked state; other
                ' tool buttons are not touched here.
                Me.biZoom.Checked = False
                Me.biSelect.Checked = False
                Me.biPan.Checked = True
                SetActiveTool("PanTool")
            Catch exp As Exception
                ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(exp).ToString(), "Fatal Error:" + exp.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        ''' Activates ZoomTool.
        ''' </summary>
        Private Sub biZoom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles biZoom.Click
            Try
                ' Mirrors biPan_Click: only Zoom stays checked before the ZoomTool is activated by
                ' name.
                Me.biZoom.Checked = True
                Me.biSelect.Checked = False
                Me.biPan.Checked = False
                SetActiveTool("ZoomTool")
            Catch exp As Exception
                ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(exp).ToString(), "Fatal Error:" + exp.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        ''' Subscribed during Load to the event sink's PropertyChanged, so the zoom box follows
        ''' magnification changes made anywhere, such as by the zoom tool.
        ''' </summary>
        <EventHandlerPriority(True)>
        Private Sub View_PropertyChanged(ByVal evtArgs As PropertyChangedEventArgs)
            Try
                ' Only magnification changes are handled; every other property change is ignored.
                If evtArgs.PropertyName = Syncfusion.Windows.Forms.Diagram.DPN.Magnification Then
                    ' The text is rebuilt in the same "N%" form that the magnification click
                    ' handler parses.
                    Me.cbiMagnification.TextBoxValue = Me.Diagram.View.Magnification.ToString() & "%"
                End If
            Catch ex As Exception
                ddsErrContext = (If(messageDDSErrContext IsNot Nothing, messageDDSErrContext, "")) & System.Reflection.MethodInfo.GetCurrentMethod.Name
                If (objComOper IsNot Nothing) Then
                    objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
                Else
                    Throw
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Sends selected element to the top.
        ''' </summary>
        Private Sub barItemBringToFront_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles barItemBringToFront.Click, biBringToFront.Click
            ' Each z-order handler serves both a menu item and a toolbar button through its
            ' Handles clause and acts on the controller's current selection.
            Try
                Me.diagram2.Controller.BringToFront()
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        ''' Sends selected elements to the bottom.
        ''' </summary>
        Private Sub barItemSendToBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles barItemSendToBack.Click, biSendToBack.Click
            Try
                ' Moves the selection to the back of the z-order; errors are reported, not
                ' rethrown.
                Me.diagram2.Controller.SendToBack()
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        ''' Brings the selected elements forward.
        ''' </summary>
        Private Sub barItemBringForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles barItemBringForward.Click, biBringForward.Click
            Try
                ' Moves the selection forward within the z-order.
                Me.diagram2.Controller.BringForward()
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        ''' Sends the selected elements backward.
        ''' </summary>
        Private Sub barItemSendBackward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles barItemSendBackward.Click, biSendBackward.Click
            Try
                ' Moves the selection backward within the z-order.
                Me.diagram2.Controller.SendBackward()
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        '''  moves the selected elements up direction by one pixel.
        ''' </summary>
        Private Sub barItemNudgeUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biNudgeUp.Click
            ' The nudge handlers call the diagram control directly rather than its controller.
            Try
                Me.diagram2.NudgeUp()
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        '''  moves the selected elements down direction by one pixel.
        ''' </summary>
        Private Sub barItemNudgeDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biNudgeDown.Click
            Try
                ' Same reporting pattern as the other nudge handlers.
                Me.diagram2.NudgeDown()
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        '''  moves the selected elements left direction by one pixel.
        ''' </summary>
        Private Sub barItemNudgeLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biNudgeLeft.Click
            Try
                ' Same reporting pattern as the other nudge handlers.
                Me.diagram2.NudgeLeft()
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        '''  moves the selected elements right direction by one pixel.
        ''' </summary>
        Private Sub barItemNudgeRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biNudgeRight.Click
            Try
                ' Same reporting pattern as the other nudge handlers.
                Me.diagram2.NudgeRight()
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString(), "Fatal Error:" + ex.Message, ddsErrContext)
            End Try
        End Sub


    End Class
End Namespace
