' Stand-in for the Syncfusion WinForms libraries (not the vendor's code): types and members written from this project's callers.
Namespace Syncfusion.Windows.Forms.Diagram
    Public Enum MeasureUnits
        Pixel
        Coordinates
    End Enum
    Public Enum CollectionExChangeType
        Insert
        Remove
        [Set]
        Clear
    End Enum
    Public Enum PathGradientBrushStyle
        Rectangle
        RectangleCenter
        Rectangular
    End Enum
    Public Interface INode
    End Interface
    Public Interface ILayerContainer
    End Interface
    Public Interface IUnitIndependent
        Sub SetPinPoint(pt As PointF, units As MeasureUnits)
    End Interface
    Public Class EditStyle
        Public Property Enabled As Boolean = True
        Public Property AllowSelect As Boolean = True
    End Class
    Public Class LineStyle
        Public Property LineWidth As Single = 1
        Public Property LineColor As Color = Color.Black
        Public Property DashPattern As Single()
        Public Property DashStyle As System.Drawing.Drawing2D.DashStyle
    End Class
    Public Class FillStyle
        Public Property Color As Color
        Public Property ColorAlphaFactor As Integer = 255
        Public Property ForeColor As Color
        Public Property ForeColorAlphaFactor As Integer = 255
    End Class
    Public Enum FillStyleType
        Solid
        Texture
    End Enum
    Public Class BackgroundStyle
        Inherits FillStyle
        Public Property Type As FillStyleType
        Public Property Texture As Image
        Public Property PathBrushStyle As PathGradientBrushStyle
        Public Property TextureWrapMode As System.Drawing.Drawing2D.WrapMode
    End Class
    Public Class ShadowStyle
        Inherits FillStyle
    End Class
    Public Class PageScale
        Public Property DisplayName As String
        Public Property Width As Single = 1
        Public Property Height As Single = 1
    End Class
    Public Class PageSize
        Public Sub New()
        End Sub
        Public Sub New(width As Single, height As Single)
            Me.Width = width : Me.Height = height
        End Sub
        Public Property Width As Single
        Public Property Height As Single
    End Class
    Public Class Node
        Implements INode
        Implements IUnitIndependent
        Public Sub New()
        End Sub
        Public Property Name As String
        Public Property Tag As Object
        Public Property Visible As Boolean = True
        Public Property Size As SizeF
        Public Property PinPoint As PointF
        Public Property PinPointOffset As SizeF
        Public Property RotationAngle As Single
        Public Property FlipX As Boolean
        Public Property FlipY As Boolean
        Public Property ZOrder As Integer
        Public Property EnableCentralPort As Boolean
        Public ReadOnly Property EditStyle As New EditStyle
        Public ReadOnly Property LineStyle As New LineStyle
        Public ReadOnly Property BoundingRectangle As RectangleF
            Get
                Return New RectangleF(PinPoint.X - PinPointOffset.Width, PinPoint.Y - PinPointOffset.Height, Size.Width, Size.Height)
            End Get
        End Property
        Public ReadOnly Property Layers As New LayerCollection
        Public ReadOnly Property Root As ILayerContainer
        Public ReadOnly Property Parent As Node
        Public Sub SetPinPoint(pt As PointF, units As MeasureUnits) Implements IUnitIndependent.SetPinPoint
            PinPoint = pt
        End Sub
        Public Overridable Function Clone() As Object
            Return MemberwiseClone()
        End Function
    End Class
    Public Class Group
        Inherits Node
    End Class
    Public Class Symbol
        Inherits Group
    End Class
    Public Class TextNode
        Inherits Node
        Public Property Text As String
    End Class
    Public Class NodeCollection
        Inherits CollectionBase
        Public Function Add(n As Node) As Integer
            Return List.Add(n)
        End Function
        Public Function IndexOf(n As Node) As Integer
            Return List.IndexOf(n)
        End Function
        Public Function Contains(n As Node) As Boolean
            Return List.Contains(n)
        End Function
        Public ReadOnly Property First As Node
            Get
                Return If(List.Count > 0, CType(List(0), Node), Nothing)
            End Get
        End Property
        Default Public Overloads ReadOnly Property Item(index As Integer) As Node
            Get
                Return CType(List(index), Node)
            End Get
        End Property
        Default Public Overloads ReadOnly Property Item(name As String) As Node
            Get
                For Each n As Node In List
                    If n.Name = name Then Return n
                Next
                Return Nothing
            End Get
        End Property
    End Class
    Public Class Layer
        Public Sub New()
        End Sub
        Public Sub New(owner As ILayerContainer, name As String)
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Nodes.Count
            End Get
        End Property
        Public Property Name As String
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
        Public ReadOnly Property Nodes As New NodeCollection
        Public Sub RemoveAll()
        End Sub
    End Class
    Public Class LayerCollection
        Inherits CollectionBase
        Public Function Add(l As Layer) As Integer
            Return List.Add(l)
        End Function
        Public Sub AddRange(other As LayerCollection)
            For Each l As Layer In other : List.Add(l) : Next
        End Sub
        Default Public ReadOnly Property Item(index As Integer) As Layer
            Get
                Return CType(List(index), Layer)
            End Get
        End Property
    End Class
    Public Class Model
        Inherits Component
        Implements ILayerContainer
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
        End Sub
        Public ReadOnly Property Nodes As New NodeCollection
        Public ReadOnly Property Layers As New LayerCollection
        Public Function AppendChild(n As Node) As Integer
            Return Nodes.Add(n)
        End Function
        Public Function RemoveChild(n As Node) As Boolean
            Return True
        End Function
        Public Sub BeginUpdate()
        End Sub
        Public Sub EndUpdate()
        End Sub
        Public Sub Clear()
            Nodes.Clear()
        End Sub
        Public Property Modified As Boolean
        Public ReadOnly Property HistoryManager As New HistoryManager
        Public Sub BringToFront(n As Node)
        End Sub
        Public ReadOnly Property BackgroundStyle As New BackgroundStyle
        Public ReadOnly Property ShadowStyle As New ShadowStyle
        Public ReadOnly Property LineStyle As New LineStyle
        Public ReadOnly Property DocumentScale As New PageScale
        Public Property DocumentSize As New PageSize
        Public Property LogicalSize As SizeF
        Public Property MinimumSize As SizeF
        Public Property CanUngroup As Boolean
        Public Property OptimizeLineBridging As Boolean
        Public Property SizeToContent As Boolean
    End Class
    Public Class HistoryManager
        Public Sub Undo()
        End Sub
        Public Sub Redo()
        End Sub
    End Class
    Public Class SelectionFormat
        Public Property Valid As Boolean
        Public Property FontFamily As String
        Public Property FontHeight As Single
        Public Property FontStyle As FontStyle
        Public Property Alignment As StringAlignment
    End Class
    Public Class TextEditor
        Public Event FormatChanged As EventHandler
        Public Property FamilyName As String
        Public Property PointSize As Single
        Public Property Bold As Boolean
        Public Property Italic As Boolean
        Public Property Underline As Boolean
        Public Property Strikeout As Boolean
        Public Property Subscript As Boolean
        Public Property Superscript As Boolean
        Public Property TextColor As Color
        Public Property HorizontalAlignment As StringAlignment
        Public Property CharOffset As Integer
        Public ReadOnly Property IsEditing As Boolean
        Public Function GetSelectionFormat(b As Boolean) As SelectionFormat
            Return New SelectionFormat
        End Function
    End Class
    <Serializable>
    Public Class SymbolPalette
        Public Property Name As String
        Public Sub UpdateIcons()
        End Sub
        Public ReadOnly Property Nodes As New NodeCollection
        Public Function AppendChild(n As Node) As Integer
            Return Nodes.Add(n)
        End Function
        Public Function RemoveChild(n As Node) As Boolean
            Return True
        End Function
    End Class
    Public Class Grid
        Public Property Visible As Boolean
        Public Property SnapToGrid As Boolean
        Public Property HorizontalSpacing As Single
        Public Property VerticalSpacing As Single
    End Class
    Public Class View
        Public ReadOnly Property Grid As New Grid
        Public Property HandleSize As Integer
        Public Property HandleColor As Color
        Public Property PasteOffsetX As Single
        Public Property PasteOffsetY As Single
        Public Property MouseTrackingEnabled As Boolean
        Public Property ScrollVirtualBounds As RectangleF
        Public Property Magnification As Single = 100
        Public ReadOnly Property SelectionList As New NodeCollection
    End Class
    Public Class Controller
        Public ReadOnly Property SelectionList As New NodeCollection
        Public Property View As View
        Public ReadOnly Property NodesHit As New NodeCollection
        Public ReadOnly Property MouseLocation As Point
        Public Property PasteOffset As SizeF
        Public Sub ActivateTool(toolName As String)
        End Sub
        Public Property ActiveTool As Tool
        Public ReadOnly Property TextEditor As New TextEditor
        Public Property ParentControl As Control
        Public Function GetNodeAtPoint(pt As PointF) As Node
            Return Nothing
        End Function
        Public Sub RegisterTool(t As Tool)
        End Sub
        Public Sub BringForward()
        End Sub
        Public Sub SendBackward()
        End Sub
        Public Sub UnGroup()
        End Sub
        Public Function GetNodesAtPoint(pt As PointF) As NodeCollection
            Return New NodeCollection
        End Function
        Public Sub SendToBack()
        End Sub
        Public Sub BringToFront()
        End Sub
        Public Sub Group()
        End Sub
    End Class
    Public Class DiagramController
        Inherits Controller
    End Class
    Public Class Tool
        Public Sub New()
        End Sub
        Public Sub New(controller As DiagramController)
            Me.Controller = controller
        End Sub
        Public Property Name As String
        Public Property Controller As DiagramController
    End Class
    Public Class BitmapTool
        Inherits Tool
        Public Sub New(controller As DiagramController)
            MyBase.New(controller)
        End Sub
        Protected Overridable Function CreateNode(rectBounding As RectangleF) As Node
            Return Nothing
        End Function
        Protected Overridable Function CreateNode(img As Image, rectBounding As RectangleF) As Node
            Return Nothing
        End Function
    End Class
    Public Class ToolEventArgs
        Inherits EventArgs
        Public Property Tool As Tool
    End Class
    Public Delegate Sub ToolEventHandler(evtArgs As ToolEventArgs)
    Public Class EventSink
        Public Event NodeCollectionChanged As CollectionExEventHandler
        Public Event PropertyChanged As PropertyChangedEventHandler
    End Class
    Public Class DiagramViewerEventSink
        Inherits EventSink
        Public Event ToolActivated As ToolEventHandler
    End Class
    Public NotInheritable Class DPN
        Public Const Magnification As String = "Magnification"
    End Class
    Public Class CollectionExEventArgs
        Inherits EventArgs
        Public Property ChangeType As CollectionExChangeType
    End Class
    Public Delegate Sub CollectionExEventHandler(evtArgs As CollectionExEventArgs)
    Public Class PropertyChangedEventArgs
        Inherits EventArgs
        Public Property PropertyName As String
    End Class
    Public Delegate Sub PropertyChangedEventHandler(evtArgs As PropertyChangedEventArgs)
    <AttributeUsage(AttributeTargets.Method)>
    Public Class EventHandlerPriorityAttribute
        Inherits Attribute
        Public Sub New(value As Boolean)
        End Sub
    End Class
End Namespace
Namespace Syncfusion.Windows.Forms.Diagram.Controls
    Public Class Diagram
        Inherits System.Windows.Forms.Control
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
        End Sub
        Public Property Model As Syncfusion.Windows.Forms.Diagram.Model
        Public ReadOnly Property View As New Syncfusion.Windows.Forms.Diagram.View
        Public ReadOnly Property Controller As New Syncfusion.Windows.Forms.Diagram.DiagramController
        Public Sub BeginUpdate()
        End Sub
        Public Sub EndUpdate()
        End Sub
        Public Sub FitDocument()
        End Sub
        Public Sub LoadBinary(path As String)
        End Sub
        Public Property HScroll As Boolean
        Public Property VScroll As Boolean
        Public Property LayoutManager As Object
        Public Property ScrollVirtualBounds As RectangleF
        Public Property ShowRulers As Boolean
        Public Property SmartSizeBox As Boolean
        Public Property AccelerateScrolling As Syncfusion.Windows.Forms.AccelerateScrollingBehavior
        Public ReadOnly Property EventSink As Syncfusion.Windows.Forms.Diagram.EventSink = New Syncfusion.Windows.Forms.Diagram.DiagramViewerEventSink
        Public Property Magnification As Single
        Public Sub SaveBinary(s As System.IO.Stream)
        End Sub
        Public Sub AlignLeft()
        End Sub
        Public Sub AlignCenter()
        End Sub
        Public Sub AlignRight()
        End Sub
        Public Sub AlignTop()
        End Sub
        Public Sub AlignMiddle()
        End Sub
        Public Sub AlignBottom()
        End Sub
        Public Sub FlipHorizontal()
        End Sub
        Public Sub FlipVertical()
        End Sub
        Public Sub NudgeUp()
        End Sub
        Public Sub NudgeDown()
        End Sub
        Public Sub NudgeLeft()
        End Sub
        Public Sub NudgeRight()
        End Sub
        Public Sub Rotate(degrees As Single)
        End Sub
        Public Sub SameWidth()
        End Sub
        Public Sub SameHeight()
        End Sub
        Public Sub SameSize()
        End Sub
        Public Sub SpaceAcross()
        End Sub
        Public Sub SpaceDown()
        End Sub
    End Class
    Public Class OverviewControl
        Inherits System.Windows.Forms.Control
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
        End Sub
        Public Property Diagram As Diagram
        Public Property ViewportBounds As RectangleF
        Public Sub DetachDiagram()
            Diagram = Nothing
        End Sub
        Public Property AutoScroll As Boolean
        Public Property AutoSizeMode As AutoSizeMode
    End Class
    Public Class PaletteGroupBar
        Inherits Syncfusion.Windows.Forms.Tools.GroupBar
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
        End Sub
        Public Property EditMode As Boolean
        Public Property PopupClientSize As Size
        Public ReadOnly Property PaletteCount As Integer
        Public Function GetPalette(index As Integer) As Syncfusion.Windows.Forms.Diagram.SymbolPalette
            Return Nothing
        End Function
        Public Function LoadPalette(path As String) As PaletteGroupView
            Return Nothing
        End Function
    End Class
    Public Class PaletteGroupView
        Inherits System.Windows.Forms.Control
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
        End Sub
        Public Property Palette As Syncfusion.Windows.Forms.Diagram.SymbolPalette
        Public Property FlatLook As Boolean
        Public Property FlowView As Boolean
        Public Property FlowViewItemTextLength As Integer
        Public Property ImageSpacing As Integer
        Public Property TextSpacing As Integer
        Public Property SelectedItemColor As Color
        Public Property SelectingItemColor As Color
        Public Property ShowFlowViewItemText As Boolean
        Public Property ShowToolTips As Boolean
        Public Property SmallImageView As Boolean
    End Class
    Public Class PropertyEditor
        Inherits System.Windows.Forms.Control
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
        End Sub
        Public Property Diagram As Diagram
    End Class
    Public Class LayoutDialog
        Inherits System.Windows.Forms.Form
        Public Sub New(diagram As Diagram)
        End Sub
    End Class
End Namespace
