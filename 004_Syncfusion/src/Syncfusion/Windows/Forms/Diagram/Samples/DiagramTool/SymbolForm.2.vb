' Declares the symbol form's command items as public WithEvents fields of type BarItem or
' ComboBoxBarItem, so any method with a Handles clause on one of them is wired to that field's
' events once it is assigned.
#Region "Imports"


Imports Syncfusion.Windows.Forms.Tools.XPMenus

#End Region

Namespace Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool
    Partial Public Class SymbolForm
        Inherits Form

#Region "Form Controls"

        ''' <summary>
        ''' Each field is Nothing until assigned; because it is WithEvents, assigning a new item
        ''' detaches Handles-clause handlers from the previous one and attaches them to the new one.
        ''' </summary>
        Public WithEvents biSendToBack As BarItem
        Public WithEvents biBringForward As BarItem
        Public WithEvents biSendBackward As BarItem
        Public WithEvents biNudgeUp As BarItem
        Public WithEvents biNudgeDown As BarItem
        Public WithEvents biNudgeLeft As BarItem
        Public WithEvents biNudgeRight As BarItem
        Public WithEvents biRotate90CounterClockwise As BarItem
        Public WithEvents biRotate90Clockwise As BarItem
        Public WithEvents biFlipVertical As BarItem
        Public WithEvents biFlipHorizontal As BarItem
        Public WithEvents biPan As BarItem
        Public WithEvents biShowGrid As BarItem
        Public WithEvents biSnapToGrid As BarItem
        Public WithEvents biZoom As BarItem
        ''' <summary>
        ''' This is the only field typed as ComboBoxBarItem rather than BarItem, so its events and
        ''' members are those of ComboBoxBarItem.
        ''' </summary>
        Public WithEvents cbiMagnification As ComboBoxBarItem
        Public WithEvents biOrthogonalLink As BarItem
        Public WithEvents biItemLink As BarItem
        Public WithEvents biDirectedLink As BarItem
        Public WithEvents biRichText As BarItem
        Public WithEvents biBoldText As BarItem
        Public WithEvents biAlignTextLeft As BarItem
        Public WithEvents biCenterText As BarItem
        Public WithEvents biAlignTextRight As BarItem
        Public WithEvents biUnderlineText As BarItem
        Public WithEvents biTextColor As BarItem
        ''' <summary>
        ''' These three use a barItem prefix instead of bi; the prefix has no effect on behaviour.
        ''' </summary>
        Public WithEvents barItemRunScript As BarItem
        Public WithEvents barItemEditScript As BarItem
        Public WithEvents barItemStopScript As BarItem
        Public WithEvents biSubscript As BarItem
        Public WithEvents biLower As BarItem
        Public WithEvents biStrikeoutText As BarItem
        Public WithEvents biBezier As BarItem
        Public WithEvents biSpaceDown As BarItem
        Public WithEvents biSameWidth As BarItem
        Public WithEvents biSameHeight As BarItem
        Public WithEvents biSameSize As BarItem
        Public WithEvents biAlignCenter As BarItem
        ''' <summary>
        ''' Being Public, any field here can be read or replaced from outside the form, and
        ''' replacing it rewires its WithEvents handlers.
        ''' </summary>
        Public WithEvents biAlignRight As BarItem

#End Region

    End Class

End Namespace
