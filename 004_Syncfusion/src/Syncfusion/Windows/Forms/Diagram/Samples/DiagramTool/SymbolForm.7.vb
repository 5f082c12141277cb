' These form handlers let the user edit the node under the mouse: its line dash style, its line
' width, and its fill or line color, all through toolbar and popup items. Mouse-up and popup
' opening both set the shared selectedNode field from the controller's mouse location, and the
' editing handlers then read that field. Color editing takes two steps. A color menu click shows
' the picker and stores the clicked item's text in strSenderType. A later pick or click on the
' picker calls SetPickedColor, which uses that text to choose between fill and line. TranslateMe
' fills captions and tooltips from objTranslation, and Undo/Redo pass through to the model's
' history manager.
Imports System.IO.IsolatedStorage
Imports System.Reflection
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.runtime.serialization.Formatters.Binary
Imports System.Runtime.Serialization.Formatters.Soap
Imports Syncfusion.Diagram
Imports Syncfusion.Diagram.Utility
Imports Syncfusion.Diagram.Utility.Common
Imports Syncfusion.Diagram.Utility.Version
Imports Syncfusion.Diagram.Utility.Tools
Imports Syncfusion.Windows.Forms
Imports System.Windows.Forms.Form
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Diagram.Crownwood.DotNetMagic.Common
Imports Syncfusion.Windows.Forms.Tools.XPMenus
Imports Syncfusion.Windows.Forms.Diagram.Style

Namespace Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool
#Region "DiagramSymbolbuilder form loaded"

    Partial Public Class SymbolForm
        Inherits System.Windows.Forms.Form


#Region "diagramComponent_MouseUp"

        ''' <summary>
        ''' Sets selectedNode from the point under the mouse, so later toolbar edits act on the node
        ''' the button was released over. It then enables the fill color item only when that node
        ''' exposes a property named FillStyle.
        ''' </summary>
        Private Sub diagramComponent_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles diagram1.MouseUp

            'Check whether the Mouse Up is triggered for Node selected.
            Try
                Dim objDescriptor As PropertyDescriptorCollection
                Me.selectedNode = Me.Diagram.Controller.GetNodeAtPoint(Me.Diagram.Controller.MouseLocation)

                ' Properties are looked up by name through TypeDescriptor. The collection's string
                ' indexer returns Nothing for a name the component lacks, so the comparison on the
                ' next line gives False and disables biFillColor.
                objDescriptor = TypeDescriptor.GetProperties(selectedNode, False)
                biFillColor.Enabled = objDescriptor("FillStyle") IsNot Nothing

            Catch ex As Exception
                ' Every handler here reports failures the same way: the method name from
                ' reflection goes after messageDDSErrContext, and the exception's HRESULT and
                ' message are sent through objComOper. The exception is then swallowed, so the
                ' handler returns normally and any change made before the failure stays in place.
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub
#End Region

#Region "Popupmenu BeforePopup"

        ''' <summary>
        ''' Runs before the context menu opens. It refreshes selectedNode, and if the selection is
        ''' empty, it makes the node under the mouse the only selected item, so menu commands that
        ''' act on the selection have a target. A non-empty selection is kept as it is, even when
        ''' the node under the mouse is not part of it.
        ''' </summary>
        Private Sub PopupMenu1_BeforePopup(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.CancelMouseEventArgs) Handles PopupMenu1.BeforePopup

            'This method get gets executed before showing an contextual menu
            Try
                Me.selectedNode = Me.Diagram.Controller.GetNodeAtPoint(Me.Diagram.Controller.MouseLocation)

                'cancel the menu when nothing is selected and no node is under the mouse
                If Me.Diagram.Controller.View.SelectionList.Count = 0 AndAlso selectedNode Is Nothing Then
                    ' The menu is cancelled only when both conditions hold. With a non-empty
                    ' selection but no node under the mouse, the menu still opens, and
                    ' selectedNode is Nothing.
                    e.Cancel = True
                    Exit Sub
                End If
                If Not selectedNode Is Nothing Then
                    With Me.Diagram.Controller.View.SelectionList
                        If .Count = 0 Then
                            .Clear()
                            .Add(selectedNode)
                        End If
                    End With
                    ' Repaints so the newly selected node shows as selected before the menu
                    ' appears.
                    Me.Diagram.Refresh()
                End If

            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub
#End Region

#Region "StyleDashStyle_Click method"

        ''' <summary>
        ''' Maps the chosen combo text to a DashStyle by its position in DashStyleChoiceList.
        ''' Positions 0 to 4 give Solid, Dash, Dot, DashDot and DashDotDot. Any other result,
        ''' including -1 when the translated text is not in the list, falls back to Solid. For
        ''' example, if the text matches the fourth list entry, IndexOf returns 3 and the node gets
        ''' DashDot. This depends on the list order matching the Case order.
        ''' </summary>
        Private Sub cboBarDashStyle_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cboBarDashStyle.Click
            Try
                'Change Linestyle properties
                If selectedNode Is Nothing Then Exit Sub
                ' The old style is kept so that Modified is set only on a real change. Choosing
                ' the style the node already has leaves the model unmodified.
                Dim mDashStyle As Drawing2D.DashStyle = selectedNode.LineStyle.DashStyle
                ' The combo's text goes through the same translation call that builds the
                ' displayed text. That makes it comparable with the entries of
                ' DashStyleChoiceList.
                Dim mDashStyleTranslate As String = objTranslation.TranslateNodeDashStyle(CType(sender, ComboBoxBarItem).TextBoxValue)
                Select Case objTranslation.DashStyleChoiceList.IndexOf(mDashStyleTranslate)
                    Case 0 : selectedNode.LineStyle.DashStyle = Drawing2D.DashStyle.Solid
                    Case 1 : selectedNode.LineStyle.DashStyle = Drawing2D.DashStyle.Dash
                    Case 2 : selectedNode.LineStyle.DashStyle = Drawing2D.DashStyle.Dot
                    Case 3 : selectedNode.LineStyle.DashStyle = Drawing2D.DashStyle.DashDot
                    Case 4 : selectedNode.LineStyle.DashStyle = Drawing2D.DashStyle.DashDotDot
                    Case Else : selectedNode.LineStyle.DashStyle = Drawing2D.DashStyle.Solid
                End Select
                If mDashStyle <> selectedNode.LineStyle.DashStyle Then
                    Me.Diagram.Model.Modified = True
                End If
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try

        End Sub

        ''' <summary>
        ''' Runs before the dash style item is painted. It shows the selected node's current style,
        ''' so the combo reflects the node rather than the last choice. With no node selected, the
        ''' text is left unchanged.
        ''' </summary>
        Private Sub cboBarDashStyle_BeforePopupItemPaint(ByVal sender As Object, ByVal drawItemInfo As PopupItemPaintEventArgs) Handles cboBarDashStyle.BeforePopupItemPaint

            'This method set DashStyle combo box text
            Try
                If Not (selectedNode Is Nothing) Then
                    ' ToString on the enum gives its member name, such as DashDot. It passes
                    ' through the same translation the click handler uses, so the displayed text
                    ' and the lookup text match.
                    Dim dash As String = objTranslation.TranslateNodeDashStyle(selectedNode.LineStyle.DashStyle.ToString())
                    CType(sender, ComboBoxBarItem).TextBoxValue = dash
                End If
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub
#End Region

#Region "Toolbar linewidth_click"

        ''' <summary>
        ''' Shows the selected node's current line width in the text box each time the item is
        ''' painted. With no node selected, the previous text stays.
        ''' </summary>
        Private Sub TextBoxBarItemLineWidth_BeforePopupItemPaint(ByVal sender As Object, ByVal drawItemInfo As PopupItemPaintEventArgs) Handles txtBarLineWidth.BeforePopupItemPaint
            Try
                If Not (Me.selectedNode Is Nothing) Then
                    'Set the line width combobox text
                    CType(sender, Syncfusion.Windows.Forms.Tools.XPMenus.TextBoxBarItem).TextBoxValue = selectedNode.LineStyle.LineWidth.ToString()
                End If
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub

        ''' <summary>
        ''' Applies the typed width to the selected node when the item is clicked. Exits early with
        ''' no node, because the width is read from selectedNode before anything is set.
        ''' </summary>
        Private Sub TextBoxBarItemLineWidth_Click(ByVal sender As Object, ByVal e As EventArgs) Handles txtBarLineWidth.Click
            Try
                'Change Linestyle properties
                If Me.selectedNode Is Nothing Then Exit Sub
                Dim mLineWidth As Single = selectedNode.LineStyle.LineWidth
                If Not (Me.selectedNode Is Nothing) Then
                    ' Val reads only the leading number, with "." as the decimal point, and
                    ' returns 0 when the text starts with no digits. So "2.5px" gives 2.5, "3,5"
                    ' gives 3 and "abc" gives 0, and that value is assigned as is.
                    selectedNode.LineStyle.LineWidth = CSng(Val(txtBarLineWidth.TextBoxValue))
                End If
                ' As with the dash style, the model is flagged modified only when the width
                ' actually changed. Typing the current width again has no effect on the flag.
                If mLineWidth <> selectedNode.LineStyle.LineWidth Then
                    Me.Diagram.Model.Modified = True
                End If
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub
#End Region

#Region "mnuFillColor_Click"
        'Show the Color picker control
        Private Sub mnuFillColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles biLineColor.Click, biFillColor.Click
            ' Both the line color and the fill color items land here. The picker only becomes
            ' visible at this point; no color is applied. The item's Text is stored so that
            ' SetPickedColor, which runs later from the picker's events, knows which of the two
            ' items opened it.
            Try
                ColorPickerUIAdv1.Visible = True
                'Remembers the clicked item. Then it is used when the color is selected in Colors Dropdown.
                strSenderType = CType(sender, Syncfusion.Windows.Forms.Tools.XPMenus.BarItem).Text
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub

#End Region

#Region "ColorPickerUIAdv1_Picked event handler"
        'Event handler for the color picker
        Private Sub ColorPickerUIAdv1_Picked(ByVal sender As Object, ByVal args As ColorPickerUIAdv.ColorPickedEventArgs) Handles ColorPickerUIAdv1.Picked
            Try
                ' Picking a color delegates to the shared routine that applies it to the selected
                ' node and closes the picker.
                SetPickedColor()
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub
#End Region

#Region "SetPickedColor"

        ''' <summary>
        ''' Applies the picker's selected color to selectedNode, either as its fill color or its
        ''' line color. Fill is used only when strSenderType equals the translated fill caption and
        ''' the node has a FillStyle property. Otherwise the line color is set whenever a LineStyle
        ''' property exists, so a fill request on a node without FillStyle changes its line color
        ''' instead.
        ''' </summary>
        Private Sub SetPickedColor()
            Try
                Dim objDescriptor As PropertyDescriptorCollection
                Dim propLine As Object

                objDescriptor = TypeDescriptor.GetProperties(selectedNode, False)
                ' Leaves everything unchanged when the node has neither style property. In that
                ' case the picker also stays visible.
                If (objDescriptor Is Nothing) OrElse ((objDescriptor("FillStyle") Is Nothing) AndAlso (objDescriptor("LineStyle") Is Nothing)) Then
                    Exit Sub
                End If
                ' With no color item selected there is nothing to apply. The picker stays open for
                ' another choice.
                If ColorPickerUIAdv1.SelectedItem Is Nothing Then Exit Sub

                ' This compares against BI_FILL_COLOR, the same string TranslateMe puts into
                ' biFillColor.Text. The fill branch therefore matches only when the clicked item's
                ' text equals that caption. Any other text, including the line color caption, goes
                ' on to the line branch.
                If strSenderType = objTranslation.BI_FILL_COLOR AndAlso Not objDescriptor("FillStyle") Is Nothing Then
                    ' The style object is read through its property descriptor and its color set
                    ' on it. No new style is assigned back to the node.
                    propLine = objDescriptor("FillStyle").GetValue(selectedNode)
                    CType(propLine, FillStyle).Color = ColorPickerUIAdv1.SelectedItem.Color

                ElseIf Not objDescriptor("LineStyle") Is Nothing Then
                    propLine = objDescriptor("LineStyle").GetValue(selectedNode)
                    CType(propLine, LineStyle).LineColor = ColorPickerUIAdv1.SelectedItem.Color
                Else
                    Exit Sub
                End If

                ' After a color is applied, the picked item's state is cleared and the picker is
                ' repainted and hidden, so the next color menu click starts from a fresh picker.
                ColorPickerUIAdv1.SelectedItem.State = ColorItemState.None
                ColorPickerUIAdv1.Refresh()
                ColorPickerUIAdv1.Visible = False
                ' Set on every successful apply, even when the new color equals the old one;
                ' unlike the dash style and width handlers, there is no comparison here.
                diagram1.Model.Modified = True

            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub
#End Region

#Region "Translation supports"


        ''' <summary>
        ''' Copies localized strings from objTranslation into the Text and Tooltip of the toolbar,
        ''' menu and popup items. objTranselater refers to the same object as objTranslation, so
        ''' either name yields the same strings. This also sets biFillColor.Text, which is the value
        ''' SetPickedColor compares against to pick the fill branch.
        ''' </summary>
        Private Sub TranslateMe()
            Try
                Dim objTranselater As DDSTranslation
                objTranselater = objTranslation

                biBoldText.Tooltip = objTranslation.BOLD_TEXT
                biItalicText.Tooltip = objTranslation.ITALIC_TEXT
                biUnderlineText.Tooltip = objTranslation.UNDER_LINE_TEXT
                biAlignTextLeft.Tooltip = objTranslation.ALIGN_TEXT_LEFT
                biCenterText.Tooltip = objTranslation.CENTER_TEXT
                biAlignTextRight.Tooltip = objTranslation.ALIGN_TEXT_RIGHT
                cbiFontFamily.Tooltip = objTranslation.FONT_FAMILY
                cbiFontSize.Tooltip = objTranslation.FONT_SIZE
                biTextColor.Tooltip = objTranslation.TEXT_COLOR
                biSuperscript.Tooltip = objTranslation.SUPER_SCRIPT
                biSubscript.Tooltip = objTranslation.SUB_SCRIPT
                biUpper.Tooltip = objTranslation.UPPER_TEXT
                biLower.Tooltip = objTranslation.LOWER_TEXT
                biStrikeoutText.Tooltip = objTranslation.STRIKEOUT_TEXT

                biBoldText.Text = objTranselater.BOLD_TEXT
                biItalicText.Text = objTranselater.ITALIC_TEXT
                biUnderlineText.Text = objTranselater.UNDER_LINE_TEXT
                biAlignTextLeft.Text = objTranselater.ALIGN_TEXT_LEFT
                biCenterText.Text = objTranselater.CENTER_TEXT
                biAlignTextRight.Text = objTranselater.ALIGN_TEXT_RIGHT
                cbiFontFamily.Text = objTranselater.FONT_FAMILY
                cbiFontSize.Text = objTranselater.FONT_SIZE
                biTextColor.Text = objTranselater.TEXT_COLOR
                biSuperscript.Text = objTranselater.SUPER_SCRIPT
                biSubscript.Text = objTranselater.SUB_SCRIPT
                biUpper.Text = objTranselater.UPPER_TEXT
                biLower.Text = objTranselater.LOWER_TEXT
                biStrikeoutText.Text = objTranselater.STRIKEOUT_TEXT


                biSelect.Tooltip = objTranslation.SELECT_DRAW
                biLine.Tooltip = objTranslation.LINE_DRAW
                biRectangle.Tooltip = objTranslation.RECTANGLE_DRAW
                biEllipse.Tooltip = objTranslation.ELLIPSE_DRAW
                biText.Tooltip = objTranslation.TEXT_DRAW
                biPolyline.Tooltip = objTranslation.POLYLINE_DRAW
                biPolygon.Tooltip = objTranslation.POLYGON_DRAW
                biSpline.Tooltip = objTranslation.SPLINE_DRAW
                biBezier.Tooltip = objTranslation.BEZIER_DRAW
                biCurve.Tooltip = objTranslation.CURVE_DRAW
                biClosedCurve.Tooltip = objTranslation.CLOSED_CURVE
                biImage.Tooltip = objTranslation.IMAGE_DRAW

                biRichText.Tooltip = objTranslation.RICH_TEXT
                biRoundRect.Tooltip = objTranslation.ROUND_RECT


                biSelect.Text = objTranselater.SELECT_DRAW
                biLine.Text = objTranselater.LINE_DRAW
                biRectangle.Text = objTranselater.RECTANGLE_DRAW
                biEllipse.Text = objTranselater.ELLIPSE_DRAW
                biText.Text = objTranselater.TEXT_DRAW
                biPolyline.Text = objTranselater.POLYLINE_DRAW
                biPolygon.Text = objTranselater.POLYGON_DRAW
                biSpline.Text = objTranselater.SPLINE_DRAW
                biBezier.Text = objTranselater.BEZIER_DRAW
                biCurve.Text = objTranselater.CURVE_DRAW
                biClosedCurve.Text = objTranselater.CLOSED_CURVE
                biImage.Text = objTranselater.IMAGE_DRAW

                biRichText.Text = objTranselater.RICH_TEXT
                biRoundRect.Text = objTranselater.ROUND_RECT

                biItemLink.Tooltip = objTranslation.ITEM_LINK
                biOrthogonalLink.Tooltip = objTranslation.ORTHOGONAL_LINK
                biDirectedLink.Tooltip = objTranslation.DIRECTED_LINK

                biItemLink.Text = objTranselater.ITEM_LINK
                biOrthogonalLink.Text = objTranselater.ORTHOGONAL_LINK
                biDirectedLink.Text = objTranselater.DIRECTED_LINK

                biNudgeUp.Tooltip = objTranslation.NUDGE_UP
                biNudgeDown.Tooltip = objTranslation.NUDGE_DOWN
                biNudgeLeft.Tooltip = objTranslation.NUDGE_LEFT
                biNudgeRight.Tooltip = objTranslation.NUDGE_RIGHT

                biNudgeUp.Text = objTranselater.NUDGE_UP
                biNudgeDown.Text = objTranselater.NUDGE_DOWN
                biNudgeLeft.Text = objTranselater.NUDGE_LEFT
                biNudgeRight.Text = objTranselater.NUDGE_RIGHT
                biPan.Text = objTranselater.PAN_VIEW
                biShowGrid.Text = objTranselater.SHOW_GRID
                biSnapToGrid.Text = objTranselater.SNAP_TO_GRID
                biZoom.Text = objTranselater.ZOOM_VIEW
                cbiMagnification.Text = objTranselater.MAGNIFICATION_VIEW
                biPan.Tooltip = objTranslation.PAN_VIEW
                biShowGrid.Tooltip = objTranslation.SHOW_GRID
                biSnapToGrid.Tooltip = objTranslation.SNAP_TO_GRID
                biZoom.Tooltip = objTranslation.ZOOM_VIEW
                cbiMagnification.Tooltip = objTranslation.MAGNIFICATION_VIEW

                ' Undo and redo receive tooltips only; their Text is left as it is.
                biUndo.Tooltip = objTranslation.UNDO_EDIT
                biRedo.Tooltip = objTranslation.REDO_EDIT


                pbiGrouping.Text = objTranselater.PBI_GROUPING
                biGroup.Text = objTranselater.BI_GROUP
                biUngroup.Text = objTranselater.BI_UNGROUP
                pbiGrouping.Tooltip = objTranselater.PBI_GROUPING
                biGroup.Tooltip = objTranselater.BI_GROUP
                biUngroup.Tooltip = objTranselater.BI_UNGROUP

                pbiAlign.Text = objTranselater.PBI_ALIGN
                biAlignLeft.Text = objTranselater.BI_ALIGN_LEFT
                biAlignCenter.Text = objTranselater.BI_ALIGN_CENTER
                biAlignRight.Text = objTranselater.BI_ALIGN_RIGHT
                biAlignTop.Text = objTranselater.BI_ALIGN_TOP
                biAlignMiddle.Text = objTranselater.BI_ALIGN_MIDDLE
                biAlignBottom.Text = objTranselater.BI_ALIGN_BOTTOM
                pbiAlign.Tooltip = objTranselater.PBI_ALIGN
                biAlignLeft.Tooltip = objTranselater.BI_ALIGN_LEFT
                biAlignCenter.Tooltip = objTranselater.BI_ALIGN_CENTER
                biAlignRight.Tooltip = objTranselater.BI_ALIGN_RIGHT
                biAlignTop.Tooltip = objTranselater.BI_ALIGN_TOP
                biAlignMiddle.Tooltip = objTranselater.BI_ALIGN_MIDDLE
                biAlignBottom.Tooltip = objTranselater.BI_ALIGN_BOTTOM

                pbiFlip.Text = objTranselater.PBI_FLIP
                biFlipHorizontal.Text = objTranselater.BI_FLIP_HORIZONTALLY
                biFlipVertical.Text = objTranselater.BI_FLIP_VERTIVALLY
                pbiFlip.Tooltip = objTranselater.PBI_FLIP
                biFlipHorizontal.Tooltip = objTranselater.BI_FLIP_HORIZONTALLY
                biFlipVertical.Tooltip = objTranselater.BI_FLIP_VERTIVALLY

                pbiOrder.Text = objTranselater.PBI_ORDER
                biBringToFront.Text = objTranselater.BI_BRING_TO_FRONT
                biBringForward.Text = objTranselater.BI_BRING_FORWARD
                biSendBackward.Text = objTranselater.BI_SEND_BACKWARD
                biSendToBack.Text = objTranselater.BI_SEND_TO_BACK
                pbiOrder.Tooltip = objTranselater.PBI_ORDER
                biBringToFront.Tooltip = objTranselater.BI_BRING_TO_FRONT
                biBringForward.Tooltip = objTranselater.BI_BRING_FORWARD
                biSendBackward.Tooltip = objTranselater.BI_SEND_BACKWARD
                biSendToBack.Tooltip = objTranselater.BI_SEND_TO_BACK

                pbiRotate.Text = objTranselater.PBI_ROTATE
                biRotate90Clockwise.Text = objTranselater.BI_ROTATE_90_CLOCK_WISE
                biRotate90CounterClockwise.Text = objTranselater.BI_ROTATE_90_COUNTER_CLOCK_WISE
                pbiRotate.Tooltip = objTranselater.PBI_ROTATE
                biRotate90Clockwise.Tooltip = objTranselater.BI_ROTATE_90_CLOCK_WISE
                biRotate90CounterClockwise.Tooltip = objTranselater.BI_ROTATE_90_COUNTER_CLOCK_WISE

                pbiResize.Text = objTranselater.PBI_RESIZE
                biSameWidth.Text = objTranselater.BI_RESIZE_SAME_WIDTH
                biSameHeight.Text = objTranselater.BI_RESIZE_SAME_HEIGHT
                biSameSize.Text = objTranselater.BI_RESIZE_SAME_SIZE
                biSpaceAcross.Text = objTranselater.BI_RESIZE_SPACE_ACROSS
                biSpaceDown.Text = objTranselater.BI_RESIZE_SPACE_DOWN
                pbiResize.Tooltip = objTranselater.PBI_RESIZE
                biSameWidth.Tooltip = objTranselater.BI_RESIZE_SAME_WIDTH
                biSameHeight.Tooltip = objTranselater.BI_RESIZE_SAME_HEIGHT
                biSameSize.Tooltip = objTranselater.BI_RESIZE_SAME_SIZE
                biSpaceAcross.Tooltip = objTranselater.BI_RESIZE_SPACE_ACROSS
                biSpaceDown.Tooltip = objTranselater.BI_RESIZE_SPACE_DOWN

                'popup menu color items

                biFillColor.Text = objTranselater.BI_FILL_COLOR
                ' These two captions are what the color handler stores in strSenderType. If they
                ' were not set here, the fill branch in SetPickedColor would depend on whatever
                ' text the item already had.
                biLineColor.Text = objTranselater.BI_LINE_COLOR

                'Combobox catption
                cboBarDashStyle.Text = objTranselater.CBO_BAR_DASH_STYLE
                ' The dash style and line width items get only their caption text here, without
                ' tooltips. The dash style choices themselves are filled in below.
                txtBarLineWidth.Text = objTranselater.TXT_BAR_LINE_WIDTH

                cboBarDashStyle.Text = objTranselater.CBO_BAR_DASH_STYLE
                Dim i As Integer
                ' The combo's choices are replaced entry by entry only when both lists have the
                ' same length. Otherwise the existing choices stay. The copy keeps the combo in
                ' the same order as DashStyleChoiceList, and the index lookup in
                ' cboBarDashStyle_Click depends on that order.
                If cboBarDashStyle.ChoiceList.Count = objTranselater.DashStyleChoiceList.Count Then
                    For i = 0 To cboBarDashStyle.ChoiceList.Count - 1
                        cboBarDashStyle.ChoiceList(i) = objTranselater.DashStyleChoiceList(i).ToString()
                    Next
                End If
                ' Only the local reference is cleared. objTranslation still refers to the same
                ' object for later use.
                objTranselater = Nothing
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub
#End Region

#Region " Undo / Redo "


        Private Sub biUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biUndo.Click
            Try
                ' Undo is handed to the model's history manager, which decides what gets reverted.
                Diagram.Model.HistoryManager.Undo()
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub

        Private Sub biRedo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles biRedo.Click
            Try
                ' Redo likewise goes through the model's history manager, the counterpart of the
                ' Undo handler above.
                Diagram.Model.HistoryManager.Redo()
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub

#End Region

#Region "Selectind style "

        ''' <summary>
        ''' A plain click on the picker also runs SetPickedColor, so both Picked and Click can apply
        ''' a color. A click with no selected item returns early without changing anything.
        ''' </summary>
        Private Sub ColorPickerUIAdv1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColorPickerUIAdv1.Click
            Try
                SetPickedColor()
            Catch ex As Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Sub
#End Region


    End Class
#End Region

End Namespace
