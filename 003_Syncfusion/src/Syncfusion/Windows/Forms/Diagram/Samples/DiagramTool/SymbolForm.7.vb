' Connects the symbol form's toolbar and menu items to the diagram control diagram2. The actions
' cover rotating, flipping, choosing a drawing tool, formatting text, aligning nodes and grouping.
' Most handlers make one call on diagram2, its Controller or its TextEditor, then set the Checked
' state of the matching bar items so the toolbar shows the editor's state. UpdateUITextFormatting
' works the other way: it reads the text editor's formatting back into the controls, and
' FormatChanged only forwards to it. Every method catches its own exceptions, builds an error
' context from messageDDSErrContext plus the running method's name, and sends it with the
' exception's HRESULT to objComOper.SendErrorToAm5, so no error reaches the caller while
' objComOper is set.
Imports Syncfusion.Diagram.Base 
Imports Syncfusion.Diagram.Utility
Imports Syncfusion.Diagram.Windows.UIAdapters 

Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports Syncfusion.Diagram.Utility.Windows
Imports Syncfusion.Diagram.Windows
Imports Syncfusion.Scripting.Windows
Imports Syncfusion.Windows.Forms.Diagram.Events

Namespace Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool

	Partial Public Class SymbolForm
		Inherits System.Windows.Forms.Form


#Region "Item Click Event"

		''' <summary>
		''' Handles both the toolbar item and the menu item, so the two stay in step; -90 turns the
		''' target counter-clockwise, as the second handled item's name says.
		''' </summary>
		Private Sub barItemRotateLeft_Click(ByVal sender As Object, ByVal e As EventArgs) Handles barItemRotateLeft.Click, biRotate90CounterClockwise.Click
			Try
				' The sign of the argument sets the direction: this handler passes -90 and the
				' clockwise handler below passes +90, so one click of each returns to the start.
				diagram2.Rotate(-90)
			Catch ex As Exception
				' Reflection supplies the handler's own name, so the reported context shows which
				' handler failed without a hand-written string per method; messageDDSErrContext is
				' the fixed prefix.
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				' Marshal.GetHRForException turns the exception into an HRESULT integer, which is
				' sent as text together with the message. Nothing is rethrown, so the click ends
				' quietly after the report.
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		''' <summary>
		''' Mirror of the handler above with +90. The toolbar button and the menu item both fire it.
		''' </summary>
		Private Sub barItemRotateRight_Click(ByVal sender As Object, ByVal e As EventArgs) Handles barItemRotateRight.Click, biRotate90Clockwise.Click
			Try
				diagram2.Rotate(90)
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		''' <summary>
		''' Calls FlipVertical on diagram2. Both the toolbar item and the menu item are routed here.
		''' </summary>
		Private Sub barItemFlipVertical_Click(ByVal sender As Object, ByVal e As EventArgs) Handles barItemFlipVertical.Click, biFlipVertically.Click
			Try
				diagram2.FlipVertical()
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		''' <summary>
		''' Calls FlipHorizontal on diagram2. The handled toolbar item is spelled
		''' barItemFlipHorizental, and any rename must keep the Handles clause matching the declared
		''' field.
		''' </summary>
		Private Sub barItemFlipHorizontal_Click(ByVal sender As Object, ByVal e As EventArgs) Handles barItemFlipHorizental.Click, biFlipHorizontally.Click
			Try
				diagram2.FlipHorizontal()
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		''' <summary>
		''' Runs both flips one after the other on Me.Diagram rather than on diagram2. If the first
		''' flip throws, the second is skipped and the catch reports the error, so the shape may be
		''' left flipped on one axis only.
		''' </summary>
		Private Sub mnuFlipBoth_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biFlipBoth.Click
			Try
				Me.Diagram.FlipHorizontal()
				Me.Diagram.FlipVertical()
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		''' <summary>
		''' Chooses a drawing tool by passing its name as a string to SetActiveTool. Here it is
		''' "DDSBitmapTool", and the string must match a tool name exactly.
		''' </summary>
		Private Sub barItemImage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biImage.Click
			Try
				Me.SetActiveTool("DDSBitmapTool")
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		''' <summary>
		''' Like the other tool handlers, this only switches the active tool by name. Drawing
		''' happens later through mouse input to that tool.
		''' </summary>
		Private Sub BezierToolActivate(ByVal sender As Object, ByVal e As EventArgs) Handles biBezier.Click
			Try
				Me.SetActiveTool("BezierTool")
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub LineToolActivate(ByVal sender As Object, ByVal e As EventArgs) Handles biLine.Click
			Try
				Me.SetActiveTool("LineTool")
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub RectangleToolActivate(ByVal sender As Object, ByVal e As EventArgs) Handles biRectangle.Click
			Try
				Me.SetActiveTool("RectangleTool")
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub EllipseToolActivate(ByVal sender As Object, ByVal e As EventArgs) Handles biEllipse.Click
			Try
				Me.SetActiveTool("EllipseTool")
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub PolygonToolActivate(ByVal sender As Object, ByVal e As EventArgs) Handles biPolygon.Click
			Try
				Me.SetActiveTool("PolygonTool")
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub PolylineToolActivate(ByVal sender As Object, ByVal e As EventArgs) Handles biPolyline.Click
			Try
				' "PolyLineTool" is written with a capital L in the middle, unlike the handler's
				' name, so it must be kept as written.
				Me.SetActiveTool("PolyLineTool")
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub TextToolActivate(ByVal sender As Object, ByVal e As EventArgs) Handles biText.Click
			Try
				Me.SetActiveTool("TextTool")
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		''' <summary>
		''' Despite the handler's name, it is wired to biSpline and activates "SplineTool".
		''' </summary>
		Private Sub ArcToolActivate(ByVal sender As Object, ByVal e As EventArgs) Handles biSpline.Click
			Try
				Me.SetActiveTool("SplineTool")
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try

		End Sub

		''' <summary>
		''' Activates "RoundRectTool" for the biRoundRect item.
		''' </summary>
		Private Sub RoundedRectangleToolActivate(ByVal sender As Object, ByVal e As EventArgs) Handles biRoundRect.Click
			Try
				Me.SetActiveTool("RoundRectTool")
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub CurveToolActivate(ByVal sender As Object, ByVal e As EventArgs) Handles biCurve.Click
			Try
				Me.SetActiveTool("CurveTool")
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub ClosedCurveToolActivate(ByVal sender As Object, ByVal e As EventArgs) Handles biClosedCurve.Click
			Try
				Me.SetActiveTool("ClosedCurveTool")
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub RichTextToolActivate(ByVal sender As Object, ByVal e As EventArgs) Handles biRichText.Click
			Try
				Me.SetActiveTool("RichTextTool")
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		''' <summary>
		''' Unchecks the zoom and pan buttons and checks select before switching the tool, so only
		''' one of the three mode buttons is checked at a time.
		''' </summary>
		Private Sub biSelect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biSelect.Click
			Try
				Me.biZoom.Checked = False
				Me.biSelect.Checked = True
				Me.biPan.Checked = False
				Me.SetActiveTool("SelectTool")
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try

		End Sub
#End Region

#Region "Format ComboBox Event"

		''' <summary>
		''' Without a Handles clause, this runs only when it is attached as a handler with
		''' AddHandler.
		''' </summary>
		Private Sub FontFamily_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
			Try
				Dim fontFamilyName As String

				' If no item is selected, SelectedItem is Nothing and ToString throws. The catch
				' block then reports the error and the editor is left unchanged.
				fontFamilyName = cbiFontFamily.ListBox.SelectedItem.ToString()
				' The family is written only when it differs, so picking the current family again
				' does not set the editor's property.
				If diagram2.Controller.TextEditor.FamilyName <> fontFamilyName Then
					diagram2.Controller.TextEditor.FamilyName = fontFamilyName
				End If
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub
		''' <summary>
		''' Also has no Handles clause. It reads the chosen size from the list box's items, not from
		''' the text box.
		''' </summary>
		Private Sub PointSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
			Try
				Dim index As Integer = cbiFontSize.ListBox.SelectedIndex

				' SelectedIndex is -1 when nothing is selected, and in that case the handler does
				' nothing.
				If index >= 0 Then

					' CInt converts the list item, for example the item "12" becomes 12. An item
					' that cannot be converted throws and is reported by the catch block.
					Dim pSize As Integer = CInt(cbiFontSize.ListBox.Items(index))
					diagram2.Controller.TextEditor.PointSize = pSize
				End If
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try

		End Sub

		''' <summary>
		''' Acts only when there is text to format, as decided by CheckTextSelecionNode. It then
		''' flips the editor's Bold flag and shows the new value on the button.
		''' </summary>
		Private Sub barItemBoldText_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biBoldText.Click
			Try
				Dim isBold As Boolean

				If CheckTextSelecionNode() = False Then
					Exit Sub
				End If

				' The new state comes from the editor, not from the button. If Bold is False,
				' isBold becomes True, the editor is set bold and the button is checked, even if
				' the button was out of step before.
				isBold = Not diagram2.Controller.TextEditor.Bold
				diagram2.Controller.TextEditor.Bold = isBold
				biBoldText.Checked = isBold

			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try

		End Sub

		''' <summary>
		''' Same toggle pattern as bold, applied to Italic and biItalicText.
		''' </summary>
		Private Sub barItemItalicText_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biItalicText.Click
			Try
				Dim isItalic As Boolean

				If CheckTextSelecionNode() = False Then
					Exit Sub
				End If

				isItalic = Not diagram2.Controller.TextEditor.Italic
				diagram2.Controller.TextEditor.Italic = isItalic
				biItalicText.Checked = isItalic
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		''' <summary>
		''' Same toggle pattern, applied to Underline and biUnderlineText.
		''' </summary>
		Private Sub barItemUnderlineText_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biUnderlineText.Click
			Try
				Dim isUnderline As Boolean

				If CheckTextSelecionNode() = False Then
					Exit Sub
				End If

				isUnderline = Not diagram2.Controller.TextEditor.Underline
				diagram2.Controller.TextEditor.Underline = isUnderline
				biUnderlineText.Checked = isUnderline
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		''' <summary>
		''' Same toggle pattern, applied to Strikeout. Without a text editing session or a selected
		''' TextNode, the click does nothing.
		''' </summary>
		Private Sub barItemStrikeoutText_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biStrikeoutText.Click
			Try
				Dim isStrikeOut As Boolean

				If Me.CheckTextSelecionNode() = False Then
					Exit Sub
				End If
				isStrikeOut = Not Me.diagram2.Controller.TextEditor.Strikeout
				Me.diagram2.Controller.TextEditor.Strikeout = isStrikeOut
				Me.biStrikeoutText.Checked = isStrikeOut

			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		''' <summary>
		''' Returns True if the text editor is editing, or else if any node in the controller's
		''' selection list is a TextNode. Otherwise it returns False.
		''' </summary>
		Private Function CheckTextSelecionNode() As Boolean
			Try
				Dim bean As Boolean = False
				' A missing controller counts as nothing to format, so all four toggle handlers
				' exit early.
				If Me.diagram2.Controller Is Nothing Then
					Return bean
				End If
				' An editing session is enough, and the selection is not looked at.
				If (Me.diagram2.Controller.TextEditor.IsEditing) Then
					bean = True
				Else
					' The cast to Controller gives access to SelectionList. If the controller is
					' of another type, the cast throws and the function returns False through the
					' catch path.
					Dim list As NodeCollection = CType(Me.diagram2.Controller, Controller).SelectionList
					If (Not list Is Nothing) Then
						Dim node As INode
						' Stops at the first TextNode. An empty or Nothing selection leaves bean
						' False.
						For Each node In list
							If TypeOf node Is TextNode Then
								bean = True
								Exit For
							End If
						Next node
					End If
				End If
				Return bean

			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
			' Reached only after an exception has been reported, so any failure is treated as
			' having no text to format.
			Return False
		End Function

		''' <summary>
		''' Opens a color dialog with the editor's current text color already chosen. The color is
		''' applied only on OK, so Cancel leaves the text unchanged.
		''' </summary>
		Private Sub barItemTextColor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biTextColor.Click
			Try

				Dim colorDlg As ColorDialog = New ColorDialog()
				colorDlg.Color = Me.diagram2.Controller.TextEditor.TextColor
				' Passing Me makes the form the dialog's owner, so the dialog is modal to this
				' form.
				If colorDlg.ShowDialog(Me) = DialogResult.OK Then
					Me.diagram2.Controller.TextEditor.TextColor = colorDlg.Color
				End If
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		''' <summary>
		''' Lowers the editor's CharOffset by one step per click, for example 0 becomes -1. The
		''' shown code sets no lower limit.
		''' </summary>
		Private Sub barItemLower_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biLower.Click
			Try
				Dim charoffset As Integer = Me.diagram2.Controller.TextEditor.CharOffset
				charoffset = charoffset - 1
				Me.diagram2.Controller.TextEditor.CharOffset = charoffset

			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		''' <summary>
		''' Counterpart of the lower button: each click adds 1 to CharOffset, so one click of each
		''' restores the value.
		''' </summary>
		Private Sub barItemUpper_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biUpper.Click
			Try
				Dim charoffset As Integer = Me.diagram2.Controller.TextEditor.CharOffset
				charoffset = charoffset + 1
				Me.diagram2.Controller.TextEditor.CharOffset = charoffset

			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		''' <summary>
		''' Refreshes the formatting controls from the text editor. Unlike most handlers, if
		''' objComOper is Nothing it rethrows with Throw, which keeps the original stack trace,
		''' instead of reporting.
		''' </summary>
		Private Sub FormatChanged(ByVal sender As Object, ByVal e As System.EventArgs)
			Try
				UpdateUITextFormatting()
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				If objComOper IsNot Nothing Then
					objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
				Else
					Throw
				End If
			End Try
		End Sub

		''' <summary>
		''' Copies the editor's current formatting into the toolbar: family, bold, italic,
		''' underline, point size, strikeout, subscript, superscript and alignment. The controls
		''' then match whatever text is being edited or is selected.
		''' </summary>
		Private Sub UpdateUITextFormatting()
			Try
				Dim activeController As DiagramController = Me.diagram2.Controller
				' With no controller or no text editor there is nothing to show, so the controls
				' keep their last values.
				If activeController Is Nothing OrElse activeController.TextEditor Is Nothing Then
					Return
				End If
				'Family Name
				Me.cbiFontFamily.TextBoxValue = activeController.TextEditor.FamilyName
				'Bold
				Me.biBoldText.Checked = activeController.TextEditor.Bold
				'Italic
				Me.biItalicText.Checked = activeController.TextEditor.Italic
				'Underline
				Me.biUnderlineText.Checked = activeController.TextEditor.Underline
				'PointSize
				Dim pointSize As Single = activeController.TextEditor.PointSize
				' A point size of 0 is shown as an empty size box rather than "0". Any other value
				' is shown as its Single text, for example 10.5 shows as "10.5".
				If pointSize = 0 Then
					Me.cbiFontSize.TextBoxValue = String.Empty
				Else
					Me.cbiFontSize.TextBoxValue = pointSize.ToString()
				End If
				'Strikeout
				Me.biStrikeoutText.Checked = activeController.TextEditor.Strikeout
				'Subscript
				Me.biSubscript.Checked = activeController.TextEditor.Subscript
				'Superscript
				Me.biSuperscript.Checked = activeController.TextEditor.Superscript

				' Maps each of the three StringAlignment values to its button and stores it in
				' CurrentAlignment. This handler does not set the buttons' Checked flags itself.
				Dim align As StringAlignment = activeController.TextEditor.HorizontalAlignment
				Select Case align
					Case StringAlignment.Near
						Me.CurrentAlignment = Me.biAlignTextLeft
						Exit Select
					Case StringAlignment.Center
						Me.CurrentAlignment = Me.biCenterText
						Exit Select
					Case StringAlignment.Far
						Me.CurrentAlignment = Me.biAlignTextRight
						Exit Select
				End Select

			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				If objComOper IsNot Nothing Then
					objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
				Else
					Throw
				End If
			End Try
		End Sub

		''' <summary>
		''' This field is set by UpdateUITextFormatting to the button that matches the editor's
		''' horizontal alignment.
		''' </summary>
		'Private WithEvents CurrentAlignment As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem

		Private Sub barItemAlignTextLeft_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biAlignTextLeft.Click
			' Sets the editor to left alignment (StringAlignment.Near), then checks the left
			' button and clears the other two by hand, so the three buttons act as one radio
			' group.
			Try
				Me.diagram2.Controller.TextEditor.HorizontalAlignment = StringAlignment.Near

				Me.biAlignTextLeft.Checked = True
				Me.biCenterText.Checked = False
				Me.biAlignTextRight.Checked = False
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		''' <summary>
		''' Same pattern with StringAlignment.Center. Only biCenterText is left checked.
		''' </summary>
		Private Sub barItemCenterText_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biCenterText.Click
			Try
				Me.diagram2.Controller.TextEditor.HorizontalAlignment = StringAlignment.Center

				Me.biCenterText.Checked = True
				Me.biAlignTextLeft.Checked = False
				Me.biAlignTextRight.Checked = False
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		''' <summary>
		''' Same pattern with StringAlignment.Far. Only biAlignTextRight is left checked.
		''' </summary>
		Private Sub barItemAlignTextRight_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biAlignTextRight.Click
			Try
				Me.diagram2.Controller.TextEditor.HorizontalAlignment = StringAlignment.Far

				Me.biAlignTextRight.Checked = True
				Me.biAlignTextLeft.Checked = False
				Me.biCenterText.Checked = False
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub


#Region " AlignTool"


		''' <summary>
		''' Each of the six alignment handlers below serves a barItem and a bi item and makes one
		''' diagram2 call. The other nodes are positioned by the diagram control, not here.
		''' </summary>
		Private Sub barItemAlignLeft_Click(ByVal sender As Object, ByVal e As EventArgs) Handles barItemAlignLeft.Click, biAlignLeft.Click
			Try
				diagram2.AlignLeft()
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		''' <summary>
		''' Calls AlignCenter on diagram2.
		''' </summary>
		Private Sub barItemAlignCenter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles barItemAlignCenter.Click, biAlignCenter.Click
			Try
				diagram2.AlignCenter()
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		''' <summary>
		''' Calls AlignRight on diagram2.
		''' </summary>
		Private Sub barItemAlignRight_Click(ByVal sender As Object, ByVal e As EventArgs) Handles barItemAlignRight.Click, biAlignRight.Click
			Try
				diagram2.AlignRight()
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		''' <summary>
		''' Calls AlignTop on diagram2.
		''' </summary>
		Private Sub barItemAlignTop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles barItemAlignTop.Click, biAlignTop.Click
			Try
				diagram2.AlignTop()
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		''' <summary>
		''' Calls AlignMiddle on diagram2.
		''' </summary>
		Private Sub barItemAlignMiddle_Click(ByVal sender As Object, ByVal e As EventArgs) Handles barItemAlignMiddle.Click, biAlignMiddle.Click
			Try
				diagram2.AlignMiddle()
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		''' <summary>
		''' Calls AlignBottom on diagram2.
		''' </summary>
		Private Sub barItemAlignBottom_Click(ByVal sender As Object, ByVal e As EventArgs) Handles barItemAlignBottom.Click, biAlignBottom.Click
			Try
				diagram2.AlignBottom()
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub


#End Region

		''' <summary>
		''' Groups through the controller after casting it to Controller. A controller of another
		''' type makes the cast throw, and the error is reported.
		''' </summary>
		Private Sub barItemGroup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles barItemGroup.Click, biGroup.Click
			Try
				' The flag is raised only around the Group call and lowered as soon as it returns,
				' so any removal check it relaxes applies to this grouping alone.
				objModel.ShouldRemoveWithoutChecking = True
				' The inner Try/Finally lowers the flag before the outer catch runs, so the model
				' is back to normal even when Group fails and the failure is reported.
				Try
					CType(diagram2.Controller, Controller).Group()
				Finally
					' Runs whether Group returns or throws. Leaving the flag raised would carry
					' the relaxed removal into later edits.
					objModel.ShouldRemoveWithoutChecking = False
				End Try
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub


#End Region


#Region " Declaration Section"

#End Region


	End Class

End Namespace
