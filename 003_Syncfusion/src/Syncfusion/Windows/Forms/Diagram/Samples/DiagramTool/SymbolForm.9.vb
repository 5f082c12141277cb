' Handles a symbol-editing form's toolbar and diagram events: it shows the selected node's line
' width, applies a color picked in a popup to the node's fill or line, opens a property screen for
' a single selected symbol, localizes toolbar captions, and confirms and removes symbols when
' Delete is pressed. Shared form state ties these handlers together. selectedNode is read by the
' width and color handlers, strSenderType decides whether a picked color goes to fill or line, and
' ObjPositionSymbol2 carries each symbol analyzed by DDSSymbolAnalyzer into the property screen or
' the removal call. Every handler wraps its work in Try/Catch and reports failures through
' objComOper.SendErrorToAm5 instead of rethrowing, so an exception never escapes an event handler.
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool
Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Tools.XPMenus
Imports Syncfusion.Scripting.Runner
Imports DotNetTools
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports System.Drawing
Imports System.Drawing.Text
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Namespace Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool
    Partial Public Class SymbolForm
        Inherits System.Windows.Forms.Form

#Region "Private Methods"
        ''' <summary>
        ''' Runs before the line-width popup item paints, so the text box shows the current node's
        ''' width each time it opens; with no node selected, the box keeps whatever value it already
        ''' held.
        ''' </summary>
        Private Sub TextBoxBarItemLineWidth_BeforePopupItemPaint(ByVal sender As Object, ByVal drawItemInfo As PopupItemPaintEventArgs) Handles txtBarLineWidth.BeforePopupItemPaint
            'This event occurs before selecting line width in a line property
            Try
                If Not selectedNode Is Nothing Then
                    ' The CType assumes the sender is a TextBoxBarItem; any other sender throws
                    ' InvalidCastException, which is caught and reported below. The width is shown
                    ' through ToString in the current culture, so a width of 1.5 may appear as
                    ' "1,5" on a comma-decimal system.
                    CType(sender, TextBoxBarItem).TextBoxValue = selectedNode.LineStyle.LineWidth.ToString
                End If
            Catch ex As Exception
                ' The error context is the shared prefix followed by the running method's name,
                ' and GetHRForException turns the exception into its HRESULT, which is sent as
                ' decimal text together with the message.
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub
        ''' <summary>
        ''' Writes the picker's selected color onto selectedNode by looking its properties up by
        ''' name, so any node type that exposes a FillStyle or LineStyle property works without a
        ''' type check. strSenderType, set by whichever button opened the picker, chooses the target
        ''' style.
        ''' </summary>
        Private Sub SetPickedColor()
            Try
                Dim tempObj As Object
                ' Passing False lets a custom type descriptor on the node supply the property
                ' list, so wrapped or extended nodes are still inspected.
                Dim objectProperties As PropertyDescriptorCollection = TypeDescriptor.GetProperties(selectedNode, False)
                If Not objectProperties Is Nothing Then
                    ' The collection indexer returns Nothing for an absent name, so a node with
                    ' neither style property is skipped silently and the picker stays visible.
                    If Not objectProperties("FillStyle") Is Nothing OrElse Not objectProperties("LineStyle") Is Nothing Then
                        'Whether, FillStyle or LineStyle. the selectedNode using 'Select' tool is the same.
                        If ColorPickerUIAdv1.SelectedItem Is Nothing Then
                            ' With no color chosen nothing changes, and the picker is neither
                            ' reset nor hidden.
                            Exit Sub
                        End If
                        ' The fill branch is taken only when the picker was opened for fill color
                        ' and the node has FillStyle; any other case falls through to LineStyle.
                        ' For example, a fill color requested on a node that has only LineStyle
                        ' ends up coloring its line.
                        If strSenderType = objTranslation.BI_FILL_COLOR AndAlso Not objectProperties("FillStyle") Is Nothing Then 'Is it FillStyle color set or LineStyle value set?
                            tempObj = objectProperties("FillStyle").GetValue(selectedNode) 'get FillStyle object data
                            ' The color is written directly onto the style object returned by
                            ' GetValue; no SetValue call follows.
                            DirectCast(tempObj, FillStyle).Color = ColorPickerUIAdv1.SelectedItem.Color 'set picked color 
                        ElseIf Not objectProperties("LineStyle") Is Nothing Then
                            tempObj = objectProperties("LineStyle").GetValue(selectedNode) 'get LineStyle object data
                            DirectCast(tempObj, LineStyle).LineColor = ColorPickerUIAdv1.SelectedItem.Color 'set picked color 
                        Else
                            ' Reached when the node has FillStyle but no LineStyle and the picker
                            ' was not opened for fill color; nothing is changed and the picker
                            ' stays open.
                            Exit Sub
                        End If
                        ' Resetting the chosen item's state to Normal and refreshing removes its
                        ' selected look before the picker is hidden.
                        ColorPickerUIAdv1.SelectedItem.State = ColorItemState.Normal
                        ColorPickerUIAdv1.Refresh()
                        ColorPickerUIAdv1.Visible = False
                        Diagram2.Model.Modified = True ' set for borland saving
                        ' Enabling the save button only after a color was actually applied keeps
                        ' it off when every early exit above is taken.
                        prvSaveDiagramButton.Enabled = True
                    End If
                End If
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub
#End Region

#Region "Public Methods"
        ''' <summary>
        ''' Acts only when exactly one item is selected; zero or several selected items return
        ''' silently. The analyzer receives Nothing as the item to inspect, fills ObjPositionSymbol2
        ''' by reference and reports through bNeedToSave whether the diagram file must be written.
        ''' </summary>
        Public Sub OpenSymbolProperty()
            Try
                If Me.Diagram.Controller.SelectionList.Count <> 1 Then
                    Exit Sub
                End If
                Dim objAnalyzerTemp As DDSSymbolAnalyzer = New DDSSymbolAnalyzer(objModel, Diagram2, objIni, objMapDiagram)
                Dim bNeedToSave As Boolean
                ' A failed analysis clears ObjPositionSymbol2, so a symbol left over from an
                ' earlier call is never shown in the property screen.
                If Not objAnalyzerTemp.AnalyzeSymbolCaptured(Nothing, ObjPositionSymbol2, bNeedToSave, prvShortDiagramName, True, False, True) Then
                    ObjPositionSymbol2 = Nothing
                End If
                ' The path is built by plain concatenation, so prvMapPath must already end with a
                ' directory separator. The save runs only when the analyzer asked for it and that
                ' file exists, and it happens before the null check below, so a failed analysis
                ' can still trigger a save.
                If bNeedToSave AndAlso System.IO.File.Exists(prvMapPath & prvShortDiagramName) Then
                    SaveDiagramFile(prvMapPath)
                End If
                If ObjPositionSymbol2 Is Nothing Then Exit Sub
                ' ShowPropetyScreen's result only decides an early exit that is already the last
                ' statement, so True and False end the same way.
                If Not ShowPropetyScreen() Then Exit Sub
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub
#End Region
#Region "Translate me"
        ''' <summary>
        ''' Fills the Text and Tooltip of each toolbar and menu item from objTranslation; the paired
        ''' bi and barItem entries share one string, so a translation change affects both.
        ''' </summary>
        Private Sub TranslateMe()
            Try
                With objTranslation
                    biBoldText.Tooltip = .BOLD_TEXT : biItalicText.Tooltip = .ITALIC_TEXT : biUnderlineText.Tooltip = .UNDER_LINE_TEXT
                    biAlignTextLeft.Tooltip = .ALIGN_TEXT_LEFT : biCenterText.Tooltip = .CENTER_TEXT : biAlignTextRight.Tooltip = .ALIGN_TEXT_RIGHT
                    cbiFontFamily.Tooltip = .FONT_FAMILY : cbiFontSize.Tooltip = .FONT_SIZE : biTextColor.Tooltip = .TEXT_COLOR : biSuperscript.Tooltip = .SUPER_SCRIPT
                    biSubscript.Tooltip = .SUB_SCRIPT : biUpper.Tooltip = .UPPER_TEXT : biLower.Tooltip = .LOWER_TEXT : biStrikeoutText.Tooltip = .STRIKEOUT_TEXT
                    biBoldText.Text = .BOLD_TEXT : biItalicText.Text = .ITALIC_TEXT : biUnderlineText.Text = .UNDER_LINE_TEXT
                    biAlignTextLeft.Text = .ALIGN_TEXT_LEFT : biCenterText.Text = .CENTER_TEXT : biAlignTextRight.Text = .ALIGN_TEXT_RIGHT
                    cbiFontFamily.Text = .FONT_FAMILY : cbiFontSize.Text = .FONT_SIZE : biTextColor.Text = .TEXT_COLOR : biSuperscript.Text = .SUPER_SCRIPT
                    biSubscript.Text = .SUB_SCRIPT : biUpper.Text = .UPPER_TEXT : biLower.Text = .LOWER_TEXT : biStrikeoutText.Text = .STRIKEOUT_TEXT
                    'Communicate
                    biSelect.Tooltip = .SELECT_DRAW : biLine.Tooltip = .LINE_DRAW : biRectangle.Tooltip = .RECTANGLE_DRAW : biEllipse.Tooltip = .ELLIPSE_DRAW
                    biText.Tooltip = .TEXT_DRAW : biPolyline.Tooltip = .POLYLINE_DRAW : biPolygon.Tooltip = .POLYGON_DRAW : biSpline.Tooltip = .SPLINE_DRAW
                    biBezier.Tooltip = .BEZIER_DRAW : biCurve.Tooltip = .CURVE_DRAW : biClosedCurve.Tooltip = .CLOSED_CURVE
                    biImage.Tooltip = .IMAGE_DRAW : biRichText.Tooltip = .RICH_TEXT : biRoundRect.Tooltip = .ROUND_RECT
                    biSelect.Text = .SELECT_DRAW : biLine.Text = .LINE_DRAW : biRectangle.Text = .RECTANGLE_DRAW : biEllipse.Text = .ELLIPSE_DRAW
                    biText.Text = .TEXT_DRAW : biPolyline.Text = .POLYLINE_DRAW : biPolygon.Text = .POLYGON_DRAW : biSpline.Text = .SPLINE_DRAW
                    biBezier.Text = .BEZIER_DRAW : biCurve.Text = .CURVE_DRAW : biClosedCurve.Text = .CLOSED_CURVE
                    biImage.Text = .IMAGE_DRAW : biRichText.Text = .RICH_TEXT : biRoundRect.Text = .ROUND_RECT
                    biItemLink.Tooltip = .ITEM_LINK : biOrthogonalLink.Tooltip = .ORTHOGONAL_LINK : biDirectedLink.Tooltip = .DIRECTED_LINK
                    biItemLink.Text = .ITEM_LINK : biOrthogonalLink.Text = .ORTHOGONAL_LINK : biDirectedLink.Text = .DIRECTED_LINK
                    biNudgeUp.Tooltip = .NUDGE_UP : biNudgeDown.Tooltip = .NUDGE_DOWN : biNudgeLeft.Tooltip = .NUDGE_LEFT : biNudgeRight.Tooltip = .NUDGE_RIGHT
                    biNudgeUp.Text = .NUDGE_UP : biNudgeDown.Text = .NUDGE_DOWN : biNudgeLeft.Text = .NUDGE_LEFT : biNudgeRight.Text = .NUDGE_RIGHT
                    biPan.Tooltip = .PAN_VIEW : biShowGrid.Tooltip = .SHOW_GRID : biSnapToGrid.Tooltip = .SNAP_TO_GRID
                    biZoom.Tooltip = .ZOOM_VIEW : cbiMagnification.Tooltip = .MAGNIFICATION_VIEW
                    biPan.Text = .PAN_VIEW : biShowGrid.Text = .SHOW_GRID : biSnapToGrid.Text = .SNAP_TO_GRID
                    biZoom.Text = .ZOOM_VIEW : cbiMagnification.Text = .MAGNIFICATION_VIEW
                    '***************** Grouping
                    pbiGrouping.Text = .PBI_GROUPING : biGroup.Text = .BI_GROUP : biUnGroup.Text = .BI_UNGROUP
                    barItemGroup.Text = .BI_GROUP : barItemUngroup.Text = .BI_UNGROUP
                    pbiGrouping.Tooltip = .PBI_GROUPING : biGroup.Tooltip = .BI_GROUP : biUnGroup.Tooltip = .BI_UNGROUP
                    barItemGroup.Tooltip = .BI_GROUP : barItemUngroup.Tooltip = .BI_UNGROUP
                    '**************** Align
                    pbiAlign.Text = .PBI_ALIGN : biAlignLeft.Text = .BI_ALIGN_LEFT : barItemAlignLeft.Text = .BI_ALIGN_LEFT
                    biAlignCenter.Text = .BI_ALIGN_CENTER : barItemAlignCenter.Text = .BI_ALIGN_CENTER : biAlignRight.Text = .BI_ALIGN_RIGHT
                    barItemAlignRight.Text = .BI_ALIGN_RIGHT : biAlignTop.Text = .BI_ALIGN_TOP : barItemAlignTop.Text = .BI_ALIGN_TOP
                    biAlignMiddle.Text = .BI_ALIGN_MIDDLE : barItemAlignMiddle.Text = .BI_ALIGN_MIDDLE : biAlignBottom.Text = .BI_ALIGN_BOTTOM
                    barItemAlignBottom.Text = .BI_ALIGN_BOTTOM
                    pbiAlign.Text = .PBI_ALIGN
                    pbiAlign.Tooltip = .PBI_ALIGN : biAlignLeft.Tooltip = .BI_ALIGN_LEFT : barItemAlignLeft.Tooltip = .BI_ALIGN_LEFT
                    biAlignCenter.Tooltip = .BI_ALIGN_CENTER : barItemAlignCenter.Tooltip = .BI_ALIGN_CENTER : biAlignRight.Tooltip = .BI_ALIGN_RIGHT
                    barItemAlignRight.Tooltip = .BI_ALIGN_RIGHT : biAlignTop.Tooltip = .BI_ALIGN_TOP : barItemAlignTop.Tooltip = .BI_ALIGN_TOP
                    biAlignMiddle.Tooltip = .BI_ALIGN_MIDDLE : barItemAlignMiddle.Tooltip = .BI_ALIGN_MIDDLE : biAlignBottom.Tooltip = .BI_ALIGN_BOTTOM
                    barItemAlignBottom.Tooltip = .BI_ALIGN_BOTTOM

                    '*************  Flip
                    pbiFlip.Text = .PBI_FLIP : biFlipHorizontally.Text = .BI_FLIP_HORIZONTALLY : biFlipVertically.Text = .BI_FLIP_VERTIVALLY
                    biFlipBoth.Text = .BI_FLIP_BOTH : pbiFlip.Tooltip = .PBI_FLIP
                    biFlipHorizontally.Tooltip = .BI_FLIP_HORIZONTALLY : biFlipVertically.Tooltip = .BI_FLIP_VERTIVALLY : biFlipBoth.Tooltip = .BI_FLIP_BOTH
                    barItemFlipVertical.Text = .BI_FLIP_VERTIVALLY : barItemFlipHorizental.Text = .BI_FLIP_HORIZONTALLY : barItemFlipVertical.Tooltip = .BI_FLIP_VERTIVALLY
                    barItemFlipHorizental.Tooltip = .BI_FLIP_HORIZONTALLY
                    '*************  Order
                    pbiOrder.Text = .PBI_ORDER : biBringToFront.Text = .BI_BRING_TO_FRONT : barItemBringToFront.Text = .BI_BRING_TO_FRONT : biBringForward.Text = .BI_BRING_FORWARD
                    barItemBringForward.Text = .BI_BRING_FORWARD : biSendBackward.Text = .BI_SEND_BACKWARD : barItemSendBackward.Text = .BI_SEND_BACKWARD
                    biSendToBack.Text = .BI_SEND_TO_BACK : barItemSendToBack.Text = .BI_SEND_TO_BACK
                    pbiOrder.Tooltip = .PBI_ORDER : biBringToFront.Tooltip = .BI_BRING_TO_FRONT : barItemBringToFront.Tooltip = .BI_BRING_TO_FRONT : biBringForward.Tooltip = .BI_BRING_FORWARD
                    barItemBringForward.Tooltip = .BI_BRING_FORWARD : biSendBackward.Tooltip = .BI_SEND_BACKWARD : barItemSendBackward.Tooltip = .BI_SEND_BACKWARD
                    biSendToBack.Tooltip = .BI_SEND_TO_BACK : barItemSendToBack.Tooltip = .BI_SEND_TO_BACK
                    '***********Rotate
                    pbiRotate.Text = .PBI_ROTATE : biRotate90Clockwise.Text = .BI_ROTATE_90_CLOCK_WISE : barItemRotateRight.Text = .BI_ROTATE_90_CLOCK_WISE
                    biRotate90CounterClockwise.Text = .BI_ROTATE_90_COUNTER_CLOCK_WISE : barItemRotateLeft.Text = .BI_ROTATE_90_COUNTER_CLOCK_WISE
                    pbiRotate.Tooltip = .PBI_ROTATE : biRotate90Clockwise.Tooltip = .BI_ROTATE_90_CLOCK_WISE : barItemRotateRight.Tooltip = .BI_ROTATE_90_CLOCK_WISE
                    biRotate90CounterClockwise.Tooltip = .BI_ROTATE_90_COUNTER_CLOCK_WISE : barItemRotateLeft.Tooltip = .BI_ROTATE_90_COUNTER_CLOCK_WISE
                    '*********** Resize
                    pbiResize.Text = .PBI_RESIZE : biSameWidth.Text = .BI_RESIZE_SAME_WIDTH : barItemSameWidth.Text = .BI_RESIZE_SAME_WIDTH
                    biSameHeight.Text = .BI_RESIZE_SAME_HEIGHT : barItemSameHeight.Text = .BI_RESIZE_SAME_HEIGHT : biSameSize.Text = .BI_RESIZE_SAME_SIZE
                    barItemSameSize.Text = .BI_RESIZE_SAME_SIZE : biSpaceAcross.Text = .BI_RESIZE_SPACE_ACROSS : barItemSpaceAcross.Text = .BI_RESIZE_SPACE_ACROSS
                    biSpaceDown.Text = .BI_RESIZE_SPACE_DOWN : barItemSpaceDown.Text = .BI_RESIZE_SPACE_DOWN
                    pbiResize.Tooltip = .PBI_RESIZE : biSameWidth.Tooltip = .BI_RESIZE_SAME_WIDTH : barItemSameWidth.Tooltip = .BI_RESIZE_SAME_WIDTH
                    biSameHeight.Tooltip = .BI_RESIZE_SAME_HEIGHT : barItemSameHeight.Tooltip = .BI_RESIZE_SAME_HEIGHT : biSameSize.Tooltip = .BI_RESIZE_SAME_SIZE
                    barItemSameSize.Tooltip = .BI_RESIZE_SAME_SIZE : biSpaceAcross.Tooltip = .BI_RESIZE_SPACE_ACROSS : barItemSpaceAcross.Tooltip = .BI_RESIZE_SPACE_ACROSS
                    biSpaceDown.Tooltip = .BI_RESIZE_SPACE_DOWN : barItemSpaceDown.Tooltip = .BI_RESIZE_SPACE_DOWN

                    biOpenSymbolProperty.Text = .BI_OPEN_SYMBOL_PROPERTY
                    biFillColor.Text = .BI_FILL_COLOR : biLineColor.Text = .LINE_COLOR
                    cboBarDashStyle.Text = .CBO_BAR_DASH_STYLE
                    ' Dash-style choices are replaced only when both lists have the same length,
                    ' which keeps the index from running past either list; on a mismatch the
                    ' original captions stay.
                    If cboBarDashStyle.ChoiceList.Count = .DashStyleChoiceList.Count Then
                        For i = 0 To cboBarDashStyle.ChoiceList.Count - 1
                            ' The replacement is positional: choice i takes translated entry i, so
                            ' both lists must hold the dash styles in the same order, or a caption
                            ' will name the wrong style.
                            cboBarDashStyle.ChoiceList(i) = .DashStyleChoiceList(i).ToString
                        Next
                    End If
                    txtBarLineWidth.Text = .TXT_BAR_LINE_WIDTH
                    biLayOutModes.Text = .LAY_OUT_MODES
                End With
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub

#End Region
        ''' <summary>
        ''' The toolbar click only delegates; OpenSymbolProperty catches its own errors, so this
        ''' Catch sees little.
        ''' </summary>
        Private Sub biOpenSymbolProperty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biOpenSymbolProperty.Click
            Try
                OpenSymbolProperty()
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub

#Region "Going to remove a selected symbol"
        ''' <summary>
        ''' Intercepts a plain Delete on the diagram to confirm and remove symbols before the
        ''' diagram deletes the selection itself. Any Alt, Control or Shift modifier lets the key
        ''' pass through untouched.
        ''' </summary>
        Private Sub diagram2_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles diagram2.PreviewKeyDown
            Try
                ' With nothing selected there is nothing to confirm, so the key is left to the
                ' diagram.
                If Me.Diagram.Controller.View.SelectionList.Count <= 0 Then
                    Exit Sub
                End If
                If e.KeyData = Keys.Delete AndAlso (Not e.Alt) AndAlso (Not e.Control) AndAlso (Not e.Shift) Then
                    ' The model is flagged as modified before any confirmation, so even a
                    ' cancelled delete leaves it marked.
                    Me.Diagram.Model.Modified = True
                    Dim myResult As DialogResult = DialogResult.None
                    Dim numOfSymbols As Integer = Me.Diagram.Controller.View.SelectionList.Count
                    ' ShouldNotRemove is reset on each press, so a previous cancel does not block
                    ' this delete.
                    objModel.ShouldNotRemove = False
                    Dim objAnalyzerTemp As DDSSymbolAnalyzer = New DDSSymbolAnalyzer(objModel, Diagram2, objIni, objMapDiagram)
                    Dim captionString As String
                    Dim messageString As String
                    'Is is an user event corretly catching the capture event from the dll object?
                    For i As Integer = 0 To numOfSymbols - 1
                        ' Each selected item is analyzed on its own; an item that fails analysis
                        ' clears ObjPositionSymbol2 and is skipped without being removed.
                        If Not objAnalyzerTemp.AnalyzeSymbolCaptured(Me.Diagram.Controller.View.SelectionList.Item(i), ObjPositionSymbol2, False, prvShortDiagramName, False, False, False) Then
                            ObjPositionSymbol2 = Nothing
                        Else
                            With ObjPositionSymbol2 'Need to find a used symbol and prompt a warning message later. 
                                ' The user is asked at most once per key press, because after the
                                ' first answer myResult is no longer None. Only symbols with
                                ' SymbolTagID 0 or a positive SymbolPositionTagID trigger the
                                ' prompt. For example, with three selected items, two with
                                ' SymbolTagID 5 and position 0 are removed silently; a third with
                                ' position 7 raises the many-symbols prompt, and on Yes it is
                                ' removed.
                                If myResult = DialogResult.None AndAlso (.SymbolTagID = 0 OrElse .SymbolPositionTagID > 0) Then
                                    ' The single-symbol wording names the symbol in the caption,
                                    ' while the multi-symbol wording is generic because the loop
                                    ' has not yet seen the other items.
                                    If numOfSymbols = 1 Then
                                        messageString = objTranslation.REMOVE_CONFIRMATION_TEXT
                                        captionString = objTranslation.REMOVE_CONFIRMATION_CAPTION & " '" & .ObjSymbol.Name & "'"
                                    Else
                                        messageString = objTranslation.REMOVE_MANY_CONFIRMATION_TEXT
                                        captionString = objTranslation.REMOVE_MANY_CONFIRMATION_CAPTION
                                    End If
                                    myResult = MessageBox.Show(Me, messageString, captionString, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                                    'Quit the enumeration loop
                                    If myResult <> DialogResult.Yes Then  'New behaviour
                                        objModel.ShouldNotRemove = True
                                        Me.Diagram.Controller.View.SelectionList.Clear() ' the diagram then has nothing to delete
                                        objModel.ShouldRemoveWithoutChecking = False
                                        Exit Sub ' 'Quit this sub If the uniform answer is making so
                                    End If
                                End If
                                ' After removal the node's Tag and the symbol's position ID are
                                ' reset to 0, so the node no longer points at the removed record.
                                frmMain.RemoveSymbolAndSaveDiagramFile(ObjPositionSymbol2)
                                .ObjSymbol.SelectedNode.Tag = 0
                                .SymbolPositionTagID = 0
                            End With
                        End If
                    Next
                End If
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub
#End Region

#Region "Picking color from popup dropdown control"

        ''' <summary>
        ''' Hides the picker whenever focus leaves it, so an unused popup does not stay open over
        ''' the diagram.
        ''' </summary>
        Private Sub ColorPickerUIAdv1_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorPickerUIAdv1.Leave
            Try
                ColorPickerUIAdv1.Visible = False
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        ''' A click applies the color through SetPickedColor, which also hides the picker, but only
        ''' when a color was actually applied.
        ''' </summary>
        Private Sub ColorPickerUIAdv1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorPickerUIAdv1.Click
            Try
                SetPickedColor()
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodInfo.GetCurrentMethod.Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub
#End Region

    End Class

End Namespace
