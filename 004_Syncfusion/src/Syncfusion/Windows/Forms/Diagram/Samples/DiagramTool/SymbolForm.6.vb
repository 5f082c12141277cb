' Toolbar and menu click handlers for the symbol editor form. Each one forwards a single user
' action to the diagram control diagram1, to its Controller, or to the Controller's TextEditor,
' and toggles then mirror the new state back onto the matching bar item. Drawing buttons pass a
' tool name string to SetActiveTool. Text-style toggles first ask CheckTextSelecionNode whether
' there is text to format. UpdateUITextFormatting works in the opposite direction, copying the
' editor's current formatting into the toolbar. Every handler wraps its work in the same
' Try/Catch, which records the failing method's name in the shared ddsErrContext field and reports
' the exception through objComOper.SendErrorToAm5 instead of letting it reach the caller.
#Region " Namespaces "

Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary


Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.TextElement
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Tools.Enums
Imports Syncfusion.Windows.Forms.Tools.XPMenus
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports Syncfusion.Windows.Forms.Diagram.Samples.Controls
Imports Syncfusion.Windows.Forms.Diagram.Rules

#End Region


Namespace Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool

	Partial Public Class SymbolForm
		Inherits Form

#Region " Events "

		'*******************************************************************************************
		'Diagram Tools
		'******************************************************************************************

		Private Sub LineToolActivate(ByVal sender As Object, ByVal e As EventArgs) Handles biLine.Click
			Try
				' The string must match a tool name that SetActiveTool accepts, and the same
				' applies to every tool handler below. The casing used here, such as PolyLineTool,
				' is kept as it stands.
				SetActiveTool("LineTool")
			Catch ex As Exception
				' This error pattern repeats in every handler here. ddsErrContext is overwritten
				' with the prefix plus the running method's name, here LineToolActivate, so the
				' report identifies which handler failed. Because it is a shared field, it keeps
				' only the latest context written.
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				' Marshal.GetHRForException turns the exception into an HRESULT, which is sent as
				' a decimal string (failure codes come out negative) along with the message
				' prefixed by Fatal Error:. The exception is then swallowed, so a failed click
				' simply has no further effect.
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub RectangleToolActivate(ByVal sender As Object, ByVal e As EventArgs) Handles biRectangle.Click
			Try
				SetActiveTool("RectangleTool")
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub EllipseToolActivate(ByVal sender As Object, ByVal e As EventArgs) Handles biEllipse.Click
			Try
				SetActiveTool("EllipseTool")
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub PolygonToolActivate(ByVal sender As Object, ByVal e As EventArgs) Handles biPolygon.Click
			Try
				SetActiveTool("PolygonTool")
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub PolylineToolActivate(ByVal sender As Object, ByVal e As EventArgs) Handles biPolyline.Click
			Try
				SetActiveTool("PolyLineTool")
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub TextToolActivate(ByVal sender As Object, ByVal e As EventArgs) Handles biText.Click
			Try
				SetActiveTool("TextTool")
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		''' <summary>
		''' Despite the method name, this handler is wired to biSpline and activates SplineTool.
		''' </summary>
		Private Sub ArcToolActivate(ByVal sender As Object, ByVal e As EventArgs) Handles biSpline.Click
			Try
				SetActiveTool("SplineTool")
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub RoundedRectangleToolActivate(ByVal sender As Object, ByVal e As EventArgs) Handles biRoundRect.Click
			Try
				SetActiveTool("RoundRectTool")
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub CurveToolActivate(ByVal sender As Object, ByVal e As EventArgs) Handles biCurve.Click
			Try
				SetActiveTool("CurveTool")
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub ClosedCurveToolActivate(ByVal sender As Object, ByVal e As EventArgs) Handles biClosedCurve.Click
			Try
				SetActiveTool("ClosedCurveTool")
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub RichTextToolActivate(ByVal sender As Object, ByVal e As EventArgs) Handles biRichText.Click
			Try
				SetActiveTool("RichTextTool")
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub SelectToolActivate(ByVal sender As Object, ByVal e As EventArgs) Handles biSelect.Click
			Try
				SetActiveTool("SelectTool")
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub


		''' <summary>
		''' With no Handles clause, this runs only where it is attached as a handler. SelectedItem
		''' is Nothing when the list has no selection, and calling ToString on it then throws, which
		''' the Catch reports.
		''' </summary>
		Private Sub FontFamily_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
			Try
				Dim newName As String = cbiFontFamily.ListBox.SelectedItem.ToString()

				' FamilyName is written only when it differs, so picking the family the editor
				' already uses leaves the editor untouched.
				If diagram1.Controller.TextEditor.FamilyName <> newName Then
					diagram1.Controller.TextEditor.FamilyName = newName
				End If
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub PointSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
			Try
				' SelectedIndex is -1 when nothing is selected; the check below skips that case
				' instead of indexing Items with it.
				Dim zIndex As Integer = cbiFontSize.ListBox.SelectedIndex
				If zIndex >= 0 Then
					' CInt converts the list entry, so an item "12" becomes a point size of 12. A
					' non-numeric entry throws and is reported by the Catch without changing the
					' size. Like FontFamily_SelectedIndexChanged, this has no Handles clause.
					Dim zValue As Integer = CInt(cbiFontSize.ListBox.Items(zIndex))
					diagram1.Controller.TextEditor.PointSize = zValue
				End If
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub barItemBoldText_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biBoldText.Click
			Try
				' When no text is being edited and no TextNode is selected, the toggle does
				' nothing, so the button keeps its previous checked state.
				If CheckTextSelecionNode() = False Then
					Return
				End If

				' The new value inverts the editor's current Bold, not the button's state. If the
				' editor reports False, the text becomes bold and the button is checked, which
				' brings the two back in step even if they had drifted apart.
				Dim isBold As Boolean = Not diagram1.Controller.TextEditor.Bold

				diagram1.Controller.TextEditor.Bold = isBold

				biBoldText.Checked = isBold
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub barItemItalicText_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biItalicText.Click
			Try
				If CheckTextSelecionNode() = False Then
					Return
				End If

				' This uses the same read, invert, write back and mirror sequence as bold, applied
				' to Italic and biItalicText.
				Dim isItalic As Boolean = Not diagram1.Controller.TextEditor.Italic
				diagram1.Controller.TextEditor.Italic = isItalic
				biItalicText.Checked = isItalic
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub barItemUnderlineText_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biUnderlineText.Click
			Try
				If CheckTextSelecionNode() = False Then
					Return
				End If

				' This is the same toggle scheme for Underline, with biUnderlineText following the
				' editor's new value.
				Dim isUnderline As Boolean = Not diagram1.Controller.TextEditor.Underline
				diagram1.Controller.TextEditor.Underline = isUnderline
				biUnderlineText.Checked = isUnderline
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub barItemStrikeoutText_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biStrikeoutText.Click
			Try
				If CheckTextSelecionNode() = False Then
					Return
				End If

				' This is the same toggle scheme for Strikeout, with biStrikeoutText following the
				' editor's new value.
				Dim isStrikeOut As Boolean = Not diagram1.Controller.TextEditor.Strikeout
				diagram1.Controller.TextEditor.Strikeout = isStrikeOut
				biStrikeoutText.Checked = isStrikeOut

			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		''' <summary>
		''' Decides whether the style toggles may act. It returns True when the TextEditor is in
		''' edit mode; otherwise it returns True only if at least one selected node is a TextNode. A
		''' missing Controller, a Nothing or empty selection list, or any exception all yield False.
		''' </summary>
		Private Function CheckTextSelecionNode() As Boolean
			Try
				Dim res As Boolean = False
				If diagram1.Controller Is Nothing Then
					Return res
				Else
					If diagram1.Controller.TextEditor.IsEditing Then
						res = True
					Else
						' The cast assumes diagram1.Controller is a Controller. If it is another
						' kind of DiagramController, CType throws and control ends at the final
						' Return False after the error is reported.
						Dim nodes As NodeCollection = CType(diagram1.Controller, Controller).SelectionList
						If Nothing IsNot nodes Then
							' The scan stops at the first TextNode, so one text node among several
							' selected shapes is enough to return True.
							For Each node As INode In nodes
								If TypeOf node Is TextNode Then
									res = True
									Exit For
								End If
							Next
						End If
					End If
					Return res
				End If
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
			' This line is reached only after an exception has been reported, since both paths
			' inside the Try return directly.
			Return False
		End Function

		Private Sub barItemTextColor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biTextColor.Click
			Try
				' The dialog opens preset to the editor's current colour, so choosing Cancel
				' leaves the text colour exactly as it was.
				Dim colorDlg As New ColorDialog
				colorDlg.Color = diagram1.Controller.TextEditor.TextColor
				If colorDlg.ShowDialog(Me) = DialogResult.OK Then
					diagram1.Controller.TextEditor.TextColor = colorDlg.Color
				End If
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub barItemLower_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biLower.Click
			Try
				' The character offset moves down one step per click. This code applies no bound,
				' so from an offset of 0 a click writes -1.
				Dim currentPos As Integer = diagram1.Controller.TextEditor.CharOffset
				currentPos -= 1
				diagram1.Controller.TextEditor.CharOffset = currentPos
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub barItemUpper_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biUpper.Click
			Try
				' This mirrors barItemLower_Click: each click raises CharOffset by one, for
				' example from 2 to 3, again with no bound applied here.
				Dim currentPos As Integer = diagram1.Controller.TextEditor.CharOffset
				currentPos += 1
				diagram1.Controller.TextEditor.CharOffset = currentPos
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		''' <summary>
		''' This only delegates to UpdateUITextFormatting, so the toolbar refresh logic lives in one
		''' place. It has no Handles clause, so it runs only where it is attached as a handler.
		''' </summary>
		Private Sub FormatChanged(ByVal sender As Object, ByVal e As EventArgs)
			Try
				UpdateUITextFormatting()
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		''' <summary>
		''' Copies the TextEditor's formatting into the toolbar, the opposite direction from the
		''' click handlers. When there is no controller or text editor it returns early, and the
		''' toolbar keeps whatever it showed before.
		''' </summary>
		Private Sub UpdateUITextFormatting()
			Try
				Dim diagramController As DiagramController = diagram1.Controller
				If Nothing Is diagramController OrElse Nothing Is diagramController.TextEditor Then
					Return
				End If

				cbiFontFamily.TextBoxValue = diagramController.TextEditor.FamilyName
				biBoldText.Checked = diagramController.TextEditor.Bold
				biItalicText.Checked = diagramController.TextEditor.Italic
				biUnderlineText.Checked = diagramController.TextEditor.Underline

				Dim pointSize As Single = diagramController.TextEditor.PointSize
				' A point size of 0 is shown as an empty box rather than "0". Any other size is
				' written with Single.ToString, so 12 shows as "12", and a fractional size is
				' formatted using the current culture.
				If pointSize = 0 Then
					cbiFontSize.TextBoxValue = String.Empty
				Else
					cbiFontSize.TextBoxValue = pointSize.ToString()
				End If

				biStrikeoutText.Checked = diagramController.TextEditor.Strikeout
				biSubscript.Checked = diagramController.TextEditor.Subscript
				biSuperscript.Checked = diagramController.TextEditor.Superscript

				Dim currentHorizontalAlignment As StringAlignment = diagramController.TextEditor.HorizontalAlignment

				' StringAlignment has only Near, Center and Far, so every value the editor reports
				' selects one of the three text-alignment items through CurrentAlignment.
				Select Case currentHorizontalAlignment
					Case StringAlignment.Near
						CurrentAlignment = biAlignTextLeft
					Case StringAlignment.Center
						CurrentAlignment = biCenterText
					Case StringAlignment.Far
						CurrentAlignment = biAlignTextRight
				End Select
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub barItemAlignTextLeft_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biAlignTextLeft.Click
			Try
				' Alignment is applied without the CheckTextSelecionNode guard that the style
				' toggles use. The three buttons are then set so that exactly one of them is
				' checked.
				diagram1.Controller.TextEditor.HorizontalAlignment = StringAlignment.[Near]
				biAlignTextLeft.Checked = True
				biCenterText.Checked = False
				biAlignTextRight.Checked = False
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub barItemCenterText_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biCenterText.Click
			Try
				' Center alignment is set, and biCenterText becomes the single checked alignment
				' button.
				diagram1.Controller.TextEditor.HorizontalAlignment = StringAlignment.Center
				biCenterText.Checked = True
				biAlignTextLeft.Checked = False
				biAlignTextRight.Checked = False
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub barItemAlignTextRight_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biAlignTextRight.Click
			Try
				' Far alignment is set, and biAlignTextRight becomes the single checked alignment
				' button.
				diagram1.Controller.TextEditor.HorizontalAlignment = StringAlignment.Far
				biAlignTextRight.Checked = True
				biAlignTextLeft.Checked = False
				biCenterText.Checked = False
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		'******************************************************************************************
		'Diagram Alignment
		'******************************************************************************************


		Private Sub barItemAlignLeft_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biAlignLeft.Click, mnuAlgnLeft.Click
			Try
				' This handler serves both the toolbar item and its menu item, so both entry
				' points run identical code. The alignment itself is done entirely by
				' diagram1.AlignLeft, and the handlers that follow use the same scheme for the
				' other edges.
				diagram1.AlignLeft()
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub barItemAlignCenter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biAlignCenter.Click, mnuAlgnCenter.Click
			Try
				' Both entry points defer to diagram1.AlignCenter; any failure is reported like
				' the others.
				diagram1.AlignCenter()
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub barItemAlignRight_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biAlignRight.Click, mnuAlgnRight.Click
			Try
				diagram1.AlignRight()
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub barItemAlignTop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biAlignTop.Click, mnuAlgnTop.Click
			Try
				diagram1.AlignTop()
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub barItemAlignMiddle_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biAlignMiddle.Click, mnuAlgnMiddle.Click
			Try
				' Both entry points defer to diagram1.AlignMiddle; any failure is reported like
				' the others.
				diagram1.AlignMiddle()
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub barItemAlignBottom_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biAlignBottom.Click, mnuAlgnBottom.Click
			Try
				diagram1.AlignBottom()
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub


		'******************************************************************************************
		'Diagram Distribute grouping
		'******************************************************************************************

		Private Sub barItemGroup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biGroup.Click, mnuGGroup.Click
			Try
				' Group and UnGroup are called on Controller, so diagram1.Controller is cast
				' first. A controller of another type makes the cast throw, and the click is
				' reported rather than grouping anything.
				CType(diagram1.Controller, Controller).Group()
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub barItemUngroup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biUngroup.Click, mnuGUngroup.Click
			Try
				' This is the same cast as in barItemGroup_Click, followed by UnGroup.
				CType(diagram1.Controller, Controller).UnGroup()
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub


		Private Sub mnuLayout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuLayout.Click
			Try
				' A new LayoutDialog is built for Me.Diagram on every click and opened with Show,
				' which is modeless. The form therefore stays usable, and repeated clicks open
				' separate dialogs.
				Dim aboutBox As New Global.Syncfusion.Windows.Forms.Diagram.Controls.LayoutDialog(Me.Diagram)
				aboutBox.Show()
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub


		Private Sub barItemSpaceAcross_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biSpaceAcross.Click, mnuRsSpaseAcross.Click
			Try
				' Like the alignment handlers, each spacing and sizing command is reachable from a
				' toolbar item and a menu item. Each one defers entirely to the matching diagram1
				' method.
				diagram1.SpaceAcross()
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub barItemSpaceDown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biSpaceDown.Click, mnuRsSpaceDown.Click
			Try
				' The vertical counterpart of SpaceAcross, handled by diagram1.SpaceDown.
				diagram1.SpaceDown()
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub


		Private Sub barItemSameWidth_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biSameWidth.Click, mnuRsSameWidth.Click
			Try
				' Width equalisation is done wholly by diagram1.SameWidth; this handler adds only
				' the error reporting.
				diagram1.SameWidth()
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub barItemSameHeight_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biSameHeight.Click, mnuRsSameHeight.Click
			Try
				' Height equalisation is done wholly by diagram1.SameHeight; this handler adds
				' only the error reporting.
				diagram1.SameHeight()
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

		Private Sub barItemSameSize_Click(ByVal sender As Object, ByVal e As EventArgs) Handles biSameSize.Click, mnuRsSameSize.Click
			Try
				' This combines both dimensions through diagram1.SameSize, with failures reported
				' like every other handler here.
				diagram1.SameSize()
			Catch ex As Exception
				ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod.Name
				objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
			End Try
		End Sub

#End Region

	End Class
End Namespace
