' Runs the symbol-editing form, which shows a Syncfusion diagram bound to the shared document
' model. The constructor registers a bitmap tool, hooks the tool-activated, text-format-changed
' and application-idle events, and fills the font family and size drop-downs. The properties
' expose the diagram and a file name that also sets the caption. They find the property editor on
' the MDI parent and keep one checked toolbar item each for alignment and for the active tool.
' Failures are caught and sent through objComOper.SendErrorToAm5, tagged with a context string
' that ends in the failing member's name.
#Region "NameSpaces"
Imports System.IO
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Tools.XPMenus
Imports Syncfusion.Diagram
Imports System.Collections
#End Region

Namespace Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool
	Partial Public Class SymbolForm
		Inherits System.Windows.Forms.Form

#Region "Member Variables"

		#Region "Document member variables"
		#End Region 'Document member variables
		#Region "Designer generated code"

		' Required by the Windows Form Designer

	#End Region 'Designer generated code
		''' <summary>
		''' Prefix shared by every error report from this form; each catch block appends its own
		''' member name to it.
		''' </summary>
		Private messageWELDAVIKErrContext As String
		''' <summary>
		''' Holds the full context of the latest reported failure and is overwritten on each one.
		''' </summary>
		Private weldavikErrContext As String
	#End Region 'Member Variables

	#Region "Field"

	#End Region

	#Region "Constructor"

		Public Sub New(ByVal inObjTranslation As WELDAVIKTranslation, ByVal inObjSymbol As WELDAVIKSymbol)

			Try
				' Builds the prefix as assembly name, "_Version_", version, "_", the form's
				' ToString text and a closing "_". A failure in the constructor then reports that
				' prefix followed by "New".
				messageWELDAVIKErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & Me.ToString & "_"
				messageDDSErrContext = messageWELDAVIKErrContext
				' Taken from frmMain before any other setup so that the catch blocks below have a
				' reporter; if it is still Nothing when something fails, the constructor rethrows
				' instead.
				objComOper = frmMain.objComOper

				' This call is required by the Windows Form Designer.
				InitializeComponent()

				' Add any initialization after the InitializeComponent() call

				diagram1.Controller.RegisterTool(New WELDAVIKBitmapTool(diagram1.Controller))
				objSymbol = inObjSymbol
				objTranslation = inObjTranslation
				diagram1.Model = document
				' The cast assumes the viewer's event sink is a DiagramViewerEventSink; any other
				' type throws here and goes to the catch block.
				AddHandler (CType(diagram1.EventSink, Syncfusion.Windows.Forms.Diagram.DiagramViewerEventSink)).ToolActivated, AddressOf Me.SymbolDiagram_ToolActivated

				' Must follow InitializeComponent, because it fills cbiFontFamily and cbiFontSize,
				' which the designer code creates.
				LoadFontSelections()
				AddHandler diagram1.Controller.TextEditor.FormatChanged, AddressOf Me.FormatChanged

				' Application.Idle fires each time the message queue empties, so the handler runs
				' often rather than once.
				AddHandler System.Windows.Forms.Application.Idle, AddressOf Me.Application_Idle
			Catch ex As Exception
				' Guards against Nothing because a failure may occur before the prefix above has
				' been assigned.
				weldavikErrContext = If((messageWELDAVIKErrContext IsNot Nothing), messageWELDAVIKErrContext, "") & System.Reflection.MethodBase.GetCurrentMethod().Name
				If objComOper IsNot Nothing Then
					objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
				Else
					Throw
				End If
			End Try

		End Sub

	#End Region

	#Region "Font selections"

			Private Sub LoadFontSelections()
			Dim pointSize As Integer()
			Dim familyHash As ListBox
			Try
				'Load different FontFamily.
				cbiFontFamily.ListBox = New ListBox()
				' Adds one entry per installed font family, in the order FontFamily.Families
				' returns them.
				For Each fam As System.Drawing.FontFamily In System.Drawing.FontFamily.Families
					cbiFontFamily.ListBox.Items.Add(fam.Name)
				Next fam

				AddHandler cbiFontFamily.ListBox.SelectedIndexChanged, AddressOf Me.FontFamily_SelectedIndexChanged
				'Load disfferent FontSize.
				familyHash = New ListBox()
				' A fixed list of sizes; they are added as Integer values, so the size list holds
				' numbers rather than text.
				pointSize = New Integer() {8, 9, 10, 11, 12, 14, _
					16, 18, 20, 22, _
					24, 26, 28, 36, _
					48, 72}
				For Each size As Integer In pointSize
					familyHash.Items.Add(size)
				Next size

				cbiFontSize.ListBox = familyHash


				AddHandler cbiFontSize.ListBox.SelectedIndexChanged, AddressOf Me.PointSize_SelectedIndexChanged
			Catch ex As Exception
				weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
				objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
			End Try
		End Sub
	#End Region

	#Region "Disposing SymbolForm"
		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			Try
				' Designer components are released only on an explicit Dispose, not during
				' finalization.
				If disposing AndAlso components IsNot Nothing Then
						components.Dispose()
					End If
					MyBase.Dispose(disposing)
			Catch ex As Exception
				Throw

			End Try
		End Sub 'Dispose
		#End Region

	#Region "Property"

		Public ReadOnly Property Diagram() As Syncfusion.Windows.Forms.Diagram.Controls.Diagram
			Get
				Return diagram1
			End Get
		End Property

		Public Property FileName() As String
			Get
				Return fileName_Renamed
			End Get
			Set(ByVal value As String)
				Try
					fileName_Renamed = value
					' Only the bare name is shown in the caption, so a value of
					' "symbols\valve.sym" sets the caption to "valve".
					Me.Text = Path.GetFileNameWithoutExtension(fileName_Renamed)
				Catch ex As Exception
					weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
					objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
				End Try
			End Set
		End Property

		Public ReadOnly Property HasFileName() As Boolean
			Get
				Try
					' Both Nothing and an empty string count as having no file name.
					Return fileName_Renamed IsNot Nothing AndAlso fileName_Renamed.Length > 0
				Catch ex As Exception
					weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
					objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
				End Try
			End Get
		End Property

	'Custom Property to set the active diagram if Active form MDI Child.
		Protected ReadOnly Property PropertyEditor() As PropertyEditor
			Get
				Try
					If Me.MdiParent IsNot Nothing Then
						' IIf evaluates both branches and yields Nothing when the parent is not a
						' frmMain, which the next check handles.
						Dim main As frmMain = CType(IIf(TypeOf Me.MdiParent Is frmMain, Me.MdiParent, Nothing), frmMain)
					If main IsNot Nothing Then
							Return main.PropertyEditor
						End If
					End If

					' Also reached when the form is not an MDI child or its parent is another form
					' type.
					Return Nothing
				Catch ex As Exception
					weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
					objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
					Return Nothing
				End Try
			End Get
		End Property

		Private Property Tools() As Hashtable
			Get
				Try
					' The table is created on first read, so callers get an empty table rather
					' than Nothing unless an error occurs.
					If m_hashControllerTools Is Nothing Then
						m_hashControllerTools = New Hashtable()
					End If
					Return m_hashControllerTools
				Catch ex As Exception
					weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
					objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
					Return Nothing
				End Try
			End Get
			Set
				Try
					' Compares references, so assigning the same table again does nothing.
					If m_hashControllerTools IsNot value Then
						m_hashControllerTools = value
					End If
				Catch ex As Exception
					weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
					objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)

				End Try
			End Set
		End Property


		Private Property CurrentAlignment() As BarItem
			Get
				Return m_biSelectedAlignment
			End Get
			Set
				Try
					' Works like a radio group: the previous item is unchecked and the new one
					' checked. Assigning Nothing clears the selection, and assigning the current
					' item changes nothing.
					If Not value Is m_biSelectedAlignment Then
						If m_biSelectedAlignment IsNot Nothing Then
						m_biSelectedAlignment.Checked = False
					End If

						m_biSelectedAlignment = value

						If m_biSelectedAlignment IsNot Nothing Then
							m_biSelectedAlignment.Checked = True
						End If
					End If
				Catch ex As Exception
					weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
					objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
				End Try
			End Set
		End Property

		Private Property ActiveToolBarItem() As BarItem
			Get
				Return m_BaritemActiveTool
			End Get
			Set
				Try
					If Not value Is m_BaritemActiveTool Then
						If m_BaritemActiveTool IsNot Nothing Then
							m_BaritemActiveTool.Checked = False
						End If

						m_BaritemActiveTool = value
						' Focus goes back to the diagram on every change of active tool, including
						' a change to Nothing, so the canvas keeps taking mouse and key input.
						Me.diagram1.Focus()

						If m_BaritemActiveTool IsNot Nothing Then
							m_BaritemActiveTool.Checked = True
						End If
					End If
				Catch ex As Exception
					weldavikErrContext = messageWELDAVIKErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
					objComOper.SendErrorToAm5(System.Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)

				End Try
			End Set
		End Property

	#End Region

	End Class 'SymbolForm
End Namespace 'Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool
