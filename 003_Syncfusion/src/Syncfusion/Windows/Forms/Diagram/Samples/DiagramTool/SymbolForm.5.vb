Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System
Imports Syncfusion.Diagram.Base
Imports Syncfusion.Diagram.Windows
Imports Syncfusion.Collections
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Namespace Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool
Partial Public Class SymbolForm
#Region " Windows Form Designer generated code "
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SymbolForm))
        Me.diagram2 = New Syncfusion.Windows.Forms.Diagram.Controls.Diagram(Me.components)
        Me.document = New Syncfusion.Windows.Forms.Diagram.Model(Me.components)
        Me.childFrameBarManager = New Syncfusion.Windows.Forms.Tools.XPMenus.ChildFrameBarManager(Me)
        Me.barDrawing = New Syncfusion.Windows.Forms.Tools.XPMenus.Bar(Me.childFrameBarManager, "Drawing")
        Me.biSelect = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.smBarItemImages = New System.Windows.Forms.ImageList(Me.components)
        Me.biLine = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biPolyline = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biRectangle = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biRoundRect = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biEllipse = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biPolygon = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biCurve = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biClosedCurve = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biSpline = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biBezier = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biText = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biRichText = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biImage = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.barNode = New Syncfusion.Windows.Forms.Tools.XPMenus.Bar(Me.childFrameBarManager, "Node")
        Me.barItemGroup = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.barItemUngroup = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.barItemBringToFront = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.barItemSendToBack = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.barItemBringForward = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.barItemSendBackward = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.barNudge = New Syncfusion.Windows.Forms.Tools.XPMenus.Bar(Me.childFrameBarManager, "Nudge")
        Me.biNudgeUp = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biNudgeDown = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biNudgeLeft = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biNudgeRight = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.barLinks = New Syncfusion.Windows.Forms.Tools.XPMenus.Bar(Me.childFrameBarManager, "Links")
        Me.biItemLink = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biOrthogonalLink = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biDirectedLink = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.barRotate = New Syncfusion.Windows.Forms.Tools.XPMenus.Bar(Me.childFrameBarManager, "Rotate")
        Me.barItemRotateLeft = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.barItemRotateRight = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.barItemFlipHorizental = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.barItemFlipVertical = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.xpBarView = New Syncfusion.Windows.Forms.Tools.XPMenus.Bar(Me.childFrameBarManager, "View")
        Me.biPan = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biShowGrid = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biSnapToGrid = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biZoom = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cbiMagnification = New Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
        Me.xpBarTextFormatting = New Syncfusion.Windows.Forms.Tools.XPMenus.Bar(Me.childFrameBarManager, "Text Formatting")
        Me.cbiFontFamily = New Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
        Me.cbiFontSize = New Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
        Me.biBoldText = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biItalicText = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biUnderlineText = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biStrikeoutText = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biAlignTextLeft = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biCenterText = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biAlignTextRight = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biTextColor = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.barLayout = New Syncfusion.Windows.Forms.Tools.XPMenus.Bar(Me.childFrameBarManager, "Layout")
        Me.barItemSpaceAcross = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.barItemSpaceDown = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.barItemSameWidth = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.barItemSameHeight = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.barItemSameSize = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.barAlign = New Syncfusion.Windows.Forms.Tools.XPMenus.Bar(Me.childFrameBarManager, "Align")
        Me.barItemAlignLeft = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.barItemAlignCenter = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.barItemAlignRight = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.barItemAlignTop = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.barItemAlignMiddle = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.barItemAlignBottom = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.barItemLoadScript = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.barItemRunScript = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.barItemEditScript = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.barItemStopScript = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biSuperscript = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biSubscript = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biUpper = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biLower = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.ParentBarItem1 = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Me.biOpenSymbolProperty = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.pbiAlign = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Me.biAlignLeft = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biAlignCenter = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biAlignRight = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biAlignTop = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biAlignMiddle = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biAlignBottom = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.pbiFlip = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Me.biFlipHorizontally = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biFlipVertically = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biFlipBoth = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.pbiGrouping = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Me.biGroup = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biUnGroup = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.pbiOrder = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Me.biBringToFront = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biBringForward = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biSendBackward = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biSendToBack = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.pbiRotate = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Me.biRotate90Clockwise = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biRotate90CounterClockwise = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.pbiResize = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Me.biSameWidth = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biSameHeight = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biSameSize = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biSpaceAcross = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biSpaceDown = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biLayOutModes = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biFillColor = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biLineColor = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.cboBarDashStyle = New Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
        Me.txtBarLineWidth = New Syncfusion.Windows.Forms.Tools.XPMenus.TextBoxBarItem
        Me.biAlign = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biFlip = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biGrouping = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biOrder = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biRotate = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.biResize = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        Me.txtBarItemLineWidth = New Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem
        Me.TextBoxBarItem1 = New Syncfusion.Windows.Forms.Tools.XPMenus.TextBoxBarItem
        Me.PopupMenu1 = New Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu(Me.components)
        Me.popupMenusManager1 = New Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenusManager(Me.components)
        Me.ColorPickerUIAdv1 = New Syncfusion.Windows.Forms.Tools.ColorPickerUIAdv
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.diagram2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.document, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.childFrameBarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbiMagnification, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbiFontFamily, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbiFontSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboBarDashStyle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBarItemLineWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'diagram2
        '
        Me.diagram2.AccelerateScrolling = Syncfusion.Windows.Forms.AccelerateScrollingBehavior.[New]
        Me.diagram2.AllowDrop = True
        Me.diagram2.Controller.PasteOffset = New System.Drawing.SizeF(10.0!, 10.0!)
        Me.diagram2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.diagram2.HScroll = True
        Me.diagram2.LayoutManager = Nothing
        Me.diagram2.Location = New System.Drawing.Point(0, 0)
        Me.diagram2.Model = Me.document
        Me.diagram2.Name = "diagram2"
        Me.diagram2.ScrollVirtualBounds = CType(resources.GetObject("diagram2.ScrollVirtualBounds"), System.Drawing.RectangleF)
        Me.diagram2.ShowRulers = False
        Me.diagram2.Size = New System.Drawing.Size(544, 414)
        Me.diagram2.SmartSizeBox = False
        Me.diagram2.TabIndex = 4
        Me.diagram2.View.Grid.HorizontalSpacing = 10.0!
        Me.diagram2.View.Grid.VerticalSpacing = 10.0!
        Me.diagram2.View.MouseTrackingEnabled = False
        Me.diagram2.View.PasteOffsetX = 0
        Me.diagram2.View.PasteOffsetY = 0
        Me.diagram2.View.ScrollVirtualBounds = CType(resources.GetObject("diagram2.View.ScrollVirtualBounds"), System.Drawing.RectangleF)
        Me.diagram2.VScroll = True
        Me.popupMenusManager1.SetXPContextMenu(diagram2, PopupMenu1)
        '
        'document
        '
        Me.document.BackgroundStyle.Color = System.Drawing.Color.White
        Me.document.BackgroundStyle.PathBrushStyle = Syncfusion.Windows.Forms.Diagram.PathGradientBrushStyle.RectangleCenter
        Me.document.BackgroundStyle.Texture = CType(resources.GetObject("resource.Texture"), System.Drawing.Image)
        Me.document.BackgroundStyle.TextureWrapMode = System.Drawing.Drawing2D.WrapMode.Clamp
        Me.document.CanUngroup = False
        Me.document.DocumentScale.DisplayName = "No Scale"
        Me.document.DocumentSize.Height = 566.9291!
        Me.document.DocumentSize.Width = 396.8504!
        Me.document.LineStyle.DashPattern = Nothing
        Me.document.LineStyle.LineColor = System.Drawing.Color.Black
        Me.document.LogicalSize = New System.Drawing.SizeF(396.8504!, 566.9291!)
        Me.document.OptimizeLineBridging = False
        Me.document.ShadowStyle.Color = System.Drawing.Color.DimGray
        Me.document.ShadowStyle.ColorAlphaFactor = 255
        Me.document.ShadowStyle.ForeColor = System.Drawing.Color.DimGray
        Me.document.ShadowStyle.ForeColorAlphaFactor = 255
        Me.document.SizeToContent = True
        '
        'childFrameBarManager
        '
        Me.childFrameBarManager.BarPositionInfo = CType(resources.GetObject("childFrameBarManager.BarPositionInfo"), System.IO.MemoryStream)
        Me.childFrameBarManager.Bars.Add(Me.barDrawing)
        Me.childFrameBarManager.Bars.Add(Me.barNode)
        Me.childFrameBarManager.Bars.Add(Me.barNudge)
        Me.childFrameBarManager.Bars.Add(Me.barLinks)
        Me.childFrameBarManager.Bars.Add(Me.barRotate)
        Me.childFrameBarManager.Bars.Add(Me.xpBarView)
        Me.childFrameBarManager.Bars.Add(Me.xpBarTextFormatting)
        Me.childFrameBarManager.Bars.Add(Me.barLayout)
        Me.childFrameBarManager.Bars.Add(Me.barAlign)
        Me.childFrameBarManager.Categories.Add("Drawing Tools")
        Me.childFrameBarManager.Categories.Add("Order")
        Me.childFrameBarManager.Categories.Add("Grouping")
        Me.childFrameBarManager.Categories.Add("Rotate")
        Me.childFrameBarManager.Categories.Add("Flip")
        Me.childFrameBarManager.Categories.Add("Connection")
        Me.childFrameBarManager.Categories.Add("Nudge")
        Me.childFrameBarManager.Categories.Add("View")
        Me.childFrameBarManager.Categories.Add("Text Formatting")
        Me.childFrameBarManager.Categories.Add("Scripting")
        Me.childFrameBarManager.Categories.Add("Align")
        Me.childFrameBarManager.Categories.Add("Resize")
        Me.childFrameBarManager.Categories.Add("Popup Menu")
        Me.childFrameBarManager.CategoriesToIgnoreInCustDialog.AddRange(New Integer() {1, 2, 3, 4, 6, 7, 8, 9, 0, 13})
        Me.childFrameBarManager.CurrentBaseFormType = "System.Windows.Forms.Form"
        Me.childFrameBarManager.EnableCustomizing = False
        Me.childFrameBarManager.Form = Me
        Me.childFrameBarManager.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.biSelect, Me.biLine, Me.biRectangle, Me.biEllipse, Me.biText, Me.biPolyline, Me.biPolygon, Me.biSpline, Me.biBezier, Me.barItemGroup, Me.biCurve, Me.biClosedCurve, Me.biImage, Me.biRichText, Me.barItemUngroup, Me.biRoundRect, Me.barItemBringToFront, Me.barItemSendToBack, Me.barItemBringForward, Me.barItemSendBackward, Me.biItemLink, Me.biNudgeUp, Me.biNudgeDown, Me.biNudgeLeft, Me.biNudgeRight, Me.barItemRotateLeft, Me.barItemRotateRight, Me.barItemFlipHorizental, Me.barItemFlipVertical, Me.biPan, Me.biShowGrid, Me.biSnapToGrid, Me.biZoom, Me.cbiMagnification, Me.biOrthogonalLink, Me.biDirectedLink, Me.biBoldText, Me.biItalicText, Me.biUnderlineText, Me.biAlignTextLeft, Me.biCenterText, Me.biAlignTextRight, Me.cbiFontFamily, Me.cbiFontSize, Me.biTextColor, Me.barItemLoadScript, Me.barItemRunScript, Me.barItemEditScript, Me.barItemStopScript, Me.biSuperscript, Me.biSubscript, Me.biUpper, Me.biLower, Me.biStrikeoutText, Me.barItemSpaceAcross, Me.barItemSpaceDown, Me.barItemSameWidth, Me.barItemSameHeight, Me.barItemSameSize, Me.barItemAlignLeft, Me.barItemAlignCenter, Me.barItemAlignRight, Me.barItemAlignTop, Me.barItemAlignMiddle, Me.barItemAlignBottom, Me.ParentBarItem1, Me.biAlign, Me.biFlip, Me.biGrouping, Me.biOrder, Me.biRotate, Me.biResize, Me.biLayOutModes, Me.biFillColor, Me.biLineColor, Me.cboBarDashStyle, Me.txtBarItemLineWidth, Me.TextBoxBarItem1, Me.txtBarLineWidth, Me.pbiAlign, Me.biAlignLeft, Me.biAlignCenter, Me.biAlignRight, Me.biAlignTop, Me.biAlignMiddle, Me.biAlignBottom, Me.pbiFlip, Me.biFlipHorizontally, Me.biFlipVertically, Me.biFlipBoth, Me.pbiGrouping, Me.biGroup, Me.biUnGroup, Me.pbiOrder, Me.biBringToFront, Me.biBringForward, Me.biSendBackward, Me.biSendToBack, Me.pbiRotate, Me.biRotate90Clockwise, Me.biRotate90CounterClockwise, Me.pbiResize, Me.biSameWidth, Me.biSameHeight, Me.biSameSize, Me.biSpaceAcross, Me.biSpaceDown, Me.biOpenSymbolProperty})
        Me.childFrameBarManager.ShowItemsInCustomizationDialog = False
        Me.childFrameBarManager.Style = Syncfusion.Windows.Forms.VisualStyle.Office2007
        '
        'barDrawing
        '
        Me.barDrawing.AllowCustomizing = False
        Me.barDrawing.AllowHiding = False
        Me.barDrawing.AllowItemsReorderOnShrunk = False
        Me.barDrawing.BarName = "Drawing"
        Me.barDrawing.BarStyle = CType((Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle.Flat Or Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle.ShowCaptionInCustDialog), Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle)
        Me.barDrawing.Caption = "Drawing"
        Me.barDrawing.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.biSelect, Me.biLine, Me.biPolyline, Me.biRectangle, Me.biRoundRect, Me.biEllipse, Me.biPolygon, Me.biCurve, Me.biClosedCurve, Me.biSpline, Me.biBezier, Me.biText, Me.biRichText, Me.biImage})
        Me.barDrawing.Manager = Me.childFrameBarManager
        '
        'biSelect
        '
        Me.biSelect.CategoryIndex = 0
        Me.biSelect.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biSelect.ID = "Pointer"
        Me.biSelect.ImageIndex = 0
        Me.biSelect.ImageList = Me.smBarItemImages
        Me.biSelect.Tag = "SelectTool"
        Me.biSelect.Text = "Select"
        Me.biSelect.Tooltip = "Select"
        '
        'smBarItemImages
        '
        Me.smBarItemImages.ImageStream = CType(resources.GetObject("smBarItemImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.smBarItemImages.TransparentColor = System.Drawing.Color.Fuchsia
        Me.smBarItemImages.Images.SetKeyName(0, "")
        Me.smBarItemImages.Images.SetKeyName(1, "")
        Me.smBarItemImages.Images.SetKeyName(2, "")
        Me.smBarItemImages.Images.SetKeyName(3, "")
        Me.smBarItemImages.Images.SetKeyName(4, "")
        Me.smBarItemImages.Images.SetKeyName(5, "")
        Me.smBarItemImages.Images.SetKeyName(6, "")
        Me.smBarItemImages.Images.SetKeyName(7, "")
        Me.smBarItemImages.Images.SetKeyName(8, "")
        Me.smBarItemImages.Images.SetKeyName(9, "")
        Me.smBarItemImages.Images.SetKeyName(10, "")
        Me.smBarItemImages.Images.SetKeyName(11, "")
        Me.smBarItemImages.Images.SetKeyName(12, "")
        Me.smBarItemImages.Images.SetKeyName(13, "")
        Me.smBarItemImages.Images.SetKeyName(14, "")
        Me.smBarItemImages.Images.SetKeyName(15, "")
        Me.smBarItemImages.Images.SetKeyName(16, "")
        Me.smBarItemImages.Images.SetKeyName(17, "")
        Me.smBarItemImages.Images.SetKeyName(18, "")
        Me.smBarItemImages.Images.SetKeyName(19, "")
        Me.smBarItemImages.Images.SetKeyName(20, "")
        Me.smBarItemImages.Images.SetKeyName(21, "")
        Me.smBarItemImages.Images.SetKeyName(22, "")
        Me.smBarItemImages.Images.SetKeyName(23, "")
        Me.smBarItemImages.Images.SetKeyName(24, "")
        Me.smBarItemImages.Images.SetKeyName(25, "")
        Me.smBarItemImages.Images.SetKeyName(26, "")
        Me.smBarItemImages.Images.SetKeyName(27, "")
        Me.smBarItemImages.Images.SetKeyName(28, "")
        Me.smBarItemImages.Images.SetKeyName(29, "")
        Me.smBarItemImages.Images.SetKeyName(30, "")
        Me.smBarItemImages.Images.SetKeyName(31, "")
        Me.smBarItemImages.Images.SetKeyName(32, "")
        Me.smBarItemImages.Images.SetKeyName(33, "")
        Me.smBarItemImages.Images.SetKeyName(34, "")
        Me.smBarItemImages.Images.SetKeyName(35, "")
        Me.smBarItemImages.Images.SetKeyName(36, "")
        Me.smBarItemImages.Images.SetKeyName(37, "")
        Me.smBarItemImages.Images.SetKeyName(38, "")
        Me.smBarItemImages.Images.SetKeyName(39, "")
        Me.smBarItemImages.Images.SetKeyName(40, "")
        Me.smBarItemImages.Images.SetKeyName(41, "")
        Me.smBarItemImages.Images.SetKeyName(42, "")
        Me.smBarItemImages.Images.SetKeyName(43, "")
        Me.smBarItemImages.Images.SetKeyName(44, "")
        Me.smBarItemImages.Images.SetKeyName(45, "")
        Me.smBarItemImages.Images.SetKeyName(46, "")
        Me.smBarItemImages.Images.SetKeyName(47, "")
        Me.smBarItemImages.Images.SetKeyName(48, "")
        Me.smBarItemImages.Images.SetKeyName(49, "")
        Me.smBarItemImages.Images.SetKeyName(50, "")
        Me.smBarItemImages.Images.SetKeyName(51, "")
        Me.smBarItemImages.Images.SetKeyName(52, "")
        Me.smBarItemImages.Images.SetKeyName(53, "")
        Me.smBarItemImages.Images.SetKeyName(54, "")
        Me.smBarItemImages.Images.SetKeyName(55, "")
        Me.smBarItemImages.Images.SetKeyName(56, "")
        Me.smBarItemImages.Images.SetKeyName(57, "")
        Me.smBarItemImages.Images.SetKeyName(58, "")
        Me.smBarItemImages.Images.SetKeyName(59, "")
        Me.smBarItemImages.Images.SetKeyName(60, "")
        Me.smBarItemImages.Images.SetKeyName(61, "")
        Me.smBarItemImages.Images.SetKeyName(62, "")
        Me.smBarItemImages.Images.SetKeyName(63, "")
        Me.smBarItemImages.Images.SetKeyName(64, "")
        Me.smBarItemImages.Images.SetKeyName(65, "")
        Me.smBarItemImages.Images.SetKeyName(66, "")
        Me.smBarItemImages.Images.SetKeyName(67, "")
        Me.smBarItemImages.Images.SetKeyName(68, "")
        Me.smBarItemImages.Images.SetKeyName(69, "")
        Me.smBarItemImages.Images.SetKeyName(70, "")
        Me.smBarItemImages.Images.SetKeyName(71, "")
        Me.smBarItemImages.Images.SetKeyName(72, "")
        Me.smBarItemImages.Images.SetKeyName(73, "")
        Me.smBarItemImages.Images.SetKeyName(74, "")
        Me.smBarItemImages.Images.SetKeyName(75, "")
        Me.smBarItemImages.Images.SetKeyName(76, "design2.jpg")
        Me.smBarItemImages.Images.SetKeyName(77, "Design1.jpg")
        Me.smBarItemImages.Images.SetKeyName(78, "zoom14.gif")
        Me.smBarItemImages.Images.SetKeyName(79, "zoom12.JPG")
        '
        'biLine
        '
        Me.biLine.CategoryIndex = 0
        Me.biLine.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biLine.ID = "Line"
        Me.biLine.ImageIndex = 1
        Me.biLine.ImageList = Me.smBarItemImages
        Me.biLine.Tag = "LineTool"
        Me.biLine.Text = "Line"
        Me.biLine.Tooltip = "Line"
        '
        'biPolyline
        '
        Me.biPolyline.CategoryIndex = 0
        Me.biPolyline.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biPolyline.ID = "Polyline"
        Me.biPolyline.ImageIndex = 2
        Me.biPolyline.ImageList = Me.smBarItemImages
        Me.biPolyline.Tag = "PolyLineTool"
        Me.biPolyline.Text = "Polyline"
        Me.biPolyline.Tooltip = "Polyline"
        '
        'biRectangle
        '
        Me.biRectangle.CategoryIndex = 0
        Me.biRectangle.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biRectangle.ID = "Rectangle"
        Me.biRectangle.ImageIndex = 4
        Me.biRectangle.ImageList = Me.smBarItemImages
        Me.biRectangle.Tag = "RectangleTool"
        Me.biRectangle.Text = "Rectangle"
        Me.biRectangle.Tooltip = "Rectangle"
        '
        'biRoundRect
        '
        Me.biRoundRect.CategoryIndex = 0
        Me.biRoundRect.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biRoundRect.ID = "Rounded Rectangle"
        Me.biRoundRect.ImageIndex = 5
        Me.biRoundRect.ImageList = Me.smBarItemImages
        Me.biRoundRect.Tag = "RoundRectTool"
        Me.biRoundRect.Text = "Rounded Rectangle"
        '
        'biEllipse
        '
        Me.biEllipse.CategoryIndex = 0
        Me.biEllipse.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biEllipse.ID = "Ellipse"
        Me.biEllipse.ImageIndex = 7
        Me.biEllipse.ImageList = Me.smBarItemImages
        Me.biEllipse.Tag = "EllipseTool"
        Me.biEllipse.Text = "Ellipse"
        Me.biEllipse.Tooltip = "Ellipse"
        '
        'biPolygon
        '
        Me.biPolygon.CategoryIndex = 0
        Me.biPolygon.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biPolygon.ID = "Polygon"
        Me.biPolygon.ImageIndex = 6
        Me.biPolygon.ImageList = Me.smBarItemImages
        Me.biPolygon.Tag = "PolygonTool"
        Me.biPolygon.Text = "Polygon"
        Me.biPolygon.Tooltip = "Polygon"
        '
        'biCurve
        '
        Me.biCurve.CategoryIndex = 0
        Me.biCurve.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biCurve.ID = "Curve"
        Me.biCurve.ImageIndex = 9
        Me.biCurve.ImageList = Me.smBarItemImages
        Me.biCurve.Tag = "CurveTool"
        Me.biCurve.Text = "Curve"
        Me.biCurve.Tooltip = "Curve"
        '
        'biClosedCurve
        '
        Me.biClosedCurve.CategoryIndex = 0
        Me.biClosedCurve.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biClosedCurve.ID = "Closed Curve"
        Me.biClosedCurve.ImageIndex = 10
        Me.biClosedCurve.ImageList = Me.smBarItemImages
        Me.biClosedCurve.Tag = "ClosedCurveTool"
        Me.biClosedCurve.Text = "Closed Curve"
        Me.biClosedCurve.Tooltip = "Closed Curve"
        '
        'biSpline
        '
        Me.biSpline.CategoryIndex = 0
        Me.biSpline.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biSpline.ID = "Spline"
        Me.biSpline.ImageIndex = 8
        Me.biSpline.ImageList = Me.smBarItemImages
        Me.biSpline.Tag = "SplineTool"
        Me.biSpline.Text = "Spline"
        Me.biSpline.Tooltip = "Spline"
        '
        'biBezier
        '
        Me.biBezier.CategoryIndex = 0
        Me.biBezier.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biBezier.ID = "Bezier"
        Me.biBezier.ImageIndex = 64
        Me.biBezier.ImageList = Me.smBarItemImages
        Me.biBezier.Tag = "BezierTool"
        Me.biBezier.Text = "Bezier"
        Me.biBezier.Tooltip = "BezierTool"
        '
        'biText
        '
        Me.biText.CategoryIndex = 0
        Me.biText.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biText.ID = "Text"
        Me.biText.ImageIndex = 12
        Me.biText.ImageList = Me.smBarItemImages
        Me.biText.Tag = "TextTool"
        Me.biText.Text = "Text"
        Me.biText.Tooltip = "Text"
        '
        'biRichText
        '
        Me.biRichText.CategoryIndex = 0
        Me.biRichText.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biRichText.ID = "Rich Text"
        Me.biRichText.ImageIndex = 47
        Me.biRichText.ImageList = Me.smBarItemImages
        Me.biRichText.Tag = "RichTextTool"
        Me.biRichText.Text = "Rich Text"
        Me.biRichText.Tooltip = "Rich Text"
        '
        'biImage
        '
        Me.biImage.CategoryIndex = 0
        Me.biImage.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biImage.ID = "Image"
        Me.biImage.ImageIndex = 11
        Me.biImage.ImageList = Me.smBarItemImages
        Me.biImage.Tag = "ImageTool"
        Me.biImage.Text = "Image"
        Me.biImage.Tooltip = "Image"
        '
        'barNode
        '
        Me.barNode.AllowCustomizing = False
        Me.barNode.AllowHiding = False
        Me.barNode.AllowItemsReorderOnShrunk = False
        Me.barNode.BarName = "Node"
        Me.barNode.BarStyle = CType((Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle.Flat Or Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle.ShowCaptionInCustDialog), Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle)
        Me.barNode.Caption = "Node"
        Me.barNode.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.barItemGroup, Me.barItemUngroup, Me.barItemBringToFront, Me.barItemSendToBack, Me.barItemBringForward, Me.barItemSendBackward})
        Me.barNode.Manager = Me.childFrameBarManager
        '
        'barItemGroup
        '
        Me.barItemGroup.CategoryIndex = 2
        Me.barItemGroup.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.barItemGroup.Enabled = False
        Me.barItemGroup.ID = "Group"
        Me.barItemGroup.ImageIndex = 13
        Me.barItemGroup.ImageList = Me.smBarItemImages
        Me.barItemGroup.Tag = "GroupTool"
        Me.barItemGroup.Text = "Group"
        Me.barItemGroup.Tooltip = "Group"
        '
        'barItemUngroup
        '
        Me.barItemUngroup.CategoryIndex = 2
        Me.barItemUngroup.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.barItemUngroup.Enabled = False
        Me.barItemUngroup.ID = "Ungroup"
        Me.barItemUngroup.ImageIndex = 14
        Me.barItemUngroup.ImageList = Me.smBarItemImages
        Me.barItemUngroup.Tag = "UngroupTool"
        Me.barItemUngroup.Text = "Ungroup"
        Me.barItemUngroup.Tooltip = "Ungroup"
        '
        'barItemBringToFront
        '
        Me.barItemBringToFront.CategoryIndex = 1
        Me.barItemBringToFront.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.barItemBringToFront.ID = "Bring To Front"
        Me.barItemBringToFront.ImageIndex = 40
        Me.barItemBringToFront.ImageList = Me.smBarItemImages
        Me.barItemBringToFront.Text = "Bring To Front"
        Me.barItemBringToFront.Tooltip = "Bring To Front"
        '
        'barItemSendToBack
        '
        Me.barItemSendToBack.CategoryIndex = 1
        Me.barItemSendToBack.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.barItemSendToBack.ID = "Send To Back"
        Me.barItemSendToBack.ImageIndex = 42
        Me.barItemSendToBack.ImageList = Me.smBarItemImages
        Me.barItemSendToBack.Text = "Send To Back"
        Me.barItemSendToBack.Tooltip = "Send To Back"
        '
        'barItemBringForward
        '
        Me.barItemBringForward.CategoryIndex = 1
        Me.barItemBringForward.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.barItemBringForward.ID = "Bring Forward"
        Me.barItemBringForward.ImageIndex = 39
        Me.barItemBringForward.ImageList = Me.smBarItemImages
        Me.barItemBringForward.Text = "Bring Forward"
        Me.barItemBringForward.Tooltip = "Bring Forward"
        '
        'barItemSendBackward
        '
        Me.barItemSendBackward.CategoryIndex = 1
        Me.barItemSendBackward.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.barItemSendBackward.ID = "Send Backward"
        Me.barItemSendBackward.ImageIndex = 41
        Me.barItemSendBackward.ImageList = Me.smBarItemImages
        Me.barItemSendBackward.Text = "Send Backward"
        Me.barItemSendBackward.Tooltip = "Send Backward"
        '
        'barNudge
        '
        Me.barNudge.AllowCustomizing = False
        Me.barNudge.AllowHiding = False
        Me.barNudge.AllowItemsReorderOnShrunk = False
        Me.barNudge.BarName = "Nudge"
        Me.barNudge.BarStyle = CType((Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle.Flat Or Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle.ShowCaptionInCustDialog), Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle)
        Me.barNudge.Caption = "Nudge"
        Me.barNudge.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.biNudgeUp, Me.biNudgeDown, Me.biNudgeLeft, Me.biNudgeRight})
        Me.barNudge.Manager = Me.childFrameBarManager
        '
        'biNudgeUp
        '
        Me.biNudgeUp.CategoryIndex = 6
        Me.biNudgeUp.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biNudgeUp.ID = "Nudge Up"
        Me.biNudgeUp.ImageIndex = 21
        Me.biNudgeUp.ImageList = Me.smBarItemImages
        Me.biNudgeUp.Text = "Nudge Up"
        Me.biNudgeUp.Tooltip = "Nudge Up"
        '
        'biNudgeDown
        '
        Me.biNudgeDown.CategoryIndex = 6
        Me.biNudgeDown.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biNudgeDown.ID = "Nudge Down"
        Me.biNudgeDown.ImageIndex = 22
        Me.biNudgeDown.ImageList = Me.smBarItemImages
        Me.biNudgeDown.Text = "Nudge Down"
        Me.biNudgeDown.Tooltip = "Nudge Down"
        '
        'biNudgeLeft
        '
        Me.biNudgeLeft.CategoryIndex = 6
        Me.biNudgeLeft.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biNudgeLeft.ID = "Nudge Left"
        Me.biNudgeLeft.ImageIndex = 19
        Me.biNudgeLeft.ImageList = Me.smBarItemImages
        Me.biNudgeLeft.Text = "Nudge Left"
        Me.biNudgeLeft.Tooltip = "Nudge Left"
        '
        'biNudgeRight
        '
        Me.biNudgeRight.CategoryIndex = 6
        Me.biNudgeRight.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biNudgeRight.ID = "Nudge Right"
        Me.biNudgeRight.ImageIndex = 20
        Me.biNudgeRight.ImageList = Me.smBarItemImages
        Me.biNudgeRight.Text = "Nudge Right"
        Me.biNudgeRight.Tooltip = "Nudge Right"
        '
        'barLinks
        '
        Me.barLinks.AllowCustomizing = False
        Me.barLinks.AllowHiding = False
        Me.barLinks.AllowItemsReorderOnShrunk = False
        Me.barLinks.BarName = "Links"
        Me.barLinks.BarStyle = CType((Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle.Flat Or Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle.ShowCaptionInCustDialog), Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle)
        Me.barLinks.Caption = "Links"
        Me.barLinks.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.biItemLink, Me.biOrthogonalLink, Me.biDirectedLink})
        Me.barLinks.Manager = Me.childFrameBarManager
        '
        'biItemLink
        '
        Me.biItemLink.CategoryIndex = 5
        Me.biItemLink.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biItemLink.ID = "Link"
        Me.biItemLink.ImageIndex = 43
        Me.biItemLink.ImageList = Me.smBarItemImages
        Me.biItemLink.Text = "Link"
        Me.biItemLink.Tooltip = "Link"
        '
        'biOrthogonalLink
        '
        Me.biOrthogonalLink.CategoryIndex = 5
        Me.biOrthogonalLink.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biOrthogonalLink.ID = "Orthogonal Link"
        Me.biOrthogonalLink.ImageIndex = 44
        Me.biOrthogonalLink.ImageList = Me.smBarItemImages
        Me.biOrthogonalLink.Text = "Orthogonal Link"
        Me.biOrthogonalLink.Tooltip = "Orthogonal Link"
        '
        'biDirectedLink
        '
        Me.biDirectedLink.CategoryIndex = 5
        Me.biDirectedLink.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biDirectedLink.ID = "Directed Link"
        Me.biDirectedLink.ImageIndex = 45
        Me.biDirectedLink.ImageList = Me.smBarItemImages
        Me.biDirectedLink.Text = "Directed Link"
        Me.biDirectedLink.Tooltip = "Directed Link"
        '
        'barRotate
        '
        Me.barRotate.AllowCustomizing = False
        Me.barRotate.AllowHiding = False
        Me.barRotate.AllowItemsReorderOnShrunk = False
        Me.barRotate.BarName = "Rotate"
        Me.barRotate.BarStyle = CType((Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle.Flat Or Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle.ShowCaptionInCustDialog), Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle)
        Me.barRotate.Caption = "Rotate"
        Me.barRotate.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.barItemRotateLeft, Me.barItemRotateRight, Me.barItemFlipHorizental, Me.barItemFlipVertical})
        Me.barRotate.Manager = Me.childFrameBarManager
        '
        'barItemRotateLeft
        '
        Me.barItemRotateLeft.CategoryIndex = 3
        Me.barItemRotateLeft.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.barItemRotateLeft.ID = "Rotate Left"
        Me.barItemRotateLeft.ImageIndex = 35
        Me.barItemRotateLeft.ImageList = Me.smBarItemImages
        Me.barItemRotateLeft.Text = "Rotate Left"
        Me.barItemRotateLeft.Tooltip = "Rotate Left"
        '
        'barItemRotateRight
        '
        Me.barItemRotateRight.CategoryIndex = 3
        Me.barItemRotateRight.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.barItemRotateRight.ID = "Rotate Right"
        Me.barItemRotateRight.ImageIndex = 36
        Me.barItemRotateRight.ImageList = Me.smBarItemImages
        Me.barItemRotateRight.Text = "Rotate Right"
        Me.barItemRotateRight.Tooltip = "Rotate Right"
        '
        'barItemFlipHorizental
        '
        Me.barItemFlipHorizental.CategoryIndex = 4
        Me.barItemFlipHorizental.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.barItemFlipHorizental.ID = "Flip Vertical"
        Me.barItemFlipHorizental.ImageIndex = 38
        Me.barItemFlipHorizental.ImageList = Me.smBarItemImages
        Me.barItemFlipHorizental.Text = "Flip Horizontal"
        Me.barItemFlipHorizental.Tooltip = "Flip Vertical"
        '
        'barItemFlipVertical
        '
        Me.barItemFlipVertical.CategoryIndex = 4
        Me.barItemFlipVertical.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.barItemFlipVertical.ID = "Flip Horizontal"
        Me.barItemFlipVertical.ImageIndex = 37
        Me.barItemFlipVertical.ImageList = Me.smBarItemImages
        Me.barItemFlipVertical.Text = "Flip Vertical"
        Me.barItemFlipVertical.Tooltip = "Flip Horizontal"
        '
        'xpBarView
        '
        Me.xpBarView.AllowCustomizing = False
        Me.xpBarView.AllowHiding = False
        Me.xpBarView.AllowItemsReorderOnShrunk = False
        Me.xpBarView.BarName = "View"
        Me.xpBarView.BarStyle = CType((Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle.Flat Or Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle.ShowCaptionInCustDialog), Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle)
        Me.xpBarView.Caption = "View"
        Me.xpBarView.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.biPan, Me.biShowGrid, Me.biSnapToGrid, Me.biZoom, Me.cbiMagnification})
        Me.xpBarView.Manager = Me.childFrameBarManager
        '
        'biPan
        '
        Me.biPan.CategoryIndex = 7
        Me.biPan.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biPan.ID = "Pan"
        Me.biPan.ImageIndex = 15
        Me.biPan.ImageList = Me.smBarItemImages
        Me.biPan.Tag = "PanTool"
        Me.biPan.Text = "Pan"
        Me.biPan.Tooltip = "Pan"
        '
        'biShowGrid
        '
        Me.biShowGrid.CategoryIndex = 7
        Me.biShowGrid.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biShowGrid.ID = "Show Grid"
        Me.biShowGrid.ImageIndex = 17
        Me.biShowGrid.ImageList = Me.smBarItemImages
        Me.biShowGrid.Text = "Show Grid"
        Me.biShowGrid.Tooltip = "Show Grid"
        '
        'biSnapToGrid
        '
        Me.biSnapToGrid.CategoryIndex = 7
        Me.biSnapToGrid.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biSnapToGrid.ID = "Snap To Grid"
        Me.biSnapToGrid.ImageIndex = 18
        Me.biSnapToGrid.ImageList = Me.smBarItemImages
        Me.biSnapToGrid.Text = "Snap To Grid"
        Me.biSnapToGrid.Tooltip = "Snap To Grid"
        '
        'biZoom
        '
        Me.biZoom.CategoryIndex = 7
        Me.biZoom.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biZoom.ID = "Zoom"
        Me.biZoom.ImageIndex = 78
        Me.biZoom.ImageList = Me.smBarItemImages
        Me.biZoom.Tag = "ZoomTool"
        Me.biZoom.Text = "Zoom"
        Me.biZoom.Tooltip = "Zoom"
        '
        'cbiMagnification
        '
        Me.cbiMagnification.CategoryIndex = 7
        Me.cbiMagnification.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.cbiMagnification.Editable = False
        Me.cbiMagnification.ID = "Magnification"
        Me.cbiMagnification.MinWidth = 80
        Me.cbiMagnification.Text = "Magnification"
        Me.cbiMagnification.Tooltip = "Magnification"
        '
        'xpBarTextFormatting
        '
        Me.xpBarTextFormatting.AllowCustomizing = False
        Me.xpBarTextFormatting.AllowHiding = False
        Me.xpBarTextFormatting.AllowItemsReorderOnShrunk = False
        Me.xpBarTextFormatting.BarName = "Text Formatting"
        Me.xpBarTextFormatting.BarStyle = CType((Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle.Flat Or Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle.ShowCaptionInCustDialog), Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle)
        Me.xpBarTextFormatting.Caption = "Text Formatting"
        Me.xpBarTextFormatting.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.cbiFontFamily, Me.cbiFontSize, Me.biBoldText, Me.biItalicText, Me.biUnderlineText, Me.biStrikeoutText, Me.biAlignTextLeft, Me.biCenterText, Me.biAlignTextRight, Me.biTextColor})
        Me.xpBarTextFormatting.Manager = Me.childFrameBarManager
        '
        'cbiFontFamily
        '
        Me.cbiFontFamily.CategoryIndex = 8
        Me.cbiFontFamily.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.cbiFontFamily.Editable = False
        Me.cbiFontFamily.ID = "Font Family"
        Me.cbiFontFamily.MinWidth = 120
        Me.cbiFontFamily.Text = "Font Family"
        Me.cbiFontFamily.Tooltip = "Font Family"
        '
        'cbiFontSize
        '
        Me.cbiFontSize.CategoryIndex = 8
        Me.cbiFontSize.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.cbiFontSize.ID = "Point Size"
        Me.cbiFontSize.Text = "Font Size"
        Me.cbiFontSize.Tooltip = "Font Size"
        '
        'biBoldText
        '
        Me.biBoldText.CategoryIndex = 8
        Me.biBoldText.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biBoldText.ID = "Bold"
        Me.biBoldText.ImageIndex = 48
        Me.biBoldText.ImageList = Me.smBarItemImages
        Me.biBoldText.Shortcut = System.Windows.Forms.Shortcut.CtrlB
        Me.biBoldText.Text = "Bold"
        Me.biBoldText.Tooltip = "Bold"
        '
        'biItalicText
        '
        Me.biItalicText.CategoryIndex = 8
        Me.biItalicText.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biItalicText.ID = "Italic"
        Me.biItalicText.ImageIndex = 49
        Me.biItalicText.ImageList = Me.smBarItemImages
        Me.biItalicText.Shortcut = System.Windows.Forms.Shortcut.CtrlI
        Me.biItalicText.Text = "Italic"
        Me.biItalicText.Tooltip = "Italic"
        '
        'biUnderlineText
        '
        Me.biUnderlineText.CategoryIndex = 8
        Me.biUnderlineText.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biUnderlineText.ID = "Underline"
        Me.biUnderlineText.ImageIndex = 50
        Me.biUnderlineText.ImageList = Me.smBarItemImages
        Me.biUnderlineText.Shortcut = System.Windows.Forms.Shortcut.CtrlU
        Me.biUnderlineText.Text = "Underline"
        Me.biUnderlineText.Tooltip = "Underline"
        '
        'biStrikeoutText
        '
        Me.biStrikeoutText.CategoryIndex = 8
        Me.biStrikeoutText.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biStrikeoutText.ID = "Strikeout"
        Me.biStrikeoutText.ImageIndex = 63
        Me.biStrikeoutText.ImageList = Me.smBarItemImages
        Me.biStrikeoutText.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.biStrikeoutText.Text = "Strikeout"
        Me.biStrikeoutText.Tooltip = "Strikeout"
        '
        'biAlignTextLeft
        '
        Me.biAlignTextLeft.CategoryIndex = 8
        Me.biAlignTextLeft.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biAlignTextLeft.ID = "Align Text Left"
        Me.biAlignTextLeft.ImageIndex = 51
        Me.biAlignTextLeft.ImageList = Me.smBarItemImages
        Me.biAlignTextLeft.Shortcut = System.Windows.Forms.Shortcut.CtrlL
        Me.biAlignTextLeft.Text = "Align Text Left"
        Me.biAlignTextLeft.Tooltip = "Align Text Left"
        '
        'biCenterText
        '
        Me.biCenterText.CategoryIndex = 8
        Me.biCenterText.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biCenterText.ID = "Center Text"
        Me.biCenterText.ImageIndex = 52
        Me.biCenterText.ImageList = Me.smBarItemImages
        Me.biCenterText.Shortcut = System.Windows.Forms.Shortcut.CtrlE
        Me.biCenterText.Text = "Center Text"
        Me.biCenterText.Tooltip = "Center Text"
        '
        'biAlignTextRight
        '
        Me.biAlignTextRight.CategoryIndex = 8
        Me.biAlignTextRight.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biAlignTextRight.ID = "Align Text Right"
        Me.biAlignTextRight.ImageIndex = 53
        Me.biAlignTextRight.ImageList = Me.smBarItemImages
        Me.biAlignTextRight.Shortcut = System.Windows.Forms.Shortcut.CtrlR
        Me.biAlignTextRight.Text = "Align Text Right"
        Me.biAlignTextRight.Tooltip = "Align Text Right"
        '
        'biTextColor
        '
        Me.biTextColor.CategoryIndex = 8
        Me.biTextColor.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biTextColor.ID = "Text Color"
        Me.biTextColor.ImageIndex = 54
        Me.biTextColor.ImageList = Me.smBarItemImages
        Me.biTextColor.Text = "Text Color"
        Me.biTextColor.Tooltip = "Text Color"
        '
        'barLayout
        '
        Me.barLayout.AllowCustomizing = False
        Me.barLayout.AllowHiding = False
        Me.barLayout.AllowItemsReorderOnShrunk = False
        Me.barLayout.BarName = "Layout"
        Me.barLayout.BarStyle = CType((Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle.Flat Or Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle.ShowCaptionInCustDialog), Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle)
        Me.barLayout.Caption = "Layout"
        Me.barLayout.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.barItemSpaceAcross, Me.barItemSpaceDown, Me.barItemSameWidth, Me.barItemSameHeight, Me.barItemSameSize})
        Me.barLayout.Manager = Me.childFrameBarManager
        '
        'barItemSpaceAcross
        '
        Me.barItemSpaceAcross.CategoryIndex = 11
        Me.barItemSpaceAcross.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.barItemSpaceAcross.ID = "Space Across"
        Me.barItemSpaceAcross.ImageIndex = 65
        Me.barItemSpaceAcross.ImageList = Me.smBarItemImages
        Me.barItemSpaceAcross.Text = "Space Across"
        Me.barItemSpaceAcross.Tooltip = "Space Across"
        '
        'barItemSpaceDown
        '
        Me.barItemSpaceDown.CategoryIndex = 11
        Me.barItemSpaceDown.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.barItemSpaceDown.ID = "Space Down"
        Me.barItemSpaceDown.ImageIndex = 66
        Me.barItemSpaceDown.ImageList = Me.smBarItemImages
        Me.barItemSpaceDown.Text = "Space Down"
        Me.barItemSpaceDown.Tooltip = "Space Down"
        '
        'barItemSameWidth
        '
        Me.barItemSameWidth.CategoryIndex = 11
        Me.barItemSameWidth.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.barItemSameWidth.ID = "Same Width"
        Me.barItemSameWidth.ImageIndex = 67
        Me.barItemSameWidth.ImageList = Me.smBarItemImages
        Me.barItemSameWidth.Text = "Same Width"
        Me.barItemSameWidth.Tooltip = "Same Width"
        '
        'barItemSameHeight
        '
        Me.barItemSameHeight.CategoryIndex = 11
        Me.barItemSameHeight.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.barItemSameHeight.ID = "Same Height"
        Me.barItemSameHeight.ImageIndex = 68
        Me.barItemSameHeight.ImageList = Me.smBarItemImages
        Me.barItemSameHeight.Text = "Same Height"
        Me.barItemSameHeight.Tooltip = "Same Height"
        '
        'barItemSameSize
        '
        Me.barItemSameSize.CategoryIndex = 11
        Me.barItemSameSize.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.barItemSameSize.ID = "Same Size"
        Me.barItemSameSize.ImageIndex = 69
        Me.barItemSameSize.ImageList = Me.smBarItemImages
        Me.barItemSameSize.Text = "Same Size"
        Me.barItemSameSize.Tooltip = "Same Size"
        '
        'barAlign
        '
        Me.barAlign.AllowCustomizing = False
        Me.barAlign.AllowHiding = False
        Me.barAlign.AllowItemsReorderOnShrunk = False
        Me.barAlign.AllowResizing = False
        Me.barAlign.BarName = "Align"
        Me.barAlign.BarStyle = CType((Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle.Flat Or Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle.ShowCaptionInCustDialog), Syncfusion.Windows.Forms.Tools.XPMenus.BarStyle)
        Me.barAlign.Caption = "Align"
        Me.barAlign.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.barItemAlignLeft, Me.barItemAlignCenter, Me.barItemAlignRight, Me.barItemAlignTop, Me.barItemAlignMiddle, Me.barItemAlignBottom})
        Me.barAlign.Manager = Me.childFrameBarManager
        '
        'barItemAlignLeft
        '
        Me.barItemAlignLeft.CategoryIndex = 10
        Me.barItemAlignLeft.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.barItemAlignLeft.ID = "Align Left"
        Me.barItemAlignLeft.ImageIndex = 70
        Me.barItemAlignLeft.ImageList = Me.smBarItemImages
        Me.barItemAlignLeft.Text = "Align Left"
        Me.barItemAlignLeft.Tooltip = "Align Left"
        '
        'barItemAlignCenter
        '
        Me.barItemAlignCenter.CategoryIndex = 10
        Me.barItemAlignCenter.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.barItemAlignCenter.ID = "Align Center"
        Me.barItemAlignCenter.ImageIndex = 71
        Me.barItemAlignCenter.ImageList = Me.smBarItemImages
        Me.barItemAlignCenter.Text = "Align Center"
        Me.barItemAlignCenter.Tooltip = "Align Center"
        '
        'barItemAlignRight
        '
        Me.barItemAlignRight.CategoryIndex = 10
        Me.barItemAlignRight.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.barItemAlignRight.ID = "Align Right"
        Me.barItemAlignRight.ImageIndex = 72
        Me.barItemAlignRight.ImageList = Me.smBarItemImages
        Me.barItemAlignRight.Text = "Align Right"
        Me.barItemAlignRight.Tooltip = "Align Right"
        '
        'barItemAlignTop
        '
        Me.barItemAlignTop.CategoryIndex = 10
        Me.barItemAlignTop.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.barItemAlignTop.ID = "Align Top"
        Me.barItemAlignTop.ImageIndex = 73
        Me.barItemAlignTop.ImageList = Me.smBarItemImages
        Me.barItemAlignTop.Text = "Align Top"
        Me.barItemAlignTop.Tooltip = "Align Top"
        '
        'barItemAlignMiddle
        '
        Me.barItemAlignMiddle.CategoryIndex = 10
        Me.barItemAlignMiddle.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.barItemAlignMiddle.ID = "Align Middle"
        Me.barItemAlignMiddle.ImageIndex = 74
        Me.barItemAlignMiddle.ImageList = Me.smBarItemImages
        Me.barItemAlignMiddle.Text = "Align Middle"
        Me.barItemAlignMiddle.Tooltip = "Align Middle"
        '
        'barItemAlignBottom
        '
        Me.barItemAlignBottom.CategoryIndex = 10
        Me.barItemAlignBottom.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.barItemAlignBottom.ID = "Align Bottom"
        Me.barItemAlignBottom.ImageIndex = 75
        Me.barItemAlignBottom.ImageList = Me.smBarItemImages
        Me.barItemAlignBottom.Text = "Align Bottom"
        Me.barItemAlignBottom.Tooltip = "Align Bottom"
        '
        'barItemLoadScript
        '
        Me.barItemLoadScript.CategoryIndex = 9
        Me.barItemLoadScript.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.barItemLoadScript.ID = "Load Script"
        Me.barItemLoadScript.ImageIndex = 55
        Me.barItemLoadScript.ImageList = Me.smBarItemImages
        Me.barItemLoadScript.Text = "Load Script"
        Me.barItemLoadScript.Tooltip = "Load Script"
        '
        'barItemRunScript
        '
        Me.barItemRunScript.CategoryIndex = 9
        Me.barItemRunScript.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.barItemRunScript.ID = "Run Script"
        Me.barItemRunScript.ImageIndex = 56
        Me.barItemRunScript.ImageList = Me.smBarItemImages
        Me.barItemRunScript.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.barItemRunScript.Text = "Run Script"
        Me.barItemRunScript.Tooltip = "Run Script"
        '
        'barItemEditScript
        '
        Me.barItemEditScript.CategoryIndex = 9
        Me.barItemEditScript.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.barItemEditScript.ID = "Edit Script"
        Me.barItemEditScript.ImageIndex = 57
        Me.barItemEditScript.ImageList = Me.smBarItemImages
        Me.barItemEditScript.Text = "Edit Script"
        Me.barItemEditScript.Tooltip = "Edit Script"
        '
        'barItemStopScript
        '
        Me.barItemStopScript.CategoryIndex = 9
        Me.barItemStopScript.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.barItemStopScript.ID = "Stop Script"
        Me.barItemStopScript.ImageIndex = 58
        Me.barItemStopScript.ImageList = Me.smBarItemImages
        Me.barItemStopScript.Shortcut = System.Windows.Forms.Shortcut.CtrlF5
        Me.barItemStopScript.Text = "Stop Script"
        Me.barItemStopScript.Tooltip = "Stop Script"
        '
        'biSuperscript
        '
        Me.biSuperscript.CategoryIndex = 8
        Me.biSuperscript.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biSuperscript.ID = "Superscript"
        Me.biSuperscript.ImageIndex = 59
        Me.biSuperscript.ImageList = Me.smBarItemImages
        Me.biSuperscript.Text = "Superscript"
        Me.biSuperscript.Tooltip = "Superscript"
        '
        'biSubscript
        '
        Me.biSubscript.CategoryIndex = 8
        Me.biSubscript.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biSubscript.ID = "Subscript"
        Me.biSubscript.ImageIndex = 60
        Me.biSubscript.ImageList = Me.smBarItemImages
        Me.biSubscript.Text = "Subscript"
        Me.biSubscript.Tooltip = "Subscript"
        '
        'biUpper
        '
        Me.biUpper.CategoryIndex = 8
        Me.biUpper.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biUpper.ID = "Upper"
        Me.biUpper.ImageIndex = 61
        Me.biUpper.ImageList = Me.smBarItemImages
        Me.biUpper.Text = "Upper"
        '
        'biLower
        '
        Me.biLower.CategoryIndex = 8
        Me.biLower.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biLower.ID = "Lower"
        Me.biLower.ImageIndex = 62
        Me.biLower.ImageList = Me.smBarItemImages
        Me.biLower.Text = "Lower"
        '
        'ParentBarItem1
        '
        Me.ParentBarItem1.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.ParentBarItem1.ID = "_1"
        Me.ParentBarItem1.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.biOpenSymbolProperty, Me.pbiAlign, Me.pbiFlip, Me.pbiGrouping, Me.pbiOrder, Me.pbiRotate, Me.pbiResize, Me.biLayOutModes, Me.biFillColor, Me.biLineColor, Me.cboBarDashStyle, Me.txtBarLineWidth})
        Me.ParentBarItem1.SeparatorIndices.AddRange(New Integer() {1, 8, 9, 10, 11})
        '
        'biOpenSymbolProperty
        '
        Me.biOpenSymbolProperty.CategoryIndex = 12
        Me.biOpenSymbolProperty.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biOpenSymbolProperty.ID = "OpenSymbolProperty"
        Me.biOpenSymbolProperty.ImageList = Me.smBarItemImages
        Me.biOpenSymbolProperty.Text = "Open Symbol &Property"
        '
        'pbiAlign
        '
        Me.pbiAlign.CategoryIndex = 12
        Me.pbiAlign.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.pbiAlign.ID = "Align"
        Me.pbiAlign.ImageIndex = 73
        Me.pbiAlign.ImageList = Me.smBarItemImages
        Me.pbiAlign.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.biAlignLeft, Me.biAlignCenter, Me.biAlignRight, Me.biAlignTop, Me.biAlignMiddle, Me.biAlignBottom})
        Me.pbiAlign.Style = Syncfusion.Windows.Forms.VisualStyle.Office2007
        Me.pbiAlign.Text = "Align"
        '
        'biAlignLeft
        '
        Me.biAlignLeft.CategoryIndex = 12
        Me.biAlignLeft.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biAlignLeft.ID = "Align Left_1"
        Me.biAlignLeft.ImageIndex = 70
        Me.biAlignLeft.ImageList = Me.smBarItemImages
        Me.biAlignLeft.Text = "Align Left"
        '
        'biAlignCenter
        '
        Me.biAlignCenter.CategoryIndex = 12
        Me.biAlignCenter.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biAlignCenter.ID = "Align Center_1"
        Me.biAlignCenter.ImageIndex = 71
        Me.biAlignCenter.ImageList = Me.smBarItemImages
        Me.biAlignCenter.Text = "Align Center"
        '
        'biAlignRight
        '
        Me.biAlignRight.CategoryIndex = 12
        Me.biAlignRight.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biAlignRight.ID = "Align Right_1"
        Me.biAlignRight.ImageIndex = 72
        Me.biAlignRight.ImageList = Me.smBarItemImages
        Me.biAlignRight.Text = "Align Right"
        '
        'biAlignTop
        '
        Me.biAlignTop.CategoryIndex = 12
        Me.biAlignTop.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biAlignTop.ID = "Align Top_1"
        Me.biAlignTop.ImageIndex = 73
        Me.biAlignTop.ImageList = Me.smBarItemImages
        Me.biAlignTop.Text = "Align Top"
        '
        'biAlignMiddle
        '
        Me.biAlignMiddle.CategoryIndex = 12
        Me.biAlignMiddle.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biAlignMiddle.ID = "Align Middle_1"
        Me.biAlignMiddle.ImageIndex = 74
        Me.biAlignMiddle.ImageList = Me.smBarItemImages
        Me.biAlignMiddle.Text = "Align Middle"
        '
        'biAlignBottom
        '
        Me.biAlignBottom.CategoryIndex = 12
        Me.biAlignBottom.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biAlignBottom.ID = "Align Bottom_1"
        Me.biAlignBottom.ImageIndex = 75
        Me.biAlignBottom.ImageList = Me.smBarItemImages
        Me.biAlignBottom.Text = "Align Bottom"
        '
        'pbiFlip
        '
        Me.pbiFlip.CategoryIndex = 12
        Me.pbiFlip.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.pbiFlip.ID = "Flip"
        Me.pbiFlip.ImageIndex = 38
        Me.pbiFlip.ImageList = Me.smBarItemImages
        Me.pbiFlip.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.biFlipHorizontally, Me.biFlipVertically, Me.biFlipBoth})
        Me.pbiFlip.Style = Syncfusion.Windows.Forms.VisualStyle.Office2007
        Me.pbiFlip.Text = "Flip"
        '
        'biFlipHorizontally
        '
        Me.biFlipHorizontally.CategoryIndex = 12
        Me.biFlipHorizontally.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biFlipHorizontally.ID = "Flip Horizontally"
        Me.biFlipHorizontally.ImageIndex = 38
        Me.biFlipHorizontally.ImageList = Me.smBarItemImages
        Me.biFlipHorizontally.Text = "Flip Horizontally"
        '
        'biFlipVertically
        '
        Me.biFlipVertically.CategoryIndex = 12
        Me.biFlipVertically.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biFlipVertically.ID = "Flip Vertically"
        Me.biFlipVertically.ImageIndex = 37
        Me.biFlipVertically.ImageList = Me.smBarItemImages
        Me.biFlipVertically.Text = "Flip Vertically"
        '
        'biFlipBoth
        '
        Me.biFlipBoth.CategoryIndex = 12
        Me.biFlipBoth.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biFlipBoth.ID = "Flip Both"
        Me.biFlipBoth.ImageList = Me.smBarItemImages
        Me.biFlipBoth.Text = "Flip Both"
        '
        'pbiGrouping
        '
        Me.pbiGrouping.CategoryIndex = 12
        Me.pbiGrouping.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.pbiGrouping.ID = "Gruping"
        Me.pbiGrouping.ImageIndex = 13
        Me.pbiGrouping.ImageList = Me.smBarItemImages
        Me.pbiGrouping.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.biGroup, Me.biUnGroup})
        Me.pbiGrouping.Style = Syncfusion.Windows.Forms.VisualStyle.Office2007
        Me.pbiGrouping.Text = "Gruping"
        '
        'biGroup
        '
        Me.biGroup.CategoryIndex = 12
        Me.biGroup.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biGroup.ID = "Group_1"
        Me.biGroup.ImageIndex = 13
        Me.biGroup.ImageList = Me.smBarItemImages
        Me.biGroup.Text = "Group"
        '
        'biUnGroup
        '
        Me.biUnGroup.CategoryIndex = 12
        Me.biUnGroup.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biUnGroup.ID = "UnGroup"
        Me.biUnGroup.ImageIndex = 14
        Me.biUnGroup.ImageList = Me.smBarItemImages
        Me.biUnGroup.Text = "UnGroup"
        '
        'pbiOrder
        '
        Me.pbiOrder.CategoryIndex = 12
        Me.pbiOrder.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.pbiOrder.ID = "Order"
        Me.pbiOrder.ImageIndex = 39
        Me.pbiOrder.ImageList = Me.smBarItemImages
        Me.pbiOrder.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.biBringToFront, Me.biBringForward, Me.biSendBackward, Me.biSendToBack})
        Me.pbiOrder.Style = Syncfusion.Windows.Forms.VisualStyle.Office2007
        Me.pbiOrder.Text = "Order"
        '
        'biBringToFront
        '
        Me.biBringToFront.CategoryIndex = 12
        Me.biBringToFront.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biBringToFront.ID = "Bring To Front_1"
        Me.biBringToFront.ImageIndex = 40
        Me.biBringToFront.ImageList = Me.smBarItemImages
        Me.biBringToFront.Text = "Bring To Front"
        '
        'biBringForward
        '
        Me.biBringForward.CategoryIndex = 12
        Me.biBringForward.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biBringForward.ID = "Bring Forward_1"
        Me.biBringForward.ImageIndex = 39
        Me.biBringForward.ImageList = Me.smBarItemImages
        Me.biBringForward.Text = "Bring Forward"
        '
        'biSendBackward
        '
        Me.biSendBackward.CategoryIndex = 12
        Me.biSendBackward.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biSendBackward.ID = "Send Backward_1"
        Me.biSendBackward.ImageIndex = 41
        Me.biSendBackward.ImageList = Me.smBarItemImages
        Me.biSendBackward.Text = "Send Backward"
        '
        'biSendToBack
        '
        Me.biSendToBack.CategoryIndex = 12
        Me.biSendToBack.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biSendToBack.ID = "Send To Back_1"
        Me.biSendToBack.ImageIndex = 42
        Me.biSendToBack.ImageList = Me.smBarItemImages
        Me.biSendToBack.Text = "Send To Back"
        '
        'pbiRotate
        '
        Me.pbiRotate.CategoryIndex = 12
        Me.pbiRotate.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.pbiRotate.ID = "Rotate"
        Me.pbiRotate.ImageIndex = 35
        Me.pbiRotate.ImageList = Me.smBarItemImages
        Me.pbiRotate.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.biRotate90Clockwise, Me.biRotate90CounterClockwise})
        Me.pbiRotate.Style = Syncfusion.Windows.Forms.VisualStyle.Office2007
        Me.pbiRotate.Text = "Rotate"
        '
        'biRotate90Clockwise
        '
        Me.biRotate90Clockwise.CategoryIndex = 12
        Me.biRotate90Clockwise.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biRotate90Clockwise.ID = "Rotate 90 Clockwise"
        Me.biRotate90Clockwise.ImageIndex = 36
        Me.biRotate90Clockwise.ImageList = Me.smBarItemImages
        Me.biRotate90Clockwise.Text = "Rotate 90 Clockwise"
        '
        'biRotate90CounterClockwise
        '
        Me.biRotate90CounterClockwise.CategoryIndex = 12
        Me.biRotate90CounterClockwise.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biRotate90CounterClockwise.ID = "Rotate90 Counter-Clockwise"
        Me.biRotate90CounterClockwise.ImageIndex = 35
        Me.biRotate90CounterClockwise.ImageList = Me.smBarItemImages
        Me.biRotate90CounterClockwise.Text = "Rotate90 CounterClockwise"
        '
        'pbiResize
        '
        Me.pbiResize.CategoryIndex = 12
        Me.pbiResize.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.pbiResize.ID = "Resize"
        Me.pbiResize.ImageIndex = 69
        Me.pbiResize.ImageList = Me.smBarItemImages
        Me.pbiResize.Items.AddRange(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem() {Me.biSameWidth, Me.biSameHeight, Me.biSameSize, Me.biSpaceAcross, Me.biSpaceDown})
        Me.pbiResize.Style = Syncfusion.Windows.Forms.VisualStyle.Office2007
        Me.pbiResize.Text = "Resize"
        '
        'biSameWidth
        '
        Me.biSameWidth.CategoryIndex = 12
        Me.biSameWidth.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biSameWidth.ID = "Same Width_1"
        Me.biSameWidth.ImageIndex = 67
        Me.biSameWidth.ImageList = Me.smBarItemImages
        Me.biSameWidth.Text = "Same Width"
        '
        'biSameHeight
        '
        Me.biSameHeight.CategoryIndex = 12
        Me.biSameHeight.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biSameHeight.ID = "Same Height_1"
        Me.biSameHeight.ImageIndex = 68
        Me.biSameHeight.ImageList = Me.smBarItemImages
        Me.biSameHeight.Text = "Same Height"
        '
        'biSameSize
        '
        Me.biSameSize.CategoryIndex = 12
        Me.biSameSize.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biSameSize.ID = "Same Size_1"
        Me.biSameSize.ImageIndex = 69
        Me.biSameSize.ImageList = Me.smBarItemImages
        Me.biSameSize.Text = "Same Size"
        '
        'biSpaceAcross
        '
        Me.biSpaceAcross.CategoryIndex = 12
        Me.biSpaceAcross.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biSpaceAcross.ID = "Space Across_1"
        Me.biSpaceAcross.ImageIndex = 65
        Me.biSpaceAcross.ImageList = Me.smBarItemImages
        Me.biSpaceAcross.Text = "Space Across"
        '
        'biSpaceDown
        '
        Me.biSpaceDown.CategoryIndex = 12
        Me.biSpaceDown.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biSpaceDown.ID = "Space Down_1"
        Me.biSpaceDown.ImageIndex = 66
        Me.biSpaceDown.ImageList = Me.smBarItemImages
        Me.biSpaceDown.Text = "Space Down"
        '
        'biLayOutModes
        '
        Me.biLayOutModes.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biLayOutModes.ID = "&Lay out modes"
        Me.biLayOutModes.ImageIndex = 21
        Me.biLayOutModes.ImageList = Me.smBarItemImages
        Me.biLayOutModes.Text = "&Lay out modes"
        '
        'biFillColor
        '
        Me.biFillColor.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biFillColor.ID = "Fill Color"
        Me.biFillColor.ImageIndex = 76
        Me.biFillColor.ImageList = Me.smBarItemImages
        Me.biFillColor.Text = "Fill Color"
        '
        'biLineColor
        '
        Me.biLineColor.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biLineColor.ID = "Line C&olor"
        Me.biLineColor.ImageIndex = 77
        Me.biLineColor.ImageList = Me.smBarItemImages
        Me.biLineColor.Text = "Line C&olor"
        '
        'cboBarDashStyle
        '
        Me.cboBarDashStyle.ChoiceList.AddRange(New String() {"Solid", "Dash", "Dot", "DashDot", "DashDotDot"})
        Me.cboBarDashStyle.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.cboBarDashStyle.ID = "Dash Style:"
        Me.cboBarDashStyle.ImageList = Me.smBarItemImages
        Me.cboBarDashStyle.MinWidth = 100
        Me.cboBarDashStyle.Text = "Dash Style:"
        '
        'txtBarLineWidth
        '
        Me.txtBarLineWidth.CategoryIndex = 12
        Me.txtBarLineWidth.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txtBarLineWidth.ID = "tboxBarItemLineWidth_1"
        Me.txtBarLineWidth.ImageIndex = 51
        Me.txtBarLineWidth.ImageList = Me.smBarItemImages
        Me.txtBarLineWidth.MinWidth = 5
        Me.txtBarLineWidth.Text = "Line Width"
        Me.txtBarLineWidth.Value = ""
        '
        'biAlign
        '
        Me.biAlign.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biAlign.ID = "&Align"
        Me.biAlign.Text = "&Align"
        '
        'biFlip
        '
        Me.biFlip.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biFlip.ID = "&Flip"
        Me.biFlip.ImageIndex = 38
        Me.biFlip.ImageList = Me.smBarItemImages
        Me.biFlip.Text = "&Flip"
        '
        'biGrouping
        '
        Me.biGrouping.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biGrouping.ID = "&Grouping"
        Me.biGrouping.ImageList = Me.smBarItemImages
        Me.biGrouping.Text = "&Grouping"
        '
        'biOrder
        '
        Me.biOrder.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biOrder.ID = "&Order"
        Me.biOrder.ImageIndex = 39
        Me.biOrder.ImageList = Me.smBarItemImages
        Me.biOrder.Text = "&Order"
        '
        'biRotate
        '
        Me.biRotate.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biRotate.ID = "&Rotate"
        Me.biRotate.ImageIndex = 36
        Me.biRotate.ImageList = Me.smBarItemImages
        Me.biRotate.Text = "&Rotate"
        '
        'biResize
        '
        Me.biResize.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.biResize.ID = "&Resize"
        Me.biResize.ImageIndex = 69
        Me.biResize.ImageList = Me.smBarItemImages
        Me.biResize.Text = "&Resize"
        '
        'txtBarItemLineWidth
        '
        Me.txtBarItemLineWidth.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.txtBarItemLineWidth.ID = "Line Width"
        Me.txtBarItemLineWidth.Text = "Line Width"
        '
        'TextBoxBarItem1
        '
        Me.TextBoxBarItem1.CustomTextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.TextBoxBarItem1.ID = "tboxBarItemLineWidth"
        Me.TextBoxBarItem1.Text = "tboxBarItemLineWidth"
        Me.TextBoxBarItem1.Value = ""
        '
        'PopupMenu1
        '
        Me.PopupMenu1.ParentBarItem = Me.ParentBarItem1
        '
        'popupMenusManager1
        '
        Me.popupMenusManager1.ParentForm = Me
        '
        'ColorPickerUIAdv1
        '
        Me.ColorPickerUIAdv1.RecentGroup.Name = "RecentColors"
        Me.ColorPickerUIAdv1.RecentGroup.Visible = False
        Me.ColorPickerUIAdv1.StandardGroup.Name = "StandardColors"
        Me.ColorPickerUIAdv1.ThemeGroup.IsSubItemsVisible = True
        Me.ColorPickerUIAdv1.ThemeGroup.Name = "ThemeColors"
        Me.ColorPickerUIAdv1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ColorPickerUIAdv1.ColorItemSize = New System.Drawing.Size(13, 13)
        Me.ColorPickerUIAdv1.Location = New System.Drawing.Point(186, 110)
        Me.ColorPickerUIAdv1.MinimumSize = New System.Drawing.Size(136, 195)
        Me.ColorPickerUIAdv1.Name = "ColorPickerUIAdv1"
        Me.ColorPickerUIAdv1.SelectedColor = System.Drawing.Color.Empty
        Me.ColorPickerUIAdv1.Size = New System.Drawing.Size(172, 195)
        Me.ColorPickerUIAdv1.TabIndex = 15
        Me.ColorPickerUIAdv1.Text = "ColorPickerUIAdv1"
        Me.ColorPickerUIAdv1.Visible = False
        '
        'SymbolForm
        '
        Me.AllowDrop = True
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(544, 414)
        Me.ControlBox = False
        Me.Controls.Add(Me.ColorPickerUIAdv1)
        Me.Controls.Add(Me.diagram2)
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SymbolForm"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Symbol"
        CType(Me.diagram2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.document, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.childFrameBarManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbiMagnification, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbiFontFamily, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbiFontSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboBarDashStyle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBarItemLineWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
End Namespace
