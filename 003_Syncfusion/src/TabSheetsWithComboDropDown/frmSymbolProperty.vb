' A property dialog for one diagram symbol; its constructor receives the symbol, the selected
' diagram node, an ini object, a translation object, the diagram control, the map diagram and a
' user ID, and keeps them in fields for the rest of the form. The error reporter is not passed in
' but read from a shared field on the main form, and it must be set before the symbol check so a
' missing symbol can be reported. The controls are built only after that check passes. Every
' failure is sent to the reporter with a context string: the assembly name, its version, the
' form's ToString and the failing method's name.
Option Strict Off
Option Explicit On
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports System.Resources
Imports System.Reflection

Namespace TabSheetsWithComboDropDown
#Region "Form Declarations"
Partial Public Class frmSymbolProperty
    Inherits System.Windows.Forms.Form
#Region " My variables and Constants declaration "
    Private objMapDiagram As WELDAVIKMapDiagram
    Private userID As Long
    Private symbolFormDiagram As Controls.Diagram
    Private zoomValuesCollections As ArrayList
    Private IsBtnOkEnabled As Boolean
    ''' <summary>
    ''' Rebuilt before each report as the prefix below plus the current method name.
    ''' </summary>
    Private weldavikErrContext As String
    Private messageWELDAVIKErrContext As String
    Private objComOper As WELDAVIKComOper
    Private ObjIni As DotNetTools.Ini
    Private objTranslation As WELDAVIKTranslation
    ''' <summary>
    ''' Public, so the symbol given to the constructor stays reachable from outside the form.
    ''' </summary>
    Public ObjPositionSymbol3 As WELDAVIKPositionSymbol
    Private outDiagramSelectedNode As Syncfusion.Windows.Forms.Diagram.Node
    ''' <summary>
    ''' Zoom bounds are kept as percent text rather than numbers.
    ''' </summary>
    Private Const MAX_ZOOM_RANGE As String = "2000%"
    Private Const MIN_ZOOM_RANGE As String = "5%"

#End Region
#Region "Controls Declaration"
    Friend WithEvents txtSymbolName As System.Windows.Forms.TextBox
    Friend WithEvents lblSymbolName As System.Windows.Forms.Label
    Private WithEvents cboAutoCompleteAnimation As Syncfusion.Windows.Forms.Tools.ComboBoxAutoComplete
    Private WithEvents cboAutoCompleteMapFree As Syncfusion.Windows.Forms.Tools.ComboBoxAutoComplete
    Private WithEvents cboAutoCompleteInputsGroup As Syncfusion.Windows.Forms.Tools.ComboBoxAutoComplete
    Private WithEvents cboAutoCompleteComponents As Syncfusion.Windows.Forms.Tools.ComboBoxAutoComplete
    Friend WithEvents optNone As System.Windows.Forms.RadioButton
    Private tabControlAdv1 As Syncfusion.Windows.Forms.Tools.TabControlAdv
    Private WithEvents ImageList2 As System.Windows.Forms.ImageList
    Private WithEvents imageList1 As System.Windows.Forms.ImageList
    Friend WithEvents tabPageAdvZoomLevel As Syncfusion.Windows.Forms.Tools.TabPageAdv
    Friend WithEvents tabPageAdvExecute As Syncfusion.Windows.Forms.Tools.TabPageAdv
    Friend WithEvents lblComponentName As System.Windows.Forms.Label
    Private WithEvents btnCancel As System.Windows.Forms.Button
    Private WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblZoomLevelTo As System.Windows.Forms.Label
    Friend WithEvents lblZoomLevelFrom As System.Windows.Forms.Label
    Private WithEvents cboAdvZoomLevelTo As Syncfusion.Windows.Forms.Tools.ComboBoxAdv
    Private WithEvents cboAdvZoomLevelFrom As Syncfusion.Windows.Forms.Tools.ComboBoxAdv
    Friend WithEvents grpExecute As System.Windows.Forms.GroupBox
    Friend WithEvents optActivateAction As System.Windows.Forms.RadioButton
    Friend WithEvents optPropertiesScreen As System.Windows.Forms.RadioButton
    Friend WithEvents optSelectMap As System.Windows.Forms.RadioButton
    Friend WithEvents optActivateProcess As System.Windows.Forms.RadioButton
    Private WithEvents cboAutoCompleteSelectMap As Syncfusion.Windows.Forms.Tools.ComboBoxAutoComplete
    Private WithEvents cboAutoCompleteProcess As Syncfusion.Windows.Forms.Tools.ComboBoxAutoComplete
    Private WithEvents cboAutoCompleteAction As Syncfusion.Windows.Forms.Tools.ComboBoxAutoComplete
    Friend WithEvents grpZoomLevel As System.Windows.Forms.GroupBox
    Friend WithEvents optZoomLevel As System.Windows.Forms.RadioButton
    Friend WithEvents optDisplayAlways As System.Windows.Forms.RadioButton
#End Region
#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' ByRef is used for the symbol and the node, but neither parameter is reassigned here, so the
    ''' caller's variables keep the same objects.
    ''' </summary>
    Public Sub New(ByRef outObjPositionSymbol As WELDAVIKPositionSymbol, ByRef DiagramSelectedNode As Syncfusion.Windows.Forms.Diagram.Node, ByVal inObjIni As DotNetTools.Ini, ByVal inObjTranslation As WELDAVIKTranslation, ByVal outDiagram As Syncfusion.Windows.Forms.Diagram.Controls.Diagram, ByVal outObjMapDiagram As WELDAVIKMapDiagram, ByVal outUserID As Long)
        MyBase.New()
        Try
            ' Form.ToString yields the type name plus ", Text: " and the caption. The caption is
            ' not yet set because InitializeComponent has not run.
            messageWELDAVIKErrContext = My.Application.Info.AssemblyName & "_Version_" & My.Application.Info.Version.ToString & "_" & ToString() & "_"
            ' Read before the symbol check because the check reports through this object.
            objComOper = Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool.frmMain.objComOper
            Me.objTranslation = inObjTranslation
            Me.objMapDiagram = outObjMapDiagram
            Me.userID = outUserID
            Me.symbolFormDiagram = outDiagram

            ' Without a symbol InitializeComponent never runs, so construction fails with an
            ' exception and the caller receives no form.
            If outObjPositionSymbol Is Nothing OrElse outObjPositionSymbol.ObjSymbol Is Nothing Then
                weldavikErrContext = messageWELDAVIKErrContext & Reflection.MethodBase.GetCurrentMethod().Name
                ' The code is sent as the text "0", not an HRESULT.
                objComOper.SendErrorToAm5("0", "ObjPositionSymbol or objSymbol is nothing!", weldavikErrContext)
                Throw New System.ArgumentException("ObjPositionSymbol or objSymbol is nothing!", "outObjPositionSymbol")
            End If

            ' These fields are stored only once the symbol is known to be present.
            Me.ObjIni = inObjIni
            Me.ObjPositionSymbol3 = outObjPositionSymbol
            Me.outDiagramSelectedNode = DiagramSelectedNode
            InitializeComponent()
        Catch ex As Exception
            ' For a constructor GetCurrentMethod reports ".ctor", so the context ends in that
            ' name.
            weldavikErrContext = messageWELDAVIKErrContext & Reflection.MethodBase.GetCurrentMethod().Name
            ' When a reporter exists the exception is logged first. It is always rethrown, so
            ' construction does not complete.
            If Not (Me.objComOper Is Nothing) Then
                ' The HRESULT goes out as signed decimal text. The ArgumentException thrown above
                ' also lands here and is reported a second time, as -2147024809 (0x80070057).
                Me.objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            End If
            ' A bare Throw keeps the original stack trace.
            Throw
        End Try
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                ' The designer creates this container only when some component needs it, so it may
                ' be Nothing.
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        Catch ex As Exception
            weldavikErrContext = messageWELDAVIKErrContext & Reflection.MethodBase.GetCurrentMethod().Name
            ' With a reporter present, a failed dispose is logged and swallowed, and disposal
            ' returns normally. Without one, the exception is rethrown to the caller.
            If Not (objComOper Is Nothing) Then
                objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), "Fatal Error:" & ex.Message, weldavikErrContext)
            Else
                Throw
            End If
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#End Region
End Class
#End Region
End Namespace
