#Region "Imports"

Imports Syncfusion.Diagram
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.DiagramHelper
Imports System.ComponentModel
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports System.Windows.Forms
Imports System.Drawing
Imports System
Imports Microsoft.VisualBasic
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization.Formatters.Binary

#End Region

Namespace Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool
    Partial Public Class SymbolForm
        Inherits System.Windows.Forms.Form

#Region "Component Designer generated code"

        Friend WithEvents barEdit As Syncfusion.Windows.Forms.Tools.XPMenus.Bar
        Public WithEvents biAlignTop As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Public WithEvents biAlignMiddle As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Public WithEvents biAlignBottom As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents ColorPickerUIAdv1 As Syncfusion.Windows.Forms.Tools.ColorPickerUIAdv
        Friend WithEvents PopupMenu1 As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu
        Private WithEvents popupMenusManager1 As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenusManager
        Friend WithEvents txtBarLineWidth2 As Syncfusion.Windows.Forms.Tools.XPMenus.TextBoxBarItem
        Friend WithEvents TextBoxBarItem1 As Syncfusion.Windows.Forms.Tools.XPMenus.TextBoxBarItem
        Friend WithEvents ParentBarItem1 As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Public WithEvents mnuAlgnLeft As System.Windows.Forms.MenuItem
        Public WithEvents mnuAlgnCenter As System.Windows.Forms.MenuItem
        Public WithEvents mnuAlgnRight As System.Windows.Forms.MenuItem
        Public WithEvents mnuAlgnTop As System.Windows.Forms.MenuItem
        Public WithEvents mnuAlgnMiddle As System.Windows.Forms.MenuItem
        Public WithEvents mnuAlgnBottom As System.Windows.Forms.MenuItem
        Public WithEvents mnuFlipHoriz As System.Windows.Forms.MenuItem
        Public WithEvents mnuFlipVert As System.Windows.Forms.MenuItem
        Public WithEvents mnuFlipBoth As System.Windows.Forms.MenuItem
        Public WithEvents mnuGGroup As System.Windows.Forms.MenuItem
        Public WithEvents mnuOrdBTF As System.Windows.Forms.MenuItem
        Public WithEvents mnuOrdBF As System.Windows.Forms.MenuItem
        Public WithEvents mnuOrdSB As System.Windows.Forms.MenuItem
        Public WithEvents mnuOrdSTB As System.Windows.Forms.MenuItem
        Public WithEvents mnuLayout As System.Windows.Forms.MenuItem
        Public WithEvents mnuRtClockwise As System.Windows.Forms.MenuItem
        Public WithEvents mnuRtCClockwise As System.Windows.Forms.MenuItem
        Public WithEvents mnuRsSameWidth As System.Windows.Forms.MenuItem
        Public WithEvents mnuRsSameHeight As System.Windows.Forms.MenuItem
        Public WithEvents mnuRsSameSize As System.Windows.Forms.MenuItem
        Public WithEvents mnuRsSpaseAcross As System.Windows.Forms.MenuItem
        Public WithEvents mnuRsSpaceDown As System.Windows.Forms.MenuItem
        Public WithEvents mnuGUngroup As System.Windows.Forms.MenuItem
        Friend WithEvents pbiAlign As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Friend WithEvents pbiFlip As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Friend WithEvents pbiGrouping As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Friend WithEvents pbiOrder As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Friend WithEvents pbiRotate As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Friend WithEvents pbiResize As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Friend WithEvents txtBarLineWidth As Syncfusion.Windows.Forms.Tools.XPMenus.TextBoxBarItem
        Friend WithEvents biLineColor As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents biFillColor As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents cboBarDashStyle As Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
        Friend WithEvents biUndo As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Friend WithEvents biRedo As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem

#End Region

    End Class
End Namespace
