' Stand-in for the Syncfusion WinForms libraries (not the vendor's code): types and members written from this project's callers.
' Diagram model: nodes, shapes, groups, styles, layers, model and palettes, in plain .NET with BinaryFormatter serialization.
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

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

    ''' <summary>Counter bumped by every change of a node or style; the diagram control repaints when it moves.</summary>
    Public NotInheritable Class ChangeStamp
        Private Shared _value As Integer
        Public Shared ReadOnly Property Value As Integer
            Get
                Return _value
            End Get
        End Property
        Public Shared Sub Bump()
            Threading.Interlocked.Increment(_value)
        End Sub
        ''' <summary>Raised when a node is shown or hidden, so that the diagram controls repaint at the next DoEvents.</summary>
        Friend Shared Event VisibleChanged As EventHandler
        Friend Shared Sub BumpVisible()
            Bump()
            RaiseEvent VisibleChanged(Nothing, EventArgs.Empty)
        End Sub
    End Class

    <Serializable>
    Public Class EditStyle
        Private _enabled As Boolean = True
        Private _allowSelect As Boolean = True
        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
            End Set
        End Property
        Public Property AllowSelect As Boolean
            Get
                Return _allowSelect
            End Get
            Set(value As Boolean)
                _allowSelect = value
            End Set
        End Property
    End Class

    <Serializable>
    Public Class LineStyle
        Private _width As Single = 1
        Private _color As Color = Color.Black
        Private _dashPattern As Single()
        Private _dashStyle As DashStyle
        Friend IsSet As Boolean
        Public Property LineWidth As Single
            Get
                Return _width
            End Get
            Set(value As Single)
                _width = value : Changed()
            End Set
        End Property
        Public Property LineColor As Color
            Get
                Return _color
            End Get
            Set(value As Color)
                _color = value : Changed()
            End Set
        End Property
        Public Property DashPattern As Single()
            Get
                Return _dashPattern
            End Get
            Set(value As Single())
                _dashPattern = value : Changed()
            End Set
        End Property
        Public Property DashStyle As DashStyle
            Get
                Return _dashStyle
            End Get
            Set(value As DashStyle)
                _dashStyle = value : Changed()
            End Set
        End Property
        Private Sub Changed()
            IsSet = True
            ChangeStamp.Bump()
        End Sub
        ''' <summary>
        ''' Only the colour, the width (at least 0.1) and a built-in dash style reach the pen in
        ''' this stub: DashPattern is never applied and a Custom style draws solid, while Syncfusion
        ''' draws a Custom line with its DashPattern.
        ''' </summary>
        Friend Function CreatePen(scale As Single) As Pen
            Dim p As New Pen(_color, Math.Max(0.1F, _width))
            If _dashStyle <> DashStyle.Solid AndAlso _dashStyle <> DashStyle.Custom Then p.DashStyle = _dashStyle
            Return p
        End Function
        Friend Function Copy() As LineStyle
            Return CType(MemberwiseClone(), LineStyle)
        End Function
    End Class

    <Serializable>
    Public Class FillStyle
        Private _color As Color = Color.White
        Private _alpha As Integer = 255
        Private _foreColor As Color = Color.Black
        Private _foreAlpha As Integer = 255
        Friend IsSet As Boolean
        Public Property Color As Color
            Get
                Return _color
            End Get
            Set(value As Color)
                _color = value : Changed()
            End Set
        End Property
        Public Property ColorAlphaFactor As Integer
            Get
                Return _alpha
            End Get
            Set(value As Integer)
                _alpha = value : Changed()
            End Set
        End Property
        Public Property ForeColor As Color
            Get
                Return _foreColor
            End Get
            Set(value As Color)
                _foreColor = value : Changed()
            End Set
        End Property
        Public Property ForeColorAlphaFactor As Integer
            Get
                Return _foreAlpha
            End Get
            Set(value As Integer)
                _foreAlpha = value : Changed()
            End Set
        End Property
        Protected Sub Changed()
            IsSet = True
            ChangeStamp.Bump()
        End Sub
        ''' <summary>
        ''' Only Color and ColorAlphaFactor reach the brush in this stub, so ForeColor and
        ''' ForeColorAlphaFactor, which Syncfusion uses for hatch and gradient fills, never show.
        ''' </summary>
        Friend Function CreateBrush() As Brush
            Dim a = Math.Max(0, Math.Min(255, CInt(_alpha * _color.A / 255)))
            Return New SolidBrush(Color.FromArgb(a, _color))
        End Function
        Friend Function Copy() As FillStyle
            Return CType(MemberwiseClone(), FillStyle)
        End Function
    End Class
    Public Enum FillStyleType
        Solid
        Texture
    End Enum
    <Serializable>
    Public Class BackgroundStyle
        Inherits FillStyle
        Private _type As FillStyleType
        Private _texture As Image
        Private _wrap As WrapMode
        Public Property Type As FillStyleType
            Get
                Return _type
            End Get
            Set(value As FillStyleType)
                _type = value : Changed()
            End Set
        End Property
        Public Property Texture As Image
            Get
                Return _texture
            End Get
            Set(value As Image)
                _texture = value : Changed()
            End Set
        End Property
        Public Property PathBrushStyle As PathGradientBrushStyle
        Public Property TextureWrapMode As WrapMode
            Get
                Return _wrap
            End Get
            Set(value As WrapMode)
                _wrap = value : Changed()
            End Set
        End Property
    End Class
    <Serializable>
    Public Class ShadowStyle
        Inherits FillStyle
    End Class
    <Serializable>
    Public Class PageScale
        Public Property DisplayName As String
        Public Property Width As Single = 1
        Public Property Height As Single = 1
    End Class
    <Serializable>
    Public Class PageSize
        Public Sub New()
        End Sub
        Public Sub New(width As Single, height As Single)
            Me.Width = width : Me.Height = height
        End Sub
        Public Property Width As Single
        Public Property Height As Single
    End Class

    ''' <summary>
    ''' A diagram element. Its frame is Size at PinPoint - PinPointOffset (parent coordinates), drawn rotated by
    ''' RotationAngle around the pin point and flipped by FlipX/FlipY.
    ''' </summary>
    <Serializable>
    Public Class Node
        Implements INode
        Implements IUnitIndependent
        Private _name As String
        Private _tag As Object
        Private _visible As Boolean = True
        Private _size As SizeF
        Private _pin As PointF
        Private _pinOffset As SizeF
        Private _pinOffsetSet As Boolean
        Private _rotation As Single
        Private _flipX As Boolean
        Private _flipY As Boolean
        Private _enableCentralPort As Boolean
        Private _editStyle As New EditStyle
        Private _lineStyle As New LineStyle
        <NonSerialized> Private _layers As LayerCollection
        Friend _parent As Node
        <NonSerialized> Friend _container As Object

        Public Sub New()
        End Sub
        Public Property Name As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = value
            End Set
        End Property
        Public Property Tag As Object
            Get
                Return _tag
            End Get
            Set(value As Object)
                _tag = value
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                If _visible <> value Then _visible = value : ChangeStamp.BumpVisible()
            End Set
        End Property
        Public Property Size As SizeF
            Get
                Return _size
            End Get
            Set(value As SizeF)
                If _pinOffsetSet Then
                    ' A set pin offset keeps its place in the frame (the centre stays the centre).
                    _pinOffset = New SizeF(If(_size.Width = 0, value.Width / 2, _pinOffset.Width * value.Width / _size.Width),
                                           If(_size.Height = 0, value.Height / 2, _pinOffset.Height * value.Height / _size.Height))
                End If
                _size = value : ChangeStamp.Bump()
            End Set
        End Property
        Public Property PinPoint As PointF
            Get
                Return _pin
            End Get
            Set(value As PointF)
                _pin = value : ChangeStamp.Bump()
            End Set
        End Property
        ''' <summary>Offset of the pin point from the frame's top-left corner; the centre unless set. A set offset follows Size in proportion.</summary>
        Public Property PinPointOffset As SizeF
            Get
                If _pinOffsetSet Then Return _pinOffset
                Return New SizeF(_size.Width / 2, _size.Height / 2)
            End Get
            Set(value As SizeF)
                _pinOffset = value : _pinOffsetSet = True : ChangeStamp.Bump()
            End Set
        End Property
        Public Property RotationAngle As Single
            Get
                Return _rotation
            End Get
            Set(value As Single)
                _rotation = value Mod 360 : ChangeStamp.Bump()
            End Set
        End Property
        Public Property FlipX As Boolean
            Get
                Return _flipX
            End Get
            Set(value As Boolean)
                _flipX = value : ChangeStamp.Bump()
            End Set
        End Property
        Public Property FlipY As Boolean
            Get
                Return _flipY
            End Get
            Set(value As Boolean)
                _flipY = value : ChangeStamp.Bump()
            End Set
        End Property
        ''' <summary>Position in the parent's list of children (0 = back).</summary>
        Public Property ZOrder As Integer
            Get
                Dim c = SiblingList()
                Return If(c Is Nothing, 0, c.IndexOf(Me))
            End Get
            Set(value As Integer)
                Dim c = SiblingList()
                If c Is Nothing OrElse Not c.Contains(Me) Then Return
                c.MoveTo(Me, value)
            End Set
        End Property
        Public Property EnableCentralPort As Boolean
            Get
                Return _enableCentralPort
            End Get
            Set(value As Boolean)
                _enableCentralPort = value
            End Set
        End Property
        Public ReadOnly Property EditStyle As EditStyle
            Get
                Return _editStyle
            End Get
        End Property
        Public ReadOnly Property LineStyle As LineStyle
            Get
                Return _lineStyle
            End Get
        End Property
        ''' <summary>Axis-aligned bounds in model coordinates (after rotation, flips and enclosing groups).</summary>
        Public ReadOnly Property BoundingRectangle As RectangleF
            Get
                Using m = GetModelTransform()
                    Dim pts = {New PointF(0, 0), New PointF(_size.Width, 0), New PointF(_size.Width, _size.Height), New PointF(0, _size.Height)}
                    m.TransformPoints(pts)
                    Return BoundsOf(pts)
                End Using
            End Get
        End Property
        Public ReadOnly Property Layers As LayerCollection
            Get
                If _layers Is Nothing Then _layers = New LayerCollection(Me)
                Return _layers
            End Get
        End Property
        Public ReadOnly Property Root As ILayerContainer
            Get
                Dim n As Node = Me
                While n._parent IsNot Nothing
                    n = n._parent
                End While
                Return TryCast(n._container, ILayerContainer)
            End Get
        End Property
        Public ReadOnly Property Parent As Node
            Get
                Return _parent
            End Get
        End Property
        ''' <summary>The name with the names of the groups that hold the node before it, dot-separated.</summary>
        Public ReadOnly Property FullName As String
            Get
                If _parent Is Nothing Then Return Name
                Return _parent.FullName & "." & Name
            End Get
        End Property
        ''' <summary>
        ''' The units argument is ignored in this stub and the point is set as given, whereas
        ''' Syncfusion's SetPinPoint converts the point from those units.
        ''' </summary>
        Public Sub SetPinPoint(pt As PointF, units As MeasureUnits) Implements IUnitIndependent.SetPinPoint
            PinPoint = pt
        End Sub
        ''' <summary>Deep copy: own styles, children and points; no container, parent or layers.</summary>
        Public Overridable Function Clone() As Object
            Dim n = CType(MemberwiseClone(), Node)
            n._parent = Nothing
            n._container = Nothing
            n._layers = Nothing
            n._editStyle = CType(_editStyle, EditStyle)
            n._editStyle = New EditStyle With {.Enabled = _editStyle.Enabled, .AllowSelect = _editStyle.AllowSelect}
            n._lineStyle = _lineStyle.Copy()
            n.CloneParts(Me)
            Return n
        End Function
        ''' <summary>Called on the copy made by Clone to copy what MemberwiseClone shares.</summary>
        Protected Overridable Sub CloneParts(source As Node)
        End Sub

        ' ---- geometry helpers ----
        Friend Function SiblingList() As NodeCollection
            If _parent IsNot Nothing Then Return CType(_parent, Group).Nodes
            Dim m = TryCast(_container, Model)
            If m IsNot Nothing Then Return m.Nodes
            Dim p = TryCast(_container, SymbolPalette)
            If p IsNot Nothing Then Return p.Nodes
            Return Nothing
        End Function
        Friend Shared Function BoundsOf(pts As PointF()) As RectangleF
            Dim x1 = Single.MaxValue, y1 = Single.MaxValue, x2 = Single.MinValue, y2 = Single.MinValue
            For Each p In pts
                x1 = Math.Min(x1, p.X) : y1 = Math.Min(y1, p.Y) : x2 = Math.Max(x2, p.X) : y2 = Math.Max(y2, p.Y)
            Next
            Return RectangleF.FromLTRB(x1, y1, x2, y2)
        End Function
        ''' <summary>Transform from this node's local frame (0,0)-(Size) to its parent's coordinates.</summary>
        Friend Function GetLocalTransform() As Matrix
            Dim m As New Matrix()
            m.Translate(_pin.X, _pin.Y)
            If _rotation <> 0 Then m.Rotate(_rotation)
            If _flipX OrElse _flipY Then m.Scale(If(_flipX, -1.0F, 1.0F), If(_flipY, -1.0F, 1.0F))
            Dim off = PinPointOffset
            m.Translate(-off.Width, -off.Height)
            Return m
        End Function
        ''' <summary>Transform from the local frame to model coordinates, through enclosing groups.</summary>
        Friend Function GetModelTransform() As Matrix
            Dim m = GetLocalTransform()
            Dim p = TryCast(_parent, Group)
            While p IsNot Nothing
                Using g = p.GetChildTransform()
                    m.Multiply(g, MatrixOrder.Append)
                End Using
                p = TryCast(p._parent, Group)
            End While
            Return m
        End Function
        ''' <summary>Moves the frame by a delta in parent coordinates.</summary>
        Friend Sub Offset(dx As Single, dy As Single)
            PinPoint = New PointF(_pin.X + dx, _pin.Y + dy)
        End Sub
        ''' <summary>Sets the unrotated frame (top-left and size) in parent coordinates, keeping the pin at the same relative place.</summary>
        Friend Sub SetFrame(r As RectangleF)
            Dim off = PinPointOffset
            Dim fx = If(_size.Width = 0, 0.5F, off.Width / _size.Width)
            Dim fy = If(_size.Height = 0, 0.5F, off.Height / _size.Height)
            _size = r.Size
            If _pinOffsetSet Then _pinOffset = New SizeF(r.Width * fx, r.Height * fy)
            _pin = New PointF(r.X + r.Width * fx, r.Y + r.Height * fy)
            ChangeStamp.Bump()
        End Sub
        ''' <summary>Unrotated frame in parent coordinates.</summary>
        Friend ReadOnly Property Frame As RectangleF
            Get
                Dim off = PinPointOffset
                Return New RectangleF(_pin.X - off.Width, _pin.Y - off.Height, _size.Width, _size.Height)
            End Get
        End Property

        ' ---- painting and hit-testing ----
        ''' <summary>True when the node and every layer it belongs to are visible.</summary>
        Friend Function IsShown() As Boolean
            If Not _visible Then Return False
            If _layers IsNot Nothing Then
                For Each l As Layer In _layers
                    If Not l.Visible Then Return False
                Next
            End If
            Return True
        End Function
        Friend Sub Paint(g As Graphics, inherited As LineStyle)
            If Not IsShown() Then Return
            Dim state = g.Save()
            Try
                Using m = GetLocalTransform()
                    g.MultiplyTransform(m)
                End Using
                Dim ls = If(inherited IsNot Nothing, inherited, _lineStyle)
                PaintLocal(g, ls)
            Catch ex As Exception
                Debug.WriteLine("Node paint: " & ex.Message)
            Finally
                g.Restore(state)
            End Try
        End Sub
        ''' <summary>Draws the node in its local frame (0,0)-(Size).</summary>
        Protected Friend Overridable Sub PaintLocal(g As Graphics, ls As LineStyle)
            Using p = ls.CreatePen(1)
                g.DrawRectangle(p, 0, 0, _size.Width, _size.Height)
            End Using
        End Sub
        ''' <summary>Hit test with a point in local coordinates.</summary>
        Protected Friend Overridable Function HitLocal(pt As PointF, tolerance As Single) As Boolean
            Return New RectangleF(-tolerance, -tolerance, _size.Width + 2 * tolerance, _size.Height + 2 * tolerance).Contains(pt)
        End Function
        ''' <summary>Hit test with a point in parent coordinates.</summary>
        Friend Function HitTest(pt As PointF, tolerance As Single) As Boolean
            If Not IsShown() Then Return False
            Using m = GetLocalTransform()
                If Not m.IsInvertible Then Return False
                m.Invert()
                Dim a = {pt}
                m.TransformPoints(a)
                Return HitLocal(a(0), tolerance)
            End Using
        End Function
    End Class

    ''' <summary>A node with a fill (rectangles, ellipses, polygons, closed curves, text boxes).</summary>
    <Serializable>
    Public Class FilledShape
        Inherits Node
        Private _fillStyle As New FillStyle
        Public ReadOnly Property FillStyle As FillStyle
            Get
                Return _fillStyle
            End Get
        End Property
        Protected Overrides Sub CloneParts(source As Node)
            MyBase.CloneParts(source)
            _fillStyle = CType(source, FilledShape)._fillStyle.Copy()
        End Sub
    End Class

    <Serializable>
    Public Class RectangleShape
        Inherits FilledShape
        Friend Property CornerRadius As Single
        Protected Friend Overrides Sub PaintLocal(g As Graphics, ls As LineStyle)
            Using path = MakePath(), b = FillStyle.CreateBrush(), p = ls.CreatePen(1)
                g.FillPath(b, path)
                g.DrawPath(p, path)
            End Using
        End Sub
        Private Function MakePath() As GraphicsPath
            Dim path As New GraphicsPath
            Dim w = Size.Width, h = Size.Height
            Dim r = Math.Min(CornerRadius, Math.Min(w, h) / 2)
            If r <= 0 Then
                path.AddRectangle(New RectangleF(0, 0, w, h))
            Else
                path.AddArc(0, 0, 2 * r, 2 * r, 180, 90)
                path.AddArc(w - 2 * r, 0, 2 * r, 2 * r, 270, 90)
                path.AddArc(w - 2 * r, h - 2 * r, 2 * r, 2 * r, 0, 90)
                path.AddArc(0, h - 2 * r, 2 * r, 2 * r, 90, 90)
                path.CloseFigure()
            End If
            Return path
        End Function
    End Class

    <Serializable>
    Public Class EllipseShape
        Inherits FilledShape
        Protected Friend Overrides Sub PaintLocal(g As Graphics, ls As LineStyle)
            Using b = FillStyle.CreateBrush(), p = ls.CreatePen(1)
                g.FillEllipse(b, 0, 0, Size.Width, Size.Height)
                g.DrawEllipse(p, 0, 0, Size.Width, Size.Height)
            End Using
        End Sub
        Protected Friend Overrides Function HitLocal(pt As PointF, tolerance As Single) As Boolean
            If Size.Width <= 0 OrElse Size.Height <= 0 Then Return MyBase.HitLocal(pt, tolerance)
            Dim rx = Size.Width / 2 + tolerance, ry = Size.Height / 2 + tolerance
            Dim dx = (pt.X - Size.Width / 2) / rx, dy = (pt.Y - Size.Height / 2) / ry
            Return dx * dx + dy * dy <= 1
        End Function
    End Class

    Public Enum PathKind
        Line
        PolyLine
        Polygon
        Spline
        Bezier
        Curve
        ClosedCurve
    End Enum

    ''' <summary>Lines, polylines, polygons and curves: points kept in a natural box and scaled to Size.</summary>
    <Serializable>
    Public Class PathShape
        Inherits Node
        Protected FillStyleValue As FillStyle
        Private _points As PointF()
        Private _natural As SizeF
        Private Property Kind As PathKind
        Public Sub New()
        End Sub
        ''' <summary>Makes the shape from points in parent coordinates.</summary>
        Public Sub New(kind As PathKind, points As PointF())
            Me.Kind = kind
            Dim r = BoundsOf(points)
            _natural = r.Size
            _points = points.Select(Function(p) New PointF(p.X - r.X, p.Y - r.Y)).ToArray()
            Size = r.Size
            PinPoint = New PointF(r.X + r.Width / 2, r.Y + r.Height / 2)
        End Sub
        Private ReadOnly Property IsClosed As Boolean
            Get
                Return Kind = PathKind.Polygon OrElse Kind = PathKind.ClosedCurve
            End Get
        End Property
        Private Function LocalPoints() As PointF()
            Dim sx = If(_natural.Width = 0, 1.0F, Size.Width / _natural.Width)
            Dim sy = If(_natural.Height = 0, 1.0F, Size.Height / _natural.Height)
            Return _points.Select(Function(p) New PointF(p.X * sx, p.Y * sy)).ToArray()
        End Function
        Friend Function MakePath() As GraphicsPath
            Dim path As New GraphicsPath
            Dim pts = LocalPoints()
            If pts.Length < 2 Then Return path
            Select Case Kind
                Case PathKind.Polygon
                    path.AddPolygon(pts)
                Case PathKind.ClosedCurve
                    If pts.Length >= 3 Then path.AddClosedCurve(pts) Else path.AddLines(pts)
                Case PathKind.Curve, PathKind.Spline
                    path.AddCurve(pts)
                Case PathKind.Bezier
                    If pts.Length = 4 OrElse (pts.Length > 4 AndAlso (pts.Length - 1) Mod 3 = 0) Then path.AddBeziers(pts) Else path.AddCurve(pts)
                Case Else
                    path.AddLines(pts)
            End Select
            Return path
        End Function
        Protected Friend Overrides Sub PaintLocal(g As Graphics, ls As LineStyle)
            Using path = MakePath(), p = ls.CreatePen(1)
                If IsClosed AndAlso FillStyleValue IsNot Nothing Then
                    Using b = FillStyleValue.CreateBrush()
                        g.FillPath(b, path)
                    End Using
                End If
                g.DrawPath(p, path)
            End Using
        End Sub
        Protected Friend Overrides Function HitLocal(pt As PointF, tolerance As Single) As Boolean
            Using path = MakePath(), p As New Pen(Color.Black, Math.Max(LineStyle.LineWidth, 1) + 2 * tolerance)
                If IsClosed AndAlso path.IsVisible(pt) Then Return True
                Return path.IsOutlineVisible(pt, p)
            End Using
        End Function
        Protected Overrides Sub CloneParts(source As Node)
            MyBase.CloneParts(source)
            _points = CType(_points.Clone(), PointF())
            If FillStyleValue IsNot Nothing Then FillStyleValue = FillStyleValue.Copy()
        End Sub
        ''' <summary>Makes a polygon or closed curve (which has a fill) or an open line.</summary>
        Public Shared Function Create(kind As PathKind, points As PointF()) As PathShape
            If kind = PathKind.Polygon OrElse kind = PathKind.ClosedCurve Then Return New ClosedPathShape(kind, points)
            Return New PathShape(kind, points)
        End Function
    End Class

    ''' <summary>A polygon or closed curve: a path shape with a fill.</summary>
    <Serializable>
    Public Class ClosedPathShape
        Inherits PathShape
        Public Sub New()
            FillStyleValue = New FillStyle
        End Sub
        Public Sub New(kind As PathKind, points As PointF())
            MyBase.New(kind, points)
            FillStyleValue = New FillStyle
        End Sub
        Public ReadOnly Property FillStyle As FillStyle
            Get
                Return FillStyleValue
            End Get
        End Property
    End Class

    ''' <summary>A picture; a missing picture draws as a blank placeholder.</summary>
    <Serializable>
    Public Class BitmapNode
        Inherits Node
        Public Property Image As Image
        Public Sub New()
        End Sub
        Public Sub New(img As Image, bounds As RectangleF)
            Image = img
            If bounds.Width <= 1 OrElse bounds.Height <= 1 Then
                If img IsNot Nothing Then bounds.Size = img.Size Else bounds.Size = New SizeF(32, 32)
            End If
            Size = bounds.Size
            PinPoint = New PointF(bounds.X + bounds.Width / 2, bounds.Y + bounds.Height / 2)
        End Sub
        Protected Friend Overrides Sub PaintLocal(g As Graphics, ls As LineStyle)
            If Image IsNot Nothing Then
                g.DrawImage(Image, New RectangleF(0, 0, Size.Width, Size.Height))
            Else
                Using p As New Pen(Color.LightGray)
                    g.DrawRectangle(p, 0, 0, Size.Width, Size.Height)
                End Using
            End If
        End Sub
    End Class

    <Serializable>
    Public Class TextNode
        Inherits Node
        Private _text As String = ""
        Public Property FamilyName As String = "Arial"
        Public Property PointSize As Single = 10
        Public Property FontStyle As FontStyle
        Public Property TextColor As Color = Color.Black
        Public Property HorizontalAlignment As StringAlignment = StringAlignment.Near
        Public Property CharOffset As Integer
        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value : ChangeStamp.Bump()
            End Set
        End Property
        Public Sub New()
            LineStyle.LineColor = Color.Transparent
            LineStyle.IsSet = False
        End Sub
        Friend Function MakeFont() As Font
            Try
                Return New Font(FamilyName, Math.Max(1, PointSize), FontStyle)
            Catch ex As ArgumentException
                Return New Font(FontFamily.GenericSansSerif, Math.Max(1, PointSize), FontStyle)
            End Try
        End Function
        Protected Friend Overrides Sub PaintLocal(g As Graphics, ls As LineStyle)
            Using f = MakeFont(), b As New SolidBrush(TextColor), sf As New StringFormat With {.Alignment = HorizontalAlignment}
                g.DrawString(If(_text, ""), f, b, New RectangleF(0, 0, Size.Width, Size.Height), sf)
            End Using
            If ls.LineColor.A > 0 AndAlso ls.IsSet Then
                Using p = ls.CreatePen(1)
                    g.DrawRectangle(p, 0, 0, Size.Width, Size.Height)
                End Using
            End If
        End Sub
    End Class

    ''' <summary>Holds child nodes in its own coordinates; the children are scaled when the group is resized.</summary>
    <Serializable>
    Public Class Group
        Inherits Node
        Implements ILayerContainer
        Private _nodes As NodeCollection
        Private _natural As SizeF
        Public Sub New()
            _nodes = New NodeCollection(Me)
        End Sub
        Public ReadOnly Property Nodes As NodeCollection
            Get
                Return _nodes
            End Get
        End Property
        ''' <summary>Adds a node placed in the group's parent coordinates (as on the diagram); the group grows to hold it.</summary>
        Public Function AppendChild(n As Node) As Integer
            If n Is Nothing OrElse _nodes.Contains(n) Then Return -1
            If n._parent IsNot Nothing Then CType(n._parent, Group).Nodes.Remove(n)
            If _nodes.Count = 0 Then
                Dim r = BoundsInParent(n)
                Dim first = _nodes.Add(n)
                n.Offset(-r.X, -r.Y)
                _natural = r.Size
                SetFrame(r)
                Return first
            End If
            Dim sx = ScaleX(), sy = ScaleY()
            Using m = GetChildTransform()
                If m.IsInvertible Then
                    m.Invert()
                    Dim pts = {n.PinPoint}
                    m.TransformPoints(pts)
                    n.PinPoint = pts(0)
                End If
            End Using
            If sx <> 0 AndAlso sy <> 0 Then n.Size = New SizeF(n.Size.Width / Math.Abs(sx), n.Size.Height / Math.Abs(sy))
            n.RotationAngle -= RotationAngle
            Dim i = _nodes.Add(n)
            Grow()
            Return i
        End Function
        Private Function ScaleX() As Single
            Return If(_natural.Width = 0, 1.0F, Size.Width / _natural.Width)
        End Function
        Private Function ScaleY() As Single
            Return If(_natural.Height = 0, 1.0F, Size.Height / _natural.Height)
        End Function
        ''' <summary>Widens the group's box when children reach outside it, keeping the children where they are.</summary>
        Private Sub Grow()
            Dim r = BoundsInParent(_nodes(0))
            For Each c As Node In _nodes : r = RectangleF.Union(r, BoundsInParent(c)) : Next
            If r.X >= 0 AndAlso r.Y >= 0 AndAlso r.Right <= _natural.Width AndAlso r.Bottom <= _natural.Height Then Return
            Dim nr = RectangleF.Union(r, New RectangleF(0, 0, _natural.Width, _natural.Height))
            Dim sx = ScaleX(), sy = ScaleY()
            Dim f = Frame
            For Each c As Node In _nodes : c.Offset(-nr.X, -nr.Y) : Next
            _natural = nr.Size
            SetFrame(New RectangleF(f.X + nr.X * sx, f.Y + nr.Y * sy, nr.Width * sx, nr.Height * sy))
        End Sub
        ''' <summary>Builds the group from nodes given in parent coordinates.</summary>
        Friend Sub Build(children As IEnumerable(Of Node))
            Dim list = children.ToList()
            If list.Count = 0 Then Return
            Dim r = list(0).Frame
            Dim bounds = list.Select(Function(c) BoundsInParent(c)).ToList()
            r = bounds(0)
            For Each b In bounds : r = RectangleF.Union(r, b) : Next
            For Each c In list
                c.Offset(-r.X, -r.Y)
                _nodes.Add(c)
            Next
            _natural = r.Size
            Size = r.Size
            PinPoint = New PointF(r.X + r.Width / 2, r.Y + r.Height / 2)
        End Sub
        Friend Shared Function BoundsInParent(c As Node) As RectangleF
            Using m = c.GetLocalTransform()
                Dim pts = {New PointF(0, 0), New PointF(c.Size.Width, 0), New PointF(c.Size.Width, c.Size.Height), New PointF(0, c.Size.Height)}
                m.TransformPoints(pts)
                Return BoundsOf(pts)
            End Using
        End Function
        ''' <summary>Transform from the children's coordinates to the group's parent coordinates.</summary>
        Friend Function GetChildTransform() As Matrix
            Dim m = GetLocalTransform()
            Dim sx = If(_natural.Width = 0, 1.0F, Size.Width / _natural.Width)
            Dim sy = If(_natural.Height = 0, 1.0F, Size.Height / _natural.Height)
            m.Scale(sx, sy)
            Return m
        End Function
        Protected Friend Overrides Sub PaintLocal(g As Graphics, ls As LineStyle)
            Dim sx = If(_natural.Width = 0, 1.0F, Size.Width / _natural.Width)
            Dim sy = If(_natural.Height = 0, 1.0F, Size.Height / _natural.Height)
            g.ScaleTransform(sx, sy)
            Dim inherit = If(LineStyle.IsSet, LineStyle, ls)
            If inherit IsNot Nothing AndAlso Not inherit.IsSet Then inherit = Nothing
            For Each c As Node In _nodes
                c.Paint(g, inherit)
            Next
        End Sub
        Protected Friend Overrides Function HitLocal(pt As PointF, tolerance As Single) As Boolean
            Return ChildAt(pt, tolerance) IsNot Nothing
        End Function
        ''' <summary>Topmost child hit by a point in the group's local frame.</summary>
        Friend Function ChildAt(pt As PointF, tolerance As Single) As Node
            Dim sx = If(_natural.Width = 0, 1.0F, Size.Width / _natural.Width)
            Dim sy = If(_natural.Height = 0, 1.0F, Size.Height / _natural.Height)
            Dim cp As New PointF(If(sx = 0, 0, pt.X / sx), If(sy = 0, 0, pt.Y / sy))
            For i = _nodes.Count - 1 To 0 Step -1
                If _nodes(i).HitTest(cp, tolerance) Then Return _nodes(i)
            Next
            Return Nothing
        End Function
        ''' <summary>Takes the children out, converted to the group's parent coordinates.</summary>
        Friend Function Dissolve() As List(Of Node)
            Dim result As New List(Of Node)
            Using m = GetChildTransform()
                For Each c As Node In _nodes.ToArray()
                    Dim pts = {c.PinPoint}
                    m.TransformPoints(pts)
                    Dim sx = If(_natural.Width = 0, 1.0F, Size.Width / _natural.Width)
                    Dim sy = If(_natural.Height = 0, 1.0F, Size.Height / _natural.Height)
                    _nodes.Remove(c)
                    c.Size = New SizeF(c.Size.Width * Math.Abs(sx), c.Size.Height * Math.Abs(sy))
                    c.PinPoint = pts(0)
                    c.RotationAngle += RotationAngle
                    If FlipX Then c.FlipX = Not c.FlipX
                    If FlipY Then c.FlipY = Not c.FlipY
                    result.Add(c)
                Next
            End Using
            Return result
        End Function
        Protected Overrides Sub CloneParts(source As Node)
            MyBase.CloneParts(source)
            _nodes = New NodeCollection(Me)
            For Each c As Node In CType(source, Group)._nodes
                _nodes.Add(CType(c.Clone(), Node))
            Next
        End Sub
    End Class
    <Serializable>
    Public Class Symbol
        Inherits Group
    End Class

    ''' <summary>List of nodes. Enumeration walks a snapshot, so callers may change the list while iterating it.</summary>
    <Serializable>
    Public Class NodeCollection
        Inherits CollectionBase
        <NonSerialized> Private _owner As Object
        Private _ownerRef As Object
        ''' <summary>Called after each change (the diagram uses it to report selection changes).</summary>
        <NonSerialized> Friend Notify As Action(Of CollectionExChangeType, Node)
        ''' <summary>The nodes of the list, as a snapshot.</summary>
        Public ReadOnly Property Members As IEnumerable
            Get
                Return New ArrayList(InnerList)
            End Get
        End Property
        Public Sub New()
        End Sub
        ''' <summary>owner: the Model, Group or SymbolPalette whose children these are, or a Layer.</summary>
        Friend Sub New(owner As Object)
            SetOwner(owner)
        End Sub
        Friend Sub SetOwner(owner As Object)
            _owner = owner
            _ownerRef = If(TypeOf owner Is Node OrElse TypeOf owner Is SymbolPalette, owner, Nothing)
        End Sub
        Private ReadOnly Property Owner As Object
            Get
                If _owner Is Nothing Then _owner = _ownerRef
                Return _owner
            End Get
        End Property
        Public Function Add(n As Node) As Integer
            Return List.Add(n)
        End Function
        Public Function IndexOf(n As Node) As Integer
            Return List.IndexOf(n)
        End Function
        Public Function Contains(n As Node) As Boolean
            Return List.Contains(n)
        End Function
        Public Sub Remove(n As Node)
            If List.Contains(n) Then List.Remove(n)
        End Sub
        Public Sub Insert(index As Integer, n As Node)
            List.Insert(index, n)
        End Sub
        Public Sub AddRange(nodes As IEnumerable)
            For Each n As Node In nodes : List.Add(n) : Next
        End Sub
        Public Function ToArray() As Node()
            Dim a(InnerList.Count - 1) As Node
            InnerList.CopyTo(a)
            Return a
        End Function
        Public Shadows Function GetEnumerator() As IEnumerator
            Return ToArray().GetEnumerator()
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
                For Each n As Node In InnerList
                    If n IsNot Nothing AndAlso n.Name = name Then Return n
                Next
                Return Nothing
            End Get
        End Property
        Friend Sub MoveTo(n As Node, index As Integer)
            Dim i = InnerList.IndexOf(n)
            If i < 0 Then Return
            InnerList.RemoveAt(i)
            index = Math.Max(0, Math.Min(index, InnerList.Count))
            InnerList.Insert(index, n)
            ChangeStamp.Bump()
        End Sub
        Protected Overrides Sub OnInsertComplete(index As Integer, value As Object)
            Dim n = TryCast(value, Node)
            If n Is Nothing Then Return
            Dim o = Owner
            If TypeOf o Is Group Then
                n._parent = CType(o, Node) : n._container = Nothing
            ElseIf TypeOf o Is Model OrElse TypeOf o Is SymbolPalette Then
                n._parent = Nothing : n._container = o
            ElseIf TypeOf o Is Layer Then
                If Not n.Layers.Contains(CType(o, Layer)) Then n.Layers.Add(CType(o, Layer))
            End If
            If TypeOf o Is Model AndAlso String.IsNullOrEmpty(n.Name) Then n.Name = CType(o, Model).NewNodeName(n)
            ChangeStamp.Bump()
            If TypeOf o Is Model Then CType(o, Model).OnNodesChanged(CollectionExChangeType.Insert, n)
            If Notify IsNot Nothing Then Notify(CollectionExChangeType.Insert, n)
        End Sub
        Protected Overrides Sub OnRemoveComplete(index As Integer, value As Object)
            Dim n = TryCast(value, Node)
            If n Is Nothing Then Return
            Dim o = Owner
            If TypeOf o Is Group OrElse TypeOf o Is Model OrElse TypeOf o Is SymbolPalette Then
                If n._parent Is o Then n._parent = Nothing
                If n._container Is o Then n._container = Nothing
            End If
            ChangeStamp.Bump()
            If TypeOf o Is Model Then CType(o, Model).OnNodesChanged(CollectionExChangeType.Remove, n)
            If Notify IsNot Nothing Then Notify(CollectionExChangeType.Remove, n)
        End Sub
        Protected Overrides Sub OnClear()
            Dim o = Owner
            If TypeOf o Is Group OrElse TypeOf o Is Model OrElse TypeOf o Is SymbolPalette Then
                For Each n As Node In InnerList
                    If n Is Nothing Then Continue For
                    If n._parent Is o Then n._parent = Nothing
                    If n._container Is o Then n._container = Nothing
                Next
            End If
        End Sub
        Protected Overrides Sub OnClearComplete()
            ChangeStamp.Bump()
            If TypeOf Owner Is Model Then CType(Owner, Model).OnNodesChanged(CollectionExChangeType.Clear, Nothing)
            If Notify IsNot Nothing Then Notify(CollectionExChangeType.Clear, Nothing)
        End Sub
    End Class

    Public Class Layer
        Private _visible As Boolean = True
        Private _nodes As NodeCollection
        Private _owner As ILayerContainer
        Public Sub New()
            _nodes = New NodeCollection(Me)
        End Sub
        Public Sub New(owner As ILayerContainer, name As String)
            Me.New()
            _owner = owner
            Me.Name = name
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Nodes.Count
            End Get
        End Property
        Public Property Name As String
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value : ChangeStamp.Bump()
            End Set
        End Property
        Public Property Enabled As Boolean = True
        Public ReadOnly Property Nodes As NodeCollection
            Get
                Return _nodes
            End Get
        End Property
        ''' <summary>Takes every node out of this layer (the nodes stay in the model).</summary>
        Public Sub RemoveAll()
            For Each n As Node In _nodes
                n.Layers.Remove(Me)
            Next
            _nodes.Clear()
        End Sub
    End Class
    Public Class LayerCollection
        Inherits CollectionBase
        Private ReadOnly _node As Node
        Public Sub New()
        End Sub
        Friend Sub New(node As Node)
            _node = node
        End Sub
        Public Function Add(l As Layer) As Integer
            Return List.Add(l)
        End Function
        Public Sub AddRange(other As LayerCollection)
            For Each l As Layer In other.InnerList.ToArray() : List.Add(l) : Next
        End Sub
        Public Function Contains(l As Layer) As Boolean
            Return List.Contains(l)
        End Function
        Public Sub Remove(l As Layer)
            If List.Contains(l) Then List.Remove(l)
        End Sub
        Default Public ReadOnly Property Item(index As Integer) As Layer
            Get
                Return CType(List(index), Layer)
            End Get
        End Property
        Protected Overrides Sub OnInsertComplete(index As Integer, value As Object)
            Dim l = CType(value, Layer)
            If _node IsNot Nothing AndAlso l IsNot Nothing AndAlso Not l.Nodes.Contains(_node) Then l.Nodes.Add(_node)
            ChangeStamp.Bump()
        End Sub
        Protected Overrides Sub OnRemoveComplete(index As Integer, value As Object)
            Dim l = CType(value, Layer)
            If _node IsNot Nothing AndAlso l IsNot Nothing Then l.Nodes.Remove(_node)
            ChangeStamp.Bump()
        End Sub
    End Class

    ''' <summary>What SaveBinary writes: the model's nodes and document settings.</summary>
    <Serializable>
    Friend Class DiagramDocument
        Public Nodes As Node()
        Public Background As BackgroundStyle
        Public DocumentSize As PageSize
        Public LogicalSize As SizeF
        Public MinimumSize As SizeF
        Public Name As String
    End Class

    Public Class Model
        Inherits Component
        Implements ILayerContainer
        Implements ISupportInitialize
        Private ReadOnly _nodes As NodeCollection
        Private ReadOnly _layers As New LayerCollection
        Private _background As New BackgroundStyle
        Private ReadOnly _history As HistoryManager
        Private _modified As Boolean
        Private _updateDepth As Integer
        Friend Event NodesChanged(changeType As CollectionExChangeType, n As Node)
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Public Sub New()
            _nodes = New NodeCollection(Me)
            _history = New HistoryManager(Me)
        End Sub
        Public Sub New(container As IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        Public Property Name As String
        Public ReadOnly Property Nodes As NodeCollection
            Get
                Return _nodes
            End Get
        End Property
        Public ReadOnly Property Layers As LayerCollection
            Get
                Return _layers
            End Get
        End Property
        ''' <summary>Adds a top-level node; returns its index, or -1 when the node is missing or already there.</summary>
        Public Function AppendChild(n As Node) As Integer
            If n Is Nothing OrElse _nodes.Contains(n) Then Return -1
            If n._parent IsNot Nothing Then CType(n._parent, Group).Nodes.Remove(n)
            Return _nodes.Add(n)
        End Function
        ''' <summary>Name for a node added without one: its type's name (less "Shape") and the first number no top-level node uses, e.g. "Rectangle1".</summary>
        Friend Function NewNodeName(n As Node) As String
            Dim baseName = n.GetType().Name
            If baseName.EndsWith("Shape") AndAlso baseName.Length > 5 Then baseName = baseName.Substring(0, baseName.Length - 5)
            Dim i = 1
            While _nodes(baseName & i.ToString()) IsNot Nothing
                i += 1
            End While
            Return baseName & i.ToString()
        End Function
        Public Function RemoveChild(n As Node) As Boolean
            If n Is Nothing Then Return False
            If _nodes.Contains(n) Then
                _nodes.Remove(n)
                Return True
            End If
            If n._parent IsNot Nothing AndAlso Object.ReferenceEquals(n.Root, Me) Then
                CType(n._parent, Group).Nodes.Remove(n)
                Return True
            End If
            Return False
        End Function
        Friend Sub OnNodesChanged(t As CollectionExChangeType, n As Node)
            If t <> CollectionExChangeType.Clear OrElse _nodes.Count = 0 Then _modified = True
            RaiseEvent NodesChanged(t, n)
        End Sub
        Public Sub BeginUpdate()
            _updateDepth += 1
        End Sub
        Public Sub EndUpdate()
            If _updateDepth > 0 Then _updateDepth -= 1
            ChangeStamp.Bump()
        End Sub
        Friend ReadOnly Property Updating As Boolean
            Get
                Return _updateDepth > 0
            End Get
        End Property
        Public Sub Clear()
            _nodes.Clear()
            _history.Clear()
        End Sub
        Public Property Modified As Boolean
            Get
                Return _modified
            End Get
            Set(value As Boolean)
                _modified = value
            End Set
        End Property
        Public ReadOnly Property HistoryManager As HistoryManager
            Get
                Return _history
            End Get
        End Property
        ''' <summary>Moves a top-level node (or a child within its group) to the front.</summary>
        Public Sub BringToFront(n As Node)
            Dim c = If(n Is Nothing, Nothing, n.SiblingList())
            If c IsNot Nothing Then c.MoveTo(n, c.Count - 1)
        End Sub
        Public ReadOnly Property BackgroundStyle As BackgroundStyle
            Get
                Return _background
            End Get
        End Property
        Public ReadOnly Property ShadowStyle As New ShadowStyle
        Public ReadOnly Property LineStyle As New LineStyle
        Public ReadOnly Property DocumentScale As New PageScale
        Public Property DocumentSize As New PageSize
        Public Property LogicalSize As SizeF
        Public Property MinimumSize As SizeF
        Public Property CanUngroup As Boolean
        Public Property OptimizeLineBridging As Boolean
        Public Property SizeToContent As Boolean

        ''' <summary>Bounds of the drawing: background picture, document size and nodes.</summary>
        Friend Function GetExtent() As RectangleF
            Dim r As New RectangleF(0, 0, Math.Max(DocumentSize.Width, MinimumSize.Width), Math.Max(DocumentSize.Height, MinimumSize.Height))
            If _background.Type = FillStyleType.Texture AndAlso _background.Texture IsNot Nothing Then
                r = RectangleF.Union(r, New RectangleF(PointF.Empty, _background.Texture.Size))
            End If
            For Each n As Node In _nodes
                If n.IsShown() Then r = RectangleF.Union(r, n.BoundingRectangle)
            Next
            Return r
        End Function

        ' ---- serialization ----
        Friend Function ToDocument() As DiagramDocument
            Return New DiagramDocument With {.Nodes = _nodes.ToArray(), .Background = _background, .DocumentSize = DocumentSize,
                .LogicalSize = LogicalSize, .MinimumSize = MinimumSize, .Name = Name}
        End Function
        Friend Sub FromDocument(d As DiagramDocument)
            _nodes.Clear()
            For Each n In d.Nodes
                If n IsNot Nothing Then _nodes.Add(n)
            Next
            If d.Background IsNot Nothing Then _background = d.Background
            If d.DocumentSize IsNot Nothing Then DocumentSize = d.DocumentSize
            LogicalSize = d.LogicalSize
            MinimumSize = d.MinimumSize
            Name = d.Name
            _history.Clear()
            _modified = False
            ChangeStamp.Bump()
        End Sub
        ''' <summary>Writes the model's nodes and document settings with BinaryFormatter.</summary>
        Public Sub Save(s As Stream)
            Dim f As New BinaryFormatter()
            f.Serialize(s, ToDocument())
        End Sub
        ''' <summary>Reads what Save wrote; bytes after it in the stream are left unread.</summary>
        Public Sub Load(s As Stream)
            Dim f As New BinaryFormatter() With {.Binder = New LoadedAssemblyBinder()}
            FromDocument(CType(f.Deserialize(s), DiagramDocument))
        End Sub
    End Class

    ''' <summary>Resolves serialized types against the assemblies already loaded (the programs' own node classes).</summary>
    Friend Class LoadedAssemblyBinder
        Inherits System.Runtime.Serialization.SerializationBinder
        Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
            Dim shortName = New Reflection.AssemblyName(assemblyName).Name
            For Each a In AppDomain.CurrentDomain.GetAssemblies()
                If a.GetName().Name = shortName Then
                    Dim t = a.GetType(typeName)
                    If t IsNot Nothing Then Return t
                End If
            Next
            Return Type.GetType(typeName & ", " & assemblyName)
        End Function
    End Class

    ''' <summary>Undo/redo by snapshots of the model's nodes, taken before each edit.</summary>
    Public Class HistoryManager
        Private ReadOnly _model As Model
        Private ReadOnly _undo As New List(Of Byte())
        Private ReadOnly _redo As New List(Of Byte())
        Private Const MaxSteps As Integer = 50
        Public Sub New()
        End Sub
        Friend Sub New(model As Model)
            _model = model
        End Sub
        Private Function Snapshot() As Byte()
            Using ms As New MemoryStream
                Dim f As New BinaryFormatter()
                f.Serialize(ms, _model.Nodes.ToArray())
                Return ms.ToArray()
            End Using
        End Function
        Private Sub Restore(data As Byte())
            Using ms As New MemoryStream(data)
                Dim f As New BinaryFormatter() With {.Binder = New LoadedAssemblyBinder()}
                Dim nodes = CType(f.Deserialize(ms), Node())
                _model.Nodes.Clear()
                For Each n In nodes : _model.Nodes.Add(n) : Next
            End Using
            _model.Modified = True
        End Sub
        ''' <summary>Records the state before an edit; silently skipped when the nodes cannot be serialized.</summary>
        Public Sub Record()
            If _model Is Nothing OrElse _model.Nodes.Count > 400 Then Return
            Try
                _undo.Add(Snapshot())
                If _undo.Count > MaxSteps Then _undo.RemoveAt(0)
                _redo.Clear()
            Catch ex As Exception
                Debug.WriteLine("History: " & ex.Message)
            End Try
        End Sub
        Friend Sub Clear()
            _undo.Clear() : _redo.Clear()
        End Sub
        Public Sub Undo()
            If _undo.Count = 0 Then Return
            Dim cur = Snapshot()
            Dim prev = _undo(_undo.Count - 1)
            _undo.RemoveAt(_undo.Count - 1)
            _redo.Add(cur)
            Restore(prev)
        End Sub
        Public Sub Redo()
            If _redo.Count = 0 Then Return
            Dim cur = Snapshot()
            Dim nxt = _redo(_redo.Count - 1)
            _redo.RemoveAt(_redo.Count - 1)
            _undo.Add(cur)
            Restore(nxt)
        End Sub
    End Class

    ''' <summary>A named list of symbols, saved with BinaryFormatter as a palette file.</summary>
    <Serializable>
    Public Class SymbolPalette
        Implements ILayerContainer
        Private _nodes As NodeCollection
        Public Sub New()
            _nodes = New NodeCollection(Me)
        End Sub
        Public Property Name As String
        Public Sub UpdateIcons()
            ChangeStamp.Bump()
        End Sub
        Public ReadOnly Property Nodes As NodeCollection
            Get
                Return _nodes
            End Get
        End Property
        Public Function AppendChild(n As Node) As Integer
            If n Is Nothing OrElse _nodes.Contains(n) Then Return -1
            Return _nodes.Add(n)
        End Function
        Public Function RemoveChild(n As Node) As Boolean
            If n Is Nothing OrElse Not _nodes.Contains(n) Then Return False
            _nodes.Remove(n)
            Return True
        End Function
        <Runtime.Serialization.OnDeserialized>
        Private Sub OnDeserialized(c As Runtime.Serialization.StreamingContext)
            _nodes.SetOwner(Me)
            For Each n As Node In _nodes : n._container = Me : Next
        End Sub
    End Class
End Namespace
