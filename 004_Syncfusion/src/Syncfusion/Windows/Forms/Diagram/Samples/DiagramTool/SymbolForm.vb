' Declares the state of a Windows Forms window built around a Syncfusion diagram control: the
' control and a Model, toolbars and their bar items, menus, a scripting manager, and several
' helper objects. Only fields appear here, so the order in which they are set up and used depends
' on members defined in other parts of the partial class. Fields marked WithEvents let methods
' handle their events through Handles clauses.
#Region " Imports "

Imports System.Drawing.Printing
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.XPath
Imports System.Xml.Serialization

Imports Syncfusion.Diagram

Imports Syncfusion.Scripting
Imports Syncfusion.Scripting.Base

Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools.XPMenus
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Diagram.Controls

Imports System.IO.File
Imports DotNetTools
Imports Syncfusion.Runtime.Serialization

#End Region ' Imports 

Namespace Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool
    Partial Public Class SymbolForm
        Inherits Form
        ''' <summary>
        ''' Declared WithEvents so handlers can bind to the diagram control's events with Handles
        ''' clauses; assigning a different control to this field moves those handlers onto the new
        ''' instance.
        ''' </summary>
        Private WithEvents diagram1 As Controls.Diagram
        Private document As Model
        Public childFrameBarManager As ChildFrameBarManager
        Private smBarItemImages As ImageList
        Public WithEvents biSelect As BarItem
        Public WithEvents biLine As BarItem
        Public WithEvents biRectangle As BarItem
        Public WithEvents biEllipse As BarItem
        Public WithEvents biText As BarItem
        Public WithEvents biPolyline As BarItem
        Public WithEvents biPolygon As BarItem
        Public WithEvents biSpline As BarItem
        Public WithEvents biCurve As BarItem
        Public WithEvents biClosedCurve As BarItem
        Public WithEvents biImage As BarItem
        Public WithEvents biGroup As BarItem
        Public WithEvents biUngroup As BarItem
        Public WithEvents biBringToFront As BarItem
        ''' <summary>
        ''' One statement declares four separate Bar fields, all Public and Nothing until assigned.
        ''' </summary>
        Public barDrawing, barNode, barNudge, barRotate As Bar
        Public xpBarView As Bar
        Private components As System.ComponentModel.IContainer
        Public barLinks As Bar
        Friend WithEvents biRoundRect As BarItem
        ''' <summary>
        ''' Two public combo box bar items declared in one statement, each Nothing until assigned.
        ''' </summary>
        Public cbiFontFamily, cbiFontSize As ComboBoxBarItem
        Public xpBarTextFormatting As Bar
        Friend WithEvents biItalicText As BarItem
        Friend WithEvents barItemLoadScript As BarItem
        Friend WithEvents biSuperscript As BarItem
        Friend WithEvents biUpper As BarItem
        Public fileName_Renamed As String
        Public scriptingMgr As ScriptingManager
        Public barLayout, barAlign As Bar
        Friend WithEvents biSpaceAcross As BarItem
        Friend WithEvents biAlignLeft As BarItem
        ''' <summary>
        ''' A classic Windows Forms ContextMenu; the MenuItem fields that follow are public too.
        ''' </summary>
        Public contextMenu1 As ContextMenu
        Public mnuAlgn As MenuItem
        Public mnuFlip As MenuItem
        Public mnuGrouping As MenuItem
        Public mnuOrder As MenuItem
        Public mnuRotate As MenuItem
        Public mnuResize As MenuItem
        Public m_biSelectedAlignment As BarItem
        Private objIni As Ini
        ''' <summary>
        ''' Both strings stay Nothing until assigned, so code reading them must allow for that.
        ''' </summary>
        Private messageDDSErrContext As String
        Private ddsErrContext As String
        Private objComOper As DDSComOper
        Private objSymbol As DDSSymbol
        Private selectedNode As Node
        Private objTranslation As DDSTranslation
        Private strSenderType As String
        ''' <summary>
        ''' A non-generic Hashtable, so keys and values are Object and reads need a cast; looking up
        ''' a missing key returns Nothing rather than throwing.
        ''' </summary>
        Private m_hashControllerTools As Hashtable

#Region "PropertyForms Declaration"
#End Region

        ''' <summary>
        ''' The fully qualified name resolves to the same BarItem type as the imported name used by
        ''' the fields above.
        ''' </summary>
        Private m_BaritemActiveTool As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem

    End Class
End Namespace
