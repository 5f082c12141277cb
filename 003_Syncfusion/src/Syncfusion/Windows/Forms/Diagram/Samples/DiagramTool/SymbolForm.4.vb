' Hosts a Syncfusion diagram control for editing the symbols of one map diagram, keeping the
' caller's objects in fields that the rest of the form shares. The constructor stores those
' objects, attaches the document model, sets up scripting and the font pickers, and then
' subscribes to editor, idle and colour-button events. Properties keep toolbar check marks in step
' with the chosen alignment and active tool, expose the diagram and its names, and read the zoom
' percentage from the magnification box. Most members catch exceptions and pass them to
' objComOper.SendErrorToAm5, with a context made of messageDDSErrContext plus the member's name.
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Diagram
Imports System.Data.OleDb
Imports System.Windows.Forms.PropertyGrid
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports System.Runtime.InteropServices

Namespace Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool
Partial Public Class SymbolForm
    Inherits System.Windows.Forms.Form

    Public WithEvents barAlign As Syncfusion.Windows.Forms.Tools.XPMenus.Bar

    Public Sub New(ByRef outObjPositionSymbol As DDSPositionSymbol, ByRef outSaveDiagramButton As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem, ByVal MapPath As String, ByVal inObjIni As DotNetTools.Ini, ByVal inObjTranslation As DDSTranslation, ByVal objMapDiagram As DDSMapDiagram, ByVal outUserID As Long)
        Try
            ' messageDDSErrContext is only assigned further down, so this context uses whatever
            ' value that field held on entry.
            ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
            'Required by the Windows Form Designer
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call

            objTranslation = inObjTranslation
            ' The prefix joins the assembly name, its version and the form's ToString text, and
            ' ends in an underscore so that each method name appended later reads as its own
            ' segment.
            messageDDSErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString() & "_" & Me.ToString() & "_"
            ' The error reporter comes from frmMain, and every catch block in this form calls it,
            ' so it must be in place before any later failure can be reported.
            objComOper = frmMain.objComOper
            ' Diagram returns diagram2, so the bitmap tool is built on the same controller it is
            ' registered with.
            Me.diagram2.Controller.RegisterTool(New DDSBitmapTool(Me.Diagram.Controller))
            objIni = inObjIni
            ' Only the references are copied into fields; the ByRef parameters are never
            ' reassigned, so the caller's variables stay unchanged.
            ObjPositionSymbol2 = outObjPositionSymbol
            prvSaveDiagramButton = outSaveDiagramButton
            prvMapPath = MapPath
            Me.objMapDiagram = objMapDiagram
            userID = outUserID
            '---------- Check if a diagram was passed into this function.  If not then report an error.
            With objMapDiagram
                ' OrElse skips reading DiagramName when the diagram is Nothing. Construction then
                ' goes on, but reading the name below throws, and the catch block reports it, so
                ' the remaining setup does not run.
                If Me.objMapDiagram Is Nothing OrElse .DiagramName Is Nothing Then
                    objComOper.SendErrorToAm5("0", "Diagram name error! ObjMapDiagram or MapDiagramName is Nothing or empty.", ddsErrContext)
                ' An empty name gets the same report as a missing one, and it is still copied into
                ' prvShortDiagramName.
                ElseIf .DiagramName = "" Then
                    objComOper.SendErrorToAm5("0", "Diagram name error! ObjMapDiagram or MapDiagramName is Nothing or empty.", ddsErrContext)
                End If
                prvShortDiagramName = objMapDiagram.DiagramName
                '-----------------------------------------
            End With

            ' diagram2 displays whatever model the document field holds.
            Me.diagram2.Model = document

            InitializeScriptingManager()
            LoadFontSelections()

            AddHandler Me.diagram2.Controller.TextEditor.FormatChanged, AddressOf FormatChanged
            ' Application.Idle is a shared event raised each time the message queue empties, so
            ' Application_Idle runs repeatedly for as long as the application stays idle.
            AddHandler System.Windows.Forms.Application.Idle, AddressOf Application_Idle

            AddHandler Me.biFillColor.Click, AddressOf mnuFillColor_Click
            ' One handler serves both the fill and the line colour buttons; the sender argument
            ' tells which button was clicked.
            AddHandler Me.biLineColor.Click, AddressOf mnuFillColor_Click


        Catch ex As System.Exception
            ' The If fallback covers a failure that happens before messageDDSErrContext is
            ' assigned.
            ddsErrContext = (If(messageDDSErrContext, "")) & System.Reflection.MethodBase.GetCurrentMethod().Name
            ' If the failure comes before objComOper is set, nothing is reported and the exception
            ' is swallowed.
            If Not (objComOper Is Nothing) Then
                ' Marshal.GetHRForException turns the exception into an HRESULT, which is sent as
                ' the error code string.
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End If
        End Try
    End Sub

#Region "Windows Form Designer generated code"

#End Region
    ''' <summary>
    ''' The setter clears the check mark on the previous alignment item and sets it on the new one.
    ''' Assigning the same item does nothing, and assigning Nothing just clears the current check.
    ''' </summary>
    Private Property CurrentAlignment() As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Get
            Return m_biSelectedAlignment

        End Get
        Set(ByVal Value As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem)
            Try
                If Not Value Is m_biSelectedAlignment Then
                    If Not m_biSelectedAlignment Is Nothing Then
                        m_biSelectedAlignment.Checked = False
                    End If
                    m_biSelectedAlignment = Value
                    If Not m_biSelectedAlignment Is Nothing Then
                        m_biSelectedAlignment.Checked = True

                    End If
                End If
            Catch ex As System.Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' The table is created on first read, so the getter returns Nothing only after an exception.
    ''' If Nothing is assigned, the next read creates a fresh empty table.
    ''' </summary>
    Private Property Tools() As Hashtable
        Get
            Try
                If (m_hashControllerTools Is Nothing) Then
                    m_hashControllerTools = New Hashtable
                End If
                Return m_hashControllerTools
            Catch ex As System.Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
                Return Nothing
            End Try

        End Get
        Set(ByVal Value As Hashtable)
            Try
                If (Not m_hashControllerTools Is Value) Then
                    m_hashControllerTools = Value
                End If
            Catch ex As System.Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Set
    End Property
    ''' <summary>
    ''' This behaves like CurrentAlignment, and it also focuses diagram2 so that keyboard input goes
    ''' to the diagram after a toolbar click.
    ''' </summary>
    Private Property ActiveToolBarItem() As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Get
            Return Me.m_BaritemActiveTool
        End Get
        Set(ByVal Value As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem)
            Try
                If Not Value Is m_BaritemActiveTool Then
                    If Not Me.m_BaritemActiveTool Is Nothing Then
                        Me.m_BaritemActiveTool.Checked = False
                    End If
                    Me.m_BaritemActiveTool = Value
                    Me.diagram2.Focus()
                    If Not Me.m_BaritemActiveTool Is Nothing Then
                        Me.m_BaritemActiveTool.Checked = True
                    End If
                End If
            Catch ex As System.Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Set
    End Property
    Public Property MagnificationComboValue() As Integer
        Get
            Try
                ' Removing the percent sign turns "150%" into 150. Text that is not numeric makes
                ' CInt throw; the error is reported and the getter falls through to return 0.
                Return CInt(cbiMagnification.TextBoxValue.Replace("%", ""))
            Catch ex As System.Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Get
        Set(ByVal Value As Integer)
            Try
                ' All formatting of the combo box text is left to UpdateMagnificationComboBox.
                UpdateMagnificationComboBox(Value)
            Catch ex As System.Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' This property only reads prvIsDrawingToolInserted; the flag is set elsewhere.
    ''' </summary>
    Public ReadOnly Property IsDrawingToolSelected() As Boolean
        Get
            Return prvIsDrawingToolInserted
        End Get
    End Property

    Public Property ShortDiagramName() As String
        Get
            Return Me.prvShortDiagramName
        End Get
        Set(ByVal Value As String)
            Me.prvShortDiagramName = Value
        End Set
    End Property

    Public ReadOnly Property Diagram() As Syncfusion.Windows.Forms.Diagram.Controls.Diagram
        Get
            Return Me.diagram2
        End Get
    End Property


    Public Property MapName() As String
        Get
            Return prvMapName
        End Get
        Set(ByVal Value As String)
            prvMapName = Value
            ' Setting the map name also changes the form's caption to that name.
            Text = prvMapName
        End Set
    End Property

    Public ReadOnly Property DiagramHasAMap() As Boolean
        Get
            Try
                ' A name that is Nothing or has zero length means no map, so the result is False.
                If prvMapName Is Nothing OrElse prvMapName.Length <= 0 Then
                    Return False
                Else
                    Return True
                End If
            Catch ex As System.Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            End Try

        End Get
    End Property

    Protected ReadOnly Property PropertyEditor() As Syncfusion.Windows.Forms.Diagram.Controls.PropertyEditor
        Get
            Try
                If Not Me.MdiParent Is Nothing Then
                    ' IIf evaluates both of its arguments, and the TypeOf test picks either the
                    ' parent or Nothing. So an MDI parent that is not frmMain gives Nothing, just
                    ' as a form with no MDI parent does.
                    Dim MDIForm As frmMain = CType(IIf(TypeOf Me.MdiParent Is frmMain, Me.MdiParent, Nothing), frmMain)
                    If Not MDIForm Is Nothing Then
                        Return MDIForm.PropertyEditor
                    End If
                End If
                Return Nothing
            Catch ex As System.Exception
                ddsErrContext = messageDDSErrContext & System.Reflection.MethodBase.GetCurrentMethod().Name
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
                Return Nothing
            End Try
        End Get
    End Property

    Private Sub LoadFontSelections()
        Dim fontFam As System.Drawing.FontFamily
        Try
            'Initilize the List Box 
            cbiFontFamily.ListBox = New ListBox
            'fill font family combo box with all available font family
            For Each fontFam In System.Drawing.FontFamily.Families
                ' Names are added in the order FontFamily.Families returns the installed families.
                cbiFontFamily.ListBox.Items.Add(fontFam.Name)
            Next

            'Add handler for index Changed
            AddHandler cbiFontFamily.ListBox.SelectedIndexChanged, AddressOf FontFamily_SelectedIndexChanged

            'Use only these font sizes
            Dim myFonts As ListBox = New ListBox
            Dim fontSize As Integer
            ' Only these sixteen sizes are offered, and they are stored in the list as Integer
            ' items rather than strings.
            Dim fontSizes() As Integer = {8, 9, 10, 11, 12, 14, 16, 18, 20, 22, 24, 26, 28, 36, 48, 72}

            'load font sizes from out fontsizes array
            For Each fontSize In fontSizes
                myFonts.Items.Add(fontSize)
            Next

            'Initialize the List Box for Font Sizes
            cbiFontSize.ListBox = myFonts
            AddHandler cbiFontSize.ListBox.SelectedIndexChanged, AddressOf PointSize_SelectedIndexChanged
        Catch ex As System.Exception
            ddsErrContext = (If(messageDDSErrContext, "")) & System.Reflection.MethodBase.GetCurrentMethod().Name
            If Not (objComOper Is Nothing) Then
                objComOper.SendErrorToAm5(Marshal.GetHRForException(ex).ToString, "Fatal Error:" & ex.Message, ddsErrContext)
            Else
                ' When there is no reporter, the exception is rethrown to the caller instead of
                ' being swallowed as in the constructor.
                Throw
            End If
        End Try
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The components container is released only on an explicit Dispose call, not during
        ' finalization; the base class is disposed in both cases.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
