' Stand-in for the Syncfusion WinForms libraries (not the vendor's code): types and members written from this project's callers.
' Diagram view side: view, controller, selection, tools, event sink and text editor state.
Imports System.Drawing.Drawing2D

Namespace Syncfusion.Windows.Forms.Diagram
    Public Class SelectionFormat
        Public Property Valid As Boolean
        Public Property FontFamily As String
        Public Property FontHeight As Single
        Public Property FontStyle As FontStyle
        Public Property Alignment As StringAlignment
    End Class

    ''' <summary>Text format state; setters apply to the selected text nodes, getters read the first one.</summary>
    Public Class TextEditor
        Private ReadOnly _controller As Controller
        Public Event FormatChanged As EventHandler
        Public Sub New()
        End Sub
        Friend Sub New(controller As Controller)
            _controller = controller
        End Sub
        Private Function TextNodes() As List(Of TextNode)
            Dim result As New List(Of TextNode)
            If _controller Is Nothing Then Return result
            For Each n As Node In _controller.SelectionList
                CollectText(n, result)
            Next
            Return result
        End Function
        Private Shared Sub CollectText(n As Node, result As List(Of TextNode))
            If TypeOf n Is TextNode Then
                result.Add(CType(n, TextNode))
            ElseIf TypeOf n Is Group Then
                For Each c As Node In CType(n, Group).Nodes : CollectText(c, result) : Next
            End If
        End Sub
        Private Function FirstText() As TextNode
            Dim l = TextNodes()
            Return If(l.Count > 0, l(0), Nothing)
        End Function
        Private Sub Apply(action As Action(Of TextNode))
            Dim l = TextNodes()
            If l.Count > 0 AndAlso _controller.Model IsNot Nothing Then _controller.Model.HistoryManager.Record()
            For Each t In l : action(t) : Next
            If l.Count > 0 AndAlso _controller.Model IsNot Nothing Then _controller.Model.Modified = True
            ChangeStamp.Bump()
            RaiseEvent FormatChanged(Me, EventArgs.Empty)
        End Sub
        Friend Sub OnFormatChanged()
            RaiseEvent FormatChanged(Me, EventArgs.Empty)
        End Sub
        Private Function HasStyle(s As FontStyle) As Boolean
            Dim t = FirstText()
            Return t IsNot Nothing AndAlso (t.FontStyle And s) = s
        End Function
        Private Sub SetStyle(s As FontStyle, value As Boolean)
            Apply(Sub(t) t.FontStyle = If(value, t.FontStyle Or s, t.FontStyle And Not s))
        End Sub
        Public Property FamilyName As String
            Get
                Dim t = FirstText()
                Return If(t Is Nothing, "Arial", t.FamilyName)
            End Get
            Set(value As String)
                Apply(Sub(t) t.FamilyName = value)
            End Set
        End Property
        Public Property PointSize As Single
            Get
                Dim t = FirstText()
                Return If(t Is Nothing, 10, t.PointSize)
            End Get
            Set(value As Single)
                Apply(Sub(t) t.PointSize = value)
            End Set
        End Property
        Public Property Bold As Boolean
            Get
                Return HasStyle(FontStyle.Bold)
            End Get
            Set(value As Boolean)
                SetStyle(FontStyle.Bold, value)
            End Set
        End Property
        Public Property Italic As Boolean
            Get
                Return HasStyle(FontStyle.Italic)
            End Get
            Set(value As Boolean)
                SetStyle(FontStyle.Italic, value)
            End Set
        End Property
        Public Property Underline As Boolean
            Get
                Return HasStyle(FontStyle.Underline)
            End Get
            Set(value As Boolean)
                SetStyle(FontStyle.Underline, value)
            End Set
        End Property
        Public Property Strikeout As Boolean
            Get
                Return HasStyle(FontStyle.Strikeout)
            End Get
            Set(value As Boolean)
                SetStyle(FontStyle.Strikeout, value)
            End Set
        End Property
        Public Property Subscript As Boolean
            Get
                Dim t = FirstText()
                Return t IsNot Nothing AndAlso t.CharOffset < 0
            End Get
            Set(value As Boolean)
                Apply(Sub(t) t.CharOffset = If(value, -1, 0))
            End Set
        End Property
        Public Property Superscript As Boolean
            Get
                Dim t = FirstText()
                Return t IsNot Nothing AndAlso t.CharOffset > 0
            End Get
            Set(value As Boolean)
                Apply(Sub(t) t.CharOffset = If(value, 1, 0))
            End Set
        End Property
        Public Property TextColor As Color
            Get
                Dim t = FirstText()
                Return If(t Is Nothing, Color.Black, t.TextColor)
            End Get
            Set(value As Color)
                Apply(Sub(t) t.TextColor = value)
            End Set
        End Property
        Public Property HorizontalAlignment As StringAlignment
            Get
                Dim t = FirstText()
                Return If(t Is Nothing, StringAlignment.Near, t.HorizontalAlignment)
            End Get
            Set(value As StringAlignment)
                Apply(Sub(t) t.HorizontalAlignment = value)
            End Set
        End Property
        Public Property CharOffset As Integer
            Get
                Dim t = FirstText()
                Return If(t Is Nothing, 0, t.CharOffset)
            End Get
            Set(value As Integer)
                Apply(Sub(t) t.CharOffset = value)
            End Set
        End Property
        Public ReadOnly Property IsEditing As Boolean
            Get
                Return _controller IsNot Nothing AndAlso _controller.Diagram IsNot Nothing AndAlso _controller.Diagram.IsEditingText
            End Get
        End Property
        Public Function GetSelectionFormat(b As Boolean) As SelectionFormat
            Dim t = FirstText()
            If t Is Nothing Then Return New SelectionFormat With {.Valid = False}
            Return New SelectionFormat With {.Valid = True, .FontFamily = t.FamilyName, .FontHeight = t.PointSize,
                .FontStyle = t.FontStyle, .Alignment = t.HorizontalAlignment}
        End Function
    End Class

    Public Class Grid
        Private _visible As Boolean
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value : ChangeStamp.Bump()
            End Set
        End Property
        Public Property SnapToGrid As Boolean
        Public Property HorizontalSpacing As Single = 10
        Public Property VerticalSpacing As Single = 10
        Friend Function Snap(p As PointF) As PointF
            If Not SnapToGrid OrElse HorizontalSpacing <= 0 OrElse VerticalSpacing <= 0 Then Return p
            Return New PointF(CSng(Math.Round(p.X / HorizontalSpacing) * HorizontalSpacing), CSng(Math.Round(p.Y / VerticalSpacing) * VerticalSpacing))
        End Function
    End Class

    ''' <summary>The visible part of the diagram: magnification and the one selection list.</summary>
    Public Class View
        Friend _diagram As Controls.Diagram
        Private _magnification As Single = 100
        Public ReadOnly Property Grid As New Grid
        Public Property HandleSize As Integer = 6
        Public Property HandleColor As Color = Color.RoyalBlue
        Public Property PasteOffsetX As Single
        Public Property PasteOffsetY As Single
        Public Property MouseTrackingEnabled As Boolean
        Public Property ScrollVirtualBounds As RectangleF
        ''' <summary>Zoom in percent.</summary>
        Public Property Magnification As Single
            Get
                Return _magnification
            End Get
            Set(value As Single)
                value = Math.Max(1, Math.Min(10000, value))
                If value = _magnification Then Return
                _magnification = value
                If _diagram IsNot Nothing Then _diagram.OnMagnificationChanged()
            End Set
        End Property
        Public ReadOnly Property SelectionList As New NodeCollection
    End Class

    Public Class Controller
        Friend _diagram As Controls.Diagram
        Private _view As View
        Private _textEditor As TextEditor
        Private ReadOnly _tools As New List(Of Tool)
        Private _activeTool As Tool
        Private ReadOnly _fallbackSelection As New NodeCollection
        Public Sub New()
            _textEditor = New TextEditor(Me)
        End Sub
        Friend ReadOnly Property Diagram As Controls.Diagram
            Get
                Return _diagram
            End Get
        End Property
        Friend ReadOnly Property Model As Model
            Get
                Return If(_diagram Is Nothing, Nothing, _diagram.Model)
            End Get
        End Property
        Public ReadOnly Property SelectionList As NodeCollection
            Get
                Return If(_view Is Nothing, _fallbackSelection, _view.SelectionList)
            End Get
        End Property
        Public Property View As View
            Get
                Return _view
            End Get
            Set(value As View)
                _view = value
            End Set
        End Property
        ''' <summary>Top-level nodes under the mouse, topmost first (updated on every mouse event).</summary>
        Public ReadOnly Property NodesHit As New NodeCollection
        ''' <summary>Last mouse position in model coordinates.</summary>
        Public Property MouseLocation As Point
        Public Property PasteOffset As SizeF
        Public ReadOnly Property TextEditor As TextEditor
            Get
                Return _textEditor
            End Get
        End Property
        Public Property ParentControl As Control
        Public ReadOnly Property Tools As IList(Of Tool)
            Get
                Return _tools
            End Get
        End Property
        Public Sub RegisterTool(t As Tool)
            If t Is Nothing Then Return
            If t.Controller Is Nothing Then t.Controller = TryCast(Me, DiagramController)
            _tools.RemoveAll(Function(x) x.Name = t.Name)
            _tools.Add(t)
        End Sub
        Friend Function GetTool(toolName As String) As Tool
            Return _tools.FirstOrDefault(Function(t) String.Equals(t.Name, toolName, StringComparison.OrdinalIgnoreCase))
        End Function
        ''' <summary>Activates a registered tool by name; unknown names are ignored.</summary>
        Public Sub ActivateTool(toolName As String)
            Dim t = GetTool(toolName)
            If t IsNot Nothing Then ActiveTool = t
        End Sub
        Public Property ActiveTool As Tool
            Get
                Return _activeTool
            End Get
            Set(value As Tool)
                If _activeTool Is value Then Return
                If _activeTool IsNot Nothing Then _activeTool.OnDeactivate()
                _activeTool = value
                If _diagram IsNot Nothing Then _diagram.Invalidate()
                If value IsNot Nothing Then
                    value.OnActivate()
                    If _diagram IsNot Nothing Then
                        _diagram.Cursor = value.Cursor
                        _diagram.RaiseToolActivated(value)
                    End If
                End If
            End Set
        End Property

        ' ---- hit testing (GetNodeAtPoint: a point in model coordinates; GetNodesAtPoint: in the diagram's client coordinates) ----
        Public Function GetNodeAtPoint(pt As PointF) As Node
            Dim l = NodesAtModelPoint(pt)
            Return If(l.Count > 0, l(0), Nothing)
        End Function
        Public Function GetNodesAtPoint(pt As PointF) As NodeCollection
            Return If(_diagram Is Nothing, New NodeCollection, NodesAtModelPoint(_diagram.ClientToModel(pt)))
        End Function
        ''' <summary>Top-level nodes at a point in model coordinates, topmost first.</summary>
        Private Function NodesAtModelPoint(mp As PointF) As NodeCollection
            Dim result As New NodeCollection
            If _diagram Is Nothing OrElse _diagram.Model Is Nothing Then Return result
            Dim tol = _diagram.HitTolerance
            Dim nodes = _diagram.Model.Nodes
            For i = nodes.Count - 1 To 0 Step -1
                If nodes(i).HitTest(mp, tol) Then result.Add(nodes(i))
            Next
            Return result
        End Function

        ' ---- commands on the selection ----
        Private Function SelectedTopLevel() As List(Of Node)
            Dim m = Model
            Dim result As New List(Of Node)
            If m Is Nothing Then Return result
            For Each n As Node In SelectionList
                If m.Nodes.Contains(n) Then result.Add(n)
            Next
            Return result.OrderBy(Function(n) m.Nodes.IndexOf(n)).ToList()
        End Function
        Private Sub BeforeEdit()
            If Model IsNot Nothing Then Model.HistoryManager.Record()
        End Sub
        Private Sub AfterEdit()
            If Model IsNot Nothing Then Model.Modified = True
            ChangeStamp.Bump()
        End Sub
        Public Sub Group()
            Dim sel = SelectedTopLevel()
            If sel.Count = 0 Then Return
            BeforeEdit()
            Dim m = Model
            Dim index = m.Nodes.IndexOf(sel(sel.Count - 1)) - sel.Count + 1
            For Each n In sel : m.Nodes.Remove(n) : Next
            Dim g As New Group
            g.Build(sel)
            m.Nodes.Insert(Math.Max(0, Math.Min(index, m.Nodes.Count)), g)
            SelectionList.Clear()
            SelectionList.Add(g)
            AfterEdit()
        End Sub
        Public Sub UnGroup()
            Dim groups = SelectedTopLevel().OfType(Of Group)().ToList()
            If groups.Count = 0 Then Return
            BeforeEdit()
            Dim m = Model
            SelectionList.Clear()
            For Each g In groups
                Dim index = m.Nodes.IndexOf(g)
                m.Nodes.Remove(g)
                For Each c In g.Dissolve()
                    m.Nodes.Insert(index, c)
                    index += 1
                    SelectionList.Add(c)
                Next
            Next
            AfterEdit()
        End Sub
        Public Sub BringToFront()
            Dim sel = SelectedInLists()
            If sel.Count = 0 Then Return
            BeforeEdit()
            For Each n In sel
                Dim c = n.SiblingList()
                c.MoveTo(n, c.Count - 1)
            Next
            AfterEdit()
        End Sub
        Public Sub SendToBack()
            Dim sel = SelectedInLists()
            If sel.Count = 0 Then Return
            BeforeEdit()
            For i = sel.Count - 1 To 0 Step -1
                sel(i).SiblingList().MoveTo(sel(i), 0)
            Next
            AfterEdit()
        End Sub
        Public Sub BringForward()
            Dim sel = SelectedInLists()
            If sel.Count = 0 Then Return
            BeforeEdit()
            For i = sel.Count - 1 To 0 Step -1
                Dim c = sel(i).SiblingList()
                c.MoveTo(sel(i), c.IndexOf(sel(i)) + 1)
            Next
            AfterEdit()
        End Sub
        Public Sub SendBackward()
            Dim sel = SelectedInLists()
            If sel.Count = 0 Then Return
            BeforeEdit()
            For Each n In sel
                Dim c = n.SiblingList()
                c.MoveTo(n, c.IndexOf(n) - 1)
            Next
            AfterEdit()
        End Sub
        ''' <summary>Selected nodes that sit in a list (model or group), in their list order.</summary>
        Private Function SelectedInLists() As List(Of Node)
            Dim result As New List(Of Node)
            For Each n As Node In SelectionList
                Dim c = n.SiblingList()
                If c IsNot Nothing AndAlso c.Contains(n) Then result.Add(n)
            Next
            Return result.OrderBy(Function(n) n.SiblingList().IndexOf(n)).ToList()
        End Function
    End Class

    Public Class DiagramController
        Inherits Controller
        Public Sub New()
            MyBase.New()
            For Each t In New Tool() {New SelectTool(), New PanTool(), New ZoomTool(),
                New ShapeTool("RectangleTool", Function(r) New RectangleShape()),
                New ShapeTool("RoundRectTool", Function(r) New RectangleShape With {.CornerRadius = Math.Min(r.Width, r.Height) / 5}),
                New ShapeTool("EllipseTool", Function(r) New EllipseShape()),
                New TextTool("TextTool"), New TextTool("RichTextTool"),
                New LineTool("LineTool", False), New LineTool("LineLinkTool", False), New LineTool("DirectedLineLinkTool", False),
                New LineTool("OrthogonalLinkTool", True),
                New PointsTool("PolyLineTool", PathKind.PolyLine), New PointsTool("PolygonTool", PathKind.Polygon),
                New PointsTool("SplineTool", PathKind.Spline), New PointsTool("BezierTool", PathKind.Bezier),
                New PointsTool("CurveTool", PathKind.Curve), New PointsTool("ClosedCurveTool", PathKind.ClosedCurve),
                New BitmapTool(Nothing) With {.Name = "ImageTool"},
                New CommandTool("GroupTool", Sub(c) c.Group()), New CommandTool("UngroupTool", Sub(c) c.UnGroup())}
                t.Controller = Me
                RegisterTool(t)
            Next
        End Sub
    End Class

    ''' <summary>A mouse tool; points given to it are in model coordinates.</summary>
    Public Class Tool
        Public Sub New()
        End Sub
        Public Sub New(controller As DiagramController)
            Me.Controller = controller
        End Sub
        Public Property Name As String
        Public Property Controller As DiagramController
        Protected ReadOnly Property Diagram As Controls.Diagram
            Get
                Return If(Controller Is Nothing, Nothing, Controller.Diagram)
            End Get
        End Property
        Protected Friend Overridable ReadOnly Property Cursor As Cursor
            Get
                Return Cursors.Cross
            End Get
        End Property
        Protected Friend Overridable Sub OnActivate()
        End Sub
        Protected Friend Overridable Sub OnDeactivate()
        End Sub
        Protected Friend Overridable Sub OnMouseDown(pt As PointF, e As MouseEventArgs)
        End Sub
        Protected Friend Overridable Sub OnMouseMove(pt As PointF, e As MouseEventArgs)
        End Sub
        Protected Friend Overridable Sub OnMouseUp(pt As PointF, e As MouseEventArgs)
        End Sub
        Protected Friend Overridable Sub OnDoubleClick(pt As PointF)
        End Sub
        ''' <summary>Draws rubber-band feedback; the graphics is in model coordinates.</summary>
        Protected Friend Overridable Sub DrawFeedback(g As Graphics)
        End Sub
        ''' <summary>Adds a node the user drew to the model and selects it.</summary>
        Protected Sub InsertNode(n As Node)
            If n Is Nothing OrElse Diagram Is Nothing OrElse Diagram.Model Is Nothing Then Return
            Diagram.Model.HistoryManager.Record()
            Diagram.Model.AppendChild(n)
            Controller.SelectionList.Clear()
            Controller.SelectionList.Add(n)
            Diagram.Model.Modified = True
        End Sub
        Friend Shared Function RectFrom(a As PointF, b As PointF) As RectangleF
            Return RectangleF.FromLTRB(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Max(a.X, b.X), Math.Max(a.Y, b.Y))
        End Function
        Friend Shared Function DashedPen() As Pen
            Return New Pen(Color.Gray, 0) With {.DashStyle = DashStyle.Dash}
        End Function
    End Class

    ''' <summary>Tools that draw a box: rectangle, ellipse, text, bitmap.</summary>
    Public Class BoxTool
        Inherits Tool
        Private _start As PointF
        Private _current As PointF
        Private _dragging As Boolean
        Public Sub New()
        End Sub
        Public Sub New(controller As DiagramController)
            MyBase.New(controller)
        End Sub
        Protected Overridable ReadOnly Property DefaultSize As SizeF
            Get
                Return New SizeF(60, 40)
            End Get
        End Property
        Protected Friend Overrides Sub OnMouseDown(pt As PointF, e As MouseEventArgs)
            If e.Button <> MouseButtons.Left Then Return
            _start = Diagram.View.Grid.Snap(pt) : _current = _start : _dragging = True
        End Sub
        Protected Friend Overrides Sub OnMouseMove(pt As PointF, e As MouseEventArgs)
            If _dragging Then _current = Diagram.View.Grid.Snap(pt) : Diagram.Invalidate()
        End Sub
        Protected Friend Overrides Sub OnMouseUp(pt As PointF, e As MouseEventArgs)
            If Not _dragging Then Return
            _dragging = False
            Dim r = RectFrom(_start, Diagram.View.Grid.Snap(pt))
            If r.Width < 3 AndAlso r.Height < 3 Then r = New RectangleF(_start, DefaultSize)
            Diagram.Invalidate()
            Finish(r)
        End Sub
        Protected Overridable Sub Finish(r As RectangleF)
        End Sub
        Protected Friend Overrides Sub DrawFeedback(g As Graphics)
            If Not _dragging Then Return
            Dim r = RectFrom(_start, _current)
            Using p = DashedPen()
                g.DrawRectangle(p, r.X, r.Y, r.Width, r.Height)
            End Using
        End Sub
        Friend Shared Sub PlaceIn(n As Node, r As RectangleF)
            n.Size = r.Size
            n.PinPoint = New PointF(r.X + r.Width / 2, r.Y + r.Height / 2)
        End Sub
    End Class

    Public Class ShapeTool
        Inherits BoxTool
        Private ReadOnly _factory As Func(Of RectangleF, Node)
        Public Sub New(name As String, factory As Func(Of RectangleF, Node))
            Me.Name = name
            _factory = factory
        End Sub
        Protected Overrides Sub Finish(r As RectangleF)
            Dim n = _factory(r)
            PlaceIn(n, r)
            InsertNode(n)
        End Sub
    End Class

    Public Class TextTool
        Inherits BoxTool
        Public Sub New(name As String)
            Me.Name = name
        End Sub
        Protected Overrides ReadOnly Property DefaultSize As SizeF
            Get
                Return New SizeF(100, 24)
            End Get
        End Property
        Protected Friend Overrides ReadOnly Property Cursor As Cursor
            Get
                Return Cursors.IBeam
            End Get
        End Property
        Protected Overrides Sub Finish(r As RectangleF)
            Dim t As New TextNode()
            Dim ed = Controller.TextEditor
            PlaceIn(t, r)
            InsertNode(t)
            Diagram.BeginTextEdit(t)
        End Sub
    End Class

    Public Class BitmapTool
        Inherits BoxTool
        Public Sub New(controller As DiagramController)
            MyBase.New(controller)
            Name = "BitmapTool"
        End Sub
        Protected Overrides Sub Finish(r As RectangleF)
            InsertNode(CreateNode(r))
        End Sub
        ''' <summary>Asks for a picture file and makes a bitmap node of it.</summary>
        Protected Overridable Function CreateNode(rectBounding As RectangleF) As Node
            Using dlg As New OpenFileDialog With {.Filter = "Images|*.bmp;*.jpg;*.jpeg;*.gif;*.png;*.emf;*.wmf|All files|*.*"}
                If dlg.ShowDialog(Controller.ParentControl) <> DialogResult.OK Then Return Nothing
                Return CreateNode(Image.FromFile(dlg.FileName), rectBounding)
            End Using
        End Function
        Protected Overridable Function CreateNode(img As Image, rectBounding As RectangleF) As Node
            Return New BitmapNode(img, rectBounding)
        End Function
    End Class

    Public Class LineTool
        Inherits Tool
        Private ReadOnly _orthogonal As Boolean
        Private _start As PointF
        Private _current As PointF
        Private _dragging As Boolean
        Public Sub New(name As String, orthogonal As Boolean)
            Me.Name = name
            _orthogonal = orthogonal
        End Sub
        Private Function Points() As PointF()
            If _orthogonal Then Return {_start, New PointF(_current.X, _start.Y), _current}
            Return {_start, _current}
        End Function
        Protected Friend Overrides Sub OnMouseDown(pt As PointF, e As MouseEventArgs)
            If e.Button <> MouseButtons.Left Then Return
            _start = Diagram.View.Grid.Snap(pt) : _current = _start : _dragging = True
        End Sub
        Protected Friend Overrides Sub OnMouseMove(pt As PointF, e As MouseEventArgs)
            If _dragging Then _current = Diagram.View.Grid.Snap(pt) : Diagram.Invalidate()
        End Sub
        Protected Friend Overrides Sub OnMouseUp(pt As PointF, e As MouseEventArgs)
            If Not _dragging Then Return
            _dragging = False
            _current = Diagram.View.Grid.Snap(pt)
            Diagram.Invalidate()
            If Math.Abs(_current.X - _start.X) + Math.Abs(_current.Y - _start.Y) < 2 Then Return
            InsertNode(New PathShape(If(_orthogonal, PathKind.PolyLine, PathKind.Line), Points()))
        End Sub
        Protected Friend Overrides Sub DrawFeedback(g As Graphics)
            If Not _dragging Then Return
            Using p = DashedPen()
                g.DrawLines(p, Points())
            End Using
        End Sub
    End Class

    ''' <summary>Click to add points; double-click (or right-click) ends the shape.</summary>
    Public Class PointsTool
        Inherits Tool
        Private ReadOnly _kind As PathKind
        Private ReadOnly _points As New List(Of PointF)
        Private _current As PointF
        Public Sub New(name As String, kind As PathKind)
            Me.Name = name
            _kind = kind
        End Sub
        Protected Friend Overrides Sub OnDeactivate()
            _points.Clear()
        End Sub
        Protected Friend Overrides Sub OnMouseDown(pt As PointF, e As MouseEventArgs)
            If e.Button = MouseButtons.Right Then
                Complete()
            ElseIf e.Button = MouseButtons.Left AndAlso e.Clicks = 1 Then
                _points.Add(Diagram.View.Grid.Snap(pt))
                _current = pt
                Diagram.Invalidate()
            End If
        End Sub
        Protected Friend Overrides Sub OnMouseMove(pt As PointF, e As MouseEventArgs)
            If _points.Count > 0 Then _current = Diagram.View.Grid.Snap(pt) : Diagram.Invalidate()
        End Sub
        Protected Friend Overrides Sub OnDoubleClick(pt As PointF)
            Complete()
        End Sub
        Private Sub Complete()
            Dim pts = _points.Distinct().ToArray()
            _points.Clear()
            Diagram.Invalidate()
            If pts.Length < 2 Then Return
            InsertNode(PathShape.Create(_kind, pts))
        End Sub
        Protected Friend Overrides Sub DrawFeedback(g As Graphics)
            If _points.Count = 0 Then Return
            Dim pts = _points.Concat({_current}).ToArray()
            Using p = DashedPen()
                If pts.Length >= 2 Then g.DrawLines(p, pts)
            End Using
        End Sub
    End Class

    ''' <summary>Runs a command on the selection when activated, then returns to the select tool.</summary>
    Public Class CommandTool
        Inherits Tool
        Private ReadOnly _command As Action(Of Controller)
        Public Sub New(name As String, command As Action(Of Controller))
            Me.Name = name
            _command = command
        End Sub
        Protected Friend Overrides Sub OnActivate()
            _command(Controller)
            If Diagram IsNot Nothing Then Diagram.BeginInvoke(New MethodInvoker(Sub() Controller.ActivateTool("SelectTool")))
        End Sub
    End Class

    Public Class PanTool
        Inherits Tool
        Private _last As Point
        Private _dragging As Boolean
        Public Sub New()
            Name = "PanTool"
        End Sub
        Protected Friend Overrides ReadOnly Property Cursor As Cursor
            Get
                Return Cursors.Hand
            End Get
        End Property
        Protected Friend Overrides Sub OnMouseDown(pt As PointF, e As MouseEventArgs)
            _last = e.Location : _dragging = e.Button = MouseButtons.Left
        End Sub
        Protected Friend Overrides Sub OnMouseMove(pt As PointF, e As MouseEventArgs)
            If Not _dragging Then Return
            Diagram.ScrollBy(_last.X - e.X, _last.Y - e.Y)
            _last = e.Location
        End Sub
        Protected Friend Overrides Sub OnMouseUp(pt As PointF, e As MouseEventArgs)
            _dragging = False
        End Sub
    End Class

    ''' <summary>Left click zooms in around the point, right click zooms out.</summary>
    Public Class ZoomTool
        Inherits Tool
        Public Sub New()
            Name = "ZoomTool"
        End Sub
        Protected Friend Overrides Sub OnMouseDown(pt As PointF, e As MouseEventArgs)
            Dim v = Diagram.View
            Dim factor = If(e.Button = MouseButtons.Right, 1 / 1.25F, 1.25F)
            Diagram.ZoomAt(e.Location, v.Magnification * factor)
        End Sub
    End Class

    Public Class SelectTool
        Inherits Tool
        Private Enum DragMode
            None
            Move
            Resize
            Band
        End Enum
        Private _mode As DragMode
        Private _start As PointF
        Private _last As PointF
        Private _current As PointF
        Private _handle As Integer
        Private _resized As Node
        Private _startFrame As RectangleF
        Private _recorded As Boolean
        Public Sub New()
            Name = "SelectTool"
        End Sub
        Protected Friend Overrides ReadOnly Property Cursor As Cursor
            Get
                Return Cursors.Default
            End Get
        End Property
        Private Shared Function Editable(n As Node) As Boolean
            Return n.EditStyle.Enabled
        End Function
        Protected Friend Overrides Sub OnMouseDown(pt As PointF, e As MouseEventArgs)
            Dim sel = Controller.SelectionList
            _start = pt : _last = pt : _current = pt : _recorded = False
            If e.Button <> MouseButtons.Left Then
                Dim hitR = Controller.GetNodeAtPoint(pt)
                If hitR IsNot Nothing AndAlso hitR.EditStyle.AllowSelect AndAlso Not sel.Contains(hitR) Then sel.Clear() : sel.Add(hitR)
                Return
            End If
            If sel.Count = 1 AndAlso Editable(sel(0)) Then
                Dim h = Diagram.HandleAt(sel(0), e.Location)
                If h >= 0 Then
                    _mode = DragMode.Resize : _handle = h : _resized = sel(0) : _startFrame = sel(0).Frame
                    Return
                End If
            End If
            Dim hit = Controller.GetNodeAtPoint(pt)
            If hit IsNot Nothing AndAlso Not hit.EditStyle.AllowSelect Then hit = Nothing
            If hit Is Nothing Then
                If (Control.ModifierKeys And Keys.Control) = 0 Then sel.Clear()
                _mode = DragMode.Band
            Else
                If (Control.ModifierKeys And (Keys.Control Or Keys.Shift)) <> 0 Then
                    If sel.Contains(hit) Then sel.Remove(hit) Else sel.Add(hit)
                ElseIf Not sel.Contains(hit) Then
                    sel.Clear() : sel.Add(hit)
                End If
                _mode = DragMode.Move
            End If
            Diagram.Invalidate()
        End Sub
        Private Sub RecordOnce()
            If _recorded Then Return
            _recorded = True
            Diagram.Model.HistoryManager.Record()
        End Sub
        Protected Friend Overrides Sub OnMouseMove(pt As PointF, e As MouseEventArgs)
            _current = pt
            Select Case _mode
                Case DragMode.Move
                    Dim target = Diagram.View.Grid.Snap(pt)
                    Dim dx = target.X - _last.X, dy = target.Y - _last.Y
                    If dx = 0 AndAlso dy = 0 Then Return
                    Dim movable = Controller.SelectionList.ToArray().Where(AddressOf Editable).ToList()
                    If movable.Count = 0 Then Return
                    RecordOnce()
                    For Each n In movable : n.Offset(dx, dy) : Next
                    _last = target
                    Diagram.Model.Modified = True
                Case DragMode.Resize
                    RecordOnce()
                    Dim p = Diagram.View.Grid.Snap(pt)
                    Dim l = _startFrame.Left, t = _startFrame.Top, r = _startFrame.Right, b = _startFrame.Bottom
                    Dim dx = p.X - _start.X, dy = p.Y - _start.Y
                    Select Case _handle
                        Case 0 : l += dx : t += dy
                        Case 1 : t += dy
                        Case 2 : r += dx : t += dy
                        Case 3 : r += dx
                        Case 4 : r += dx : b += dy
                        Case 5 : b += dy
                        Case 6 : l += dx : b += dy
                        Case 7 : l += dx
                    End Select
                    _resized.SetFrame(RectangleF.FromLTRB(Math.Min(l, r - 1), Math.Min(t, b - 1), Math.Max(r, l + 1), Math.Max(b, t + 1)))
                    Diagram.Model.Modified = True
                Case DragMode.Band
                    Diagram.Invalidate()
            End Select
        End Sub
        Protected Friend Overrides Sub OnMouseUp(pt As PointF, e As MouseEventArgs)
            If _mode = DragMode.Band Then
                Dim r = RectFrom(_start, pt)
                If r.Width > 2 OrElse r.Height > 2 Then
                    For Each n As Node In Diagram.Model.Nodes
                        If n.IsShown() AndAlso n.EditStyle.AllowSelect AndAlso r.Contains(n.BoundingRectangle) AndAlso Not Controller.SelectionList.Contains(n) Then
                            Controller.SelectionList.Add(n)
                        End If
                    Next
                End If
                Diagram.Invalidate()
            End If
            _mode = DragMode.None
        End Sub
        Protected Friend Overrides Sub OnDoubleClick(pt As PointF)
            Dim sel = Controller.SelectionList
            If sel.Count = 1 AndAlso TypeOf sel(0) Is TextNode AndAlso Editable(sel(0)) Then Diagram.BeginTextEdit(CType(sel(0), TextNode))
        End Sub
        Protected Friend Overrides Sub DrawFeedback(g As Graphics)
            If _mode <> DragMode.Band Then Return
            Dim r = RectFrom(_start, _current)
            Using p = DashedPen()
                g.DrawRectangle(p, r.X, r.Y, r.Width, r.Height)
            End Using
        End Sub
    End Class

    Public Class ToolEventArgs
        Inherits EventArgs
        Public Sub New()
        End Sub
        Public Sub New(tool As Tool)
            Me.Tool = tool
        End Sub
        Public Property Tool As Tool
    End Class
    Public Delegate Sub ToolEventHandler(evtArgs As ToolEventArgs)
    Public Class EventSink
        Public Event NodeCollectionChanged As CollectionExEventHandler
        Public Event PropertyChanged As PropertyChangedEventHandler
        Friend Sub RaiseNodeCollectionChanged(e As CollectionExEventArgs)
            RaiseEvent NodeCollectionChanged(e)
        End Sub
        Friend Sub RaisePropertyChanged(e As PropertyChangedEventArgs)
            RaiseEvent PropertyChanged(e)
        End Sub
    End Class
    Public Class DiagramViewerEventSink
        Inherits EventSink
        Public Event ToolActivated As ToolEventHandler
        Friend Sub RaiseToolActivated(e As ToolEventArgs)
            RaiseEvent ToolActivated(e)
        End Sub
    End Class
    Public NotInheritable Class DPN
        Public Const Magnification As String = "Magnification"
    End Class
    Public Class CollectionExEventArgs
        Inherits EventArgs
        Public Property ChangeType As CollectionExChangeType
        Public Property Element As Object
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
        ''' <summary>
        ''' The argument is dropped, and no handler in this stub is ever ordered by this attribute:
        ''' events raised through EventSink reach their handlers in the order they were added. In
        ''' Syncfusion, EventHandlerPriority(true) marks a handler to be called ahead of the other
        ''' handlers of the same event.
        ''' </summary>
        Public Sub New(value As Boolean)
        End Sub
    End Class
End Namespace
