' Declares the form's BarItem fields as Public WithEvents, so any method of the class with a
' Handles clause naming one of them is wired to whatever instance that field holds.
#Region "Imports"
Imports System.ComponentModel
Imports Syncfusion.Diagram
Imports Syncfusion.Windows.Forms.Diagram
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Tools.XPMenus
Imports Syncfusion.Windows.Forms.Diagram.Controls
Imports Syncfusion.Scripting
Imports Syncfusion.Windows.Forms.ScriptControls
Imports Syncfusion.Windows.Forms.Diagram.PropertyGrid


Imports Syncfusion.Windows.Forms.Diagram.Utility
#End Region

#Region "Symbol Form"

Namespace Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool
	''' <summary>
	''' Summary description for SymbolForm.
	''' </summary>
	Partial Public Class SymbolForm
		Inherits System.Windows.Forms.Form


#Region "Designer generated "

		''' <summary>
		''' Because each field is WithEvents, assigning a new BarItem moves Handles-based
		''' subscriptions from the old instance to the new one, and assigning Nothing leaves none
		''' attached.
		''' </summary>
		Public WithEvents biTextColor As BarItem
		Public WithEvents barItemLoadScript As BarItem
		Public WithEvents barItemRunScript As BarItem
		Public WithEvents barItemEditScript As BarItem
		Public WithEvents barItemStopScript As BarItem
		Public WithEvents biSuperscript As BarItem
		Public WithEvents biSubscript As BarItem
		Public WithEvents biUpper As BarItem
		Public WithEvents biLower As BarItem
		Public WithEvents biStrikeoutText As BarItem
		Public WithEvents biBezier As BarItem
		''' <summary>
		''' Being Public, these fields can be read or replaced from outside the form, and such a
		''' replacement also rewires their Handles subscriptions.
		''' </summary>
		Public WithEvents barItemSpaceAcross As BarItem
		Public WithEvents barItemSpaceDown As BarItem
		Public WithEvents barItemSameWidth As BarItem
		Public WithEvents barItemSameHeight As BarItem
		Public WithEvents barItemSameSize As BarItem
		''' <summary>
		''' Each field holds Nothing until assigned, so no Handles method runs for it before then.
		''' </summary>
		Public WithEvents barItemAlignLeft As BarItem
		Public WithEvents barItemAlignCenter As BarItem
		Public WithEvents barItemAlignRight As BarItem
		Public WithEvents barItemAlignTop As BarItem
		Public WithEvents barItemAlignMiddle As BarItem
		Public WithEvents barItemAlignBottom As BarItem

#End Region

	End Class
#End Region
End Namespace
