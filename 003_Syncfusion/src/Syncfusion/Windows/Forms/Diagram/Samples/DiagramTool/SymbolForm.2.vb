' Declares the form's diagram control and its toolbar items as WithEvents fields, so methods with
' Handles clauses in this partial class bind to their events; assigning a new object to any field
' moves those handlers to it.
Imports Syncfusion.Windows.Forms.Tools.XPMenus
Imports Syncfusion.Windows.Forms.Tools

Namespace Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool

    Partial Public Class SymbolForm
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Private, unlike the bar items, so only code inside the form can reach the diagram
        ''' control.
        ''' </summary>
        Private WithEvents diagram2 As Global.Syncfusion.Windows.Forms.Diagram.Controls.Diagram
        ''' <summary>
        ''' Public, so code outside the form may read or replace these bar items; replacing one
        ''' rebinds its Handles-based handlers to the new item.
        ''' </summary>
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
        Public WithEvents barItemGroup As BarItem
        Public WithEvents barItemUngroup As BarItem
        Public WithEvents barItemBringToFront As BarItem
        Public WithEvents barItemSendToBack As BarItem
        Public WithEvents barItemBringForward As BarItem
        Public WithEvents barItemSendBackward As BarItem
        ''' <summary>
        ''' Each nudge direction has its own field, so each can carry its own handler.
        ''' </summary>
        Public WithEvents biNudgeUp As BarItem
        Public WithEvents biNudgeDown As BarItem
        Public WithEvents biNudgeLeft As BarItem
        Public WithEvents biNudgeRight As BarItem
        Public WithEvents barItemRotateLeft As BarItem
        Public WithEvents barItemRotateRight As BarItem
        Public WithEvents barItemFlipHorizental As BarItem
        Public WithEvents barItemFlipVertical As BarItem
        Public WithEvents biPan As BarItem
        Public WithEvents biShowGrid As BarItem
        Public WithEvents biSnapToGrid As BarItem
        Public WithEvents biZoom As BarItem
        ''' <summary>
        ''' Typed ComboBoxBarItem, the only field here that is not a plain BarItem.
        ''' </summary>
        Public WithEvents cbiMagnification As ComboBoxBarItem
        Public WithEvents biOrthogonalLink As BarItem
        Public WithEvents biItemLink As BarItem
        Public WithEvents biDirectedLink As BarItem
        Public WithEvents biRichText As BarItem
        Public WithEvents biRoundRect As BarItem
        Public WithEvents biBoldText As BarItem
        Public WithEvents biAlignTextLeft As BarItem
        Public WithEvents biCenterText As BarItem
        Public WithEvents biAlignTextRight As BarItem
        Public WithEvents biItalicText As BarItem
        Public WithEvents biUnderlineText As BarItem

    End Class

End Namespace
