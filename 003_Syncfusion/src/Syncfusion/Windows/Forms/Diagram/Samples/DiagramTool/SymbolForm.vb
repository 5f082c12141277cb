' Declares the field state of SymbolForm, a Windows Forms form. It holds references to diagram
' objects, a model, a scripting manager, several toolbars, font combo boxes, and a set of menu bar
' items for aligning, flipping, grouping, ordering, rotating and resizing. No methods appear here,
' so these declarations only fix visibility, types and event wiring. Fields marked WithEvents can
' be bound to handler methods through Handles clauses. Public fields may be read or replaced by
' any code holding the form. Every field starts as Nothing, False or zero until assigned.
Imports System.ComponentModel
Imports System.Resources
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Diagram.Utility
Imports Syncfusion.Scripting
Imports Syncfusion.Windows.Forms.Tools.XPMenus


Namespace Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool
    Partial Public Class SymbolForm
        Inherits System.Windows.Forms.Form
        Private objMapDiagram As DDSMapDiagram
        Private userID As Long
        Private objCustomFont As DDSCustomFont
        Private objTranslation As DDSTranslation
        ''' <summary>
        ''' Both flags start as False, because Boolean fields default to False when the form is
        ''' constructed.
        ''' </summary>
        Private prvIsDrawingToolSelected As Boolean
        Private prvIsDrawingToolInserted As Boolean
        Private ddsErrContext As String
        Private messageDDSErrContext As String   'Error context for message
        Private objComOper As DDSComOper
        Private objIni As DotNetTools.Ini
        Private prvMapPath As String
        Private prvSaveDiagramButton As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Private prvShortDiagramName As String
        Private strSenderType As String
        Private selectedNode As Node
        ''' <summary>
        ''' These are public fields with no property wrapper, so outside code can assign them at any
        ''' time and nothing checks or reacts to the new value.
        ''' </summary>
        Public ObjPositionSymbol2 As DDSPositionSymbol
        Public objModel As DDSModel
        ''' <summary>
        ''' This is a non-generic Hashtable, so keys and values are stored as Object and must be
        ''' cast back when read. It stays Nothing until an instance is created and assigned.
        ''' </summary>
        Private m_hashControllerTools As System.Collections.Hashtable
#Region "added for supporting Tabbed MDI"
        ''' <summary>
        ''' WithEvents lets methods of this class attach to the field's events with Handles clauses.
        ''' Assigning another instance moves those handlers to it, and assigning Nothing detaches
        ''' them.
        ''' </summary>
        Friend WithEvents PopupMenu1 As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu
        Friend WithEvents ParentBarItem1 As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Friend WithEvents biFlip As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents biGrouping As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents biOrder As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents biRotate As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents biResize As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents biLayOutModes As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents biLineColor As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Private WithEvents popupMenusManager1 As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenusManager
        Friend WithEvents cboBarDashStyle As Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
        ''' <summary>
        ''' Despite its txt prefix, this is a ComboBoxBarItem. The similarly named txtBarLineWidth
        ''' further down is the TextBoxBarItem, so check the declared type before changing either.
        ''' </summary>
        Friend WithEvents txtBarItemLineWidth As Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
        Friend WithEvents biFillColor As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents biAlign As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents ColorPickerUIAdv1 As Syncfusion.Windows.Forms.Tools.ColorPickerUIAdv
        ''' <summary>
        ''' It is not declared WithEvents, so its events cannot be handled through Handles clauses
        ''' and would need AddHandler instead.
        ''' </summary>
        Private m_BaritemActiveTool As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem

        ''' <summary>
        ''' It is typed as the library Model and is separate from the public objModel field of type
        ''' DDSModel. The two are distinct fields, and nothing here keeps them in step.
        ''' </summary>
        Private document As Model
        Public childFrameBarManager As Syncfusion.Windows.Forms.Tools.XPMenus.ChildFrameBarManager
        Private smBarItemImages As System.Windows.Forms.ImageList
        Public barDrawing As Syncfusion.Windows.Forms.Tools.XPMenus.Bar
        Public barNode As Syncfusion.Windows.Forms.Tools.XPMenus.Bar
        Public barNudge As Syncfusion.Windows.Forms.Tools.XPMenus.Bar
        Public barRotate As Syncfusion.Windows.Forms.Tools.XPMenus.Bar
        Public xpBarView As Syncfusion.Windows.Forms.Tools.XPMenus.Bar
        Private components As IContainer
        Public barLinks As Syncfusion.Windows.Forms.Tools.XPMenus.Bar
        Public cbiFontFamily As Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
        Public cbiFontSize As Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
        Public xpBarTextFormatting As Syncfusion.Windows.Forms.Tools.XPMenus.Bar
        ''' <summary>
        ''' It is declared Public, unlike prvMapPath and prvShortDiagramName, so code outside the
        ''' class can read or assign it directly.
        ''' </summary>
        Public prvMapName As String


        Public scriptingMgr As ScriptingManager
        Public barLayout As Syncfusion.Windows.Forms.Tools.XPMenus.Bar
        Friend WithEvents TextBoxBarItem1 As Syncfusion.Windows.Forms.Tools.XPMenus.TextBoxBarItem
        Friend WithEvents txtBarLineWidth As Syncfusion.Windows.Forms.Tools.XPMenus.TextBoxBarItem
        ''' <summary>
        ''' A ParentBarItem is the menu item type that opens a submenu. The BarItems declared after
        ''' each ParentBarItem share its name stem, such as Align, Flip, Grouping, Order, Rotate and
        ''' Resize.
        ''' </summary>
        Friend WithEvents pbiAlign As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Friend WithEvents biAlignLeft As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents biAlignCenter As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents biAlignRight As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents biAlignTop As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents biAlignMiddle As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents biAlignBottom As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents pbiFlip As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Friend WithEvents biFlipHorizontally As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents biFlipVertically As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents biFlipBoth As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents pbiGrouping As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Friend WithEvents biGroup As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents biUnGroup As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents pbiOrder As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Friend WithEvents biBringToFront As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents biBringForward As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents biSendBackward As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents biSendToBack As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents pbiRotate As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Friend WithEvents biRotate90Clockwise As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents biRotate90CounterClockwise As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents pbiResize As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Friend WithEvents biSameWidth As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents biSameHeight As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents biSameSize As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents biSpaceAcross As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents biSpaceDown As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents biOpenSymbolProperty As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
        ''' <summary>
        ''' It is Public and not WithEvents, so any code may replace it and no Handles clause in
        ''' this class can react to its events.
        ''' </summary>
        Public m_biSelectedAlignment As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        ''' <summary>
        ''' A Public Const is compiled into each place that uses it, so changing this path requires
        ''' rebuilding any other assembly that references it.
        ''' </summary>
        Public Const TEST_SCRIPT_PATH As String = "C:\Documents and Settings\user\My Documents\Syncfusion\EssentialStudio\5.1.0.51\DDS\Development\PositionFromSymbolBuilder\_TESTSCRIPT\testscript.cs"
#End Region
    End Class
End Namespace
