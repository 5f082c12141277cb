' Stand-in for the Syncfusion WinForms libraries (not the vendor's code): types and members written from this project's callers.
' Diagram controls: the diagram itself (painting, mouse, scrolling, arrange commands, binary save/load), overview, palettes.
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports Syncfusion.Windows.Forms.Diagram

Namespace Syncfusion.Windows.Forms.Diagram.Controls
    ''' <summary>
    ''' Shows a diagram model in a WinForms control: nodes are painted through a scale from the
    ''' magnification and an origin in model coordinates, and the same pair converts mouse points
    ''' for the active tool, the selection handles and the scroll bars. Repaints are driven by a
    ''' timer that compares a shared change stamp, skipped while BeginUpdate calls are unbalanced or
    ''' the model is updating. Arrange, delete, drop and text-edit steps record history before
    ''' changing nodes and mark the model modified. Companion controls reuse the diagram: an
    ''' overview frames its visible bounds, palettes drag symbols onto it, a property grid follows
    ''' its first selected node, and a dialog calls its arrange commands.
    ''' </summary>
    Public Class Diagram
        Inherits System.Windows.Forms.Control
        Implements ISupportInitialize
        Private _model As Model
        Private ReadOnly _view As New View
        Private ReadOnly _controller As New DiagramController
        Private ReadOnly _sink As New DiagramViewerEventSink
        Private _origin As PointF
        Private ReadOnly _timer As New System.Windows.Forms.Timer With {.Interval = 100}
        Private _lastStamp As Integer = -1
        Private _updateDepth As Integer
        Private ReadOnly _hbar As New HScrollBar With {.Dock = DockStyle.Bottom, .Visible = False}
        Private ReadOnly _vbar As New VScrollBar With {.Dock = DockStyle.Right, .Visible = False}
        Private _editBox As TextBox
        Private _editNode As TextNode
        Private _settingBars As Boolean

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            BackColor = Color.White
            _view._diagram = Me
            _controller._diagram = Me
            _controller.View = _view
            _controller.ParentControl = Me
            _controller.ActiveTool = _controller.GetTool("SelectTool")
            Controls.Add(_hbar)
            Controls.Add(_vbar)
            AddHandler _hbar.Scroll, Sub(s, e) OnBarScroll()
            AddHandler _vbar.Scroll, Sub(s, e) OnBarScroll()
            AddHandler _timer.Tick, AddressOf OnTimerTick
            AddHandler ChangeStamp.VisibleChanged, AddressOf OnNodeVisibleChanged
            _view.SelectionList.Notify = AddressOf OnSelectionChanged
            Model = New Model()
        End Sub
        Public Sub New(container As IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Property Model As Model
            Get
                Return _model
            End Get
            Set(value As Model)
                If _model IsNot Nothing Then RemoveHandler _model.NodesChanged, AddressOf OnModelNodesChanged
                _model = value
                If _model IsNot Nothing Then AddHandler _model.NodesChanged, AddressOf OnModelNodesChanged
                _view.SelectionList.Clear()
                ChangeStamp.Bump()
                Invalidate()
            End Set
        End Property
        Public ReadOnly Property View As View
            Get
                Return _view
            End Get
        End Property
        Public ReadOnly Property Controller As DiagramController
            Get
                Return _controller
            End Get
        End Property
        Public ReadOnly Property EventSink As EventSink
            Get
                Return _sink
            End Get
        End Property
        Public Property Magnification As Single
            Get
                Return _view.Magnification
            End Get
            Set(value As Single)
                _view.Magnification = value
            End Set
        End Property
        Public Property HScroll As Boolean = True
        Public Property VScroll As Boolean = True
        Public Property LayoutManager As Object
        Public Property ScrollVirtualBounds As RectangleF
        ''' <summary>
        ''' ShowRulers is only stored here and no ruler is ever drawn, unlike the Syncfusion
        ''' diagram, which shows rulers along its edges when this is set.
        ''' </summary>
        Public Property ShowRulers As Boolean
        Public Property SmartSizeBox As Boolean
        Public Property AccelerateScrolling As Syncfusion.Windows.Forms.AccelerateScrollingBehavior

        ' ---- events and updates ----
        Private Sub OnModelNodesChanged(t As CollectionExChangeType, n As Node)
            If t = CollectionExChangeType.Remove AndAlso n IsNot Nothing Then _view.SelectionList.Remove(n)
            If t = CollectionExChangeType.Clear Then _view.SelectionList.Clear()
            _sink.RaiseNodeCollectionChanged(New CollectionExEventArgs With {.ChangeType = t, .Element = n})
        End Sub
        Private _selectionEventDepth As Integer
        ''' <summary>Selection changes are reported through NodeCollectionChanged too.</summary>
        Private Sub OnSelectionChanged(t As CollectionExChangeType, n As Node)
            If _selectionEventDepth > 4 Then Return
            _selectionEventDepth += 1
            Try
                _sink.RaiseNodeCollectionChanged(New CollectionExEventArgs With {.ChangeType = t, .Element = n})
            Finally
                _selectionEventDepth -= 1
            End Try
        End Sub
        Friend Sub RaiseToolActivated(t As Tool)
            _sink.RaiseToolActivated(New ToolEventArgs(t))
        End Sub
        Friend Sub OnMagnificationChanged()
            UpdateScrollBars()
            Invalidate()
            _sink.RaisePropertyChanged(New PropertyChangedEventArgs With {.PropertyName = DPN.Magnification})
        End Sub
        Public Sub BeginUpdate()
            _updateDepth += 1
        End Sub
        Public Sub EndUpdate()
            If _updateDepth > 0 Then _updateDepth -= 1
            If _updateDepth = 0 Then ChangeStamp.Bump()
        End Sub
        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            _timer.Start()
        End Sub
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _timer.Dispose() : RemoveHandler ChangeStamp.VisibleChanged, AddressOf OnNodeVisibleChanged
            MyBase.Dispose(disposing)
        End Sub
        ''' <summary>Repaints when any node or style changed (changes may come from any thread).</summary>
        Private Sub OnTimerTick(sender As Object, e As EventArgs)
            If _updateDepth > 0 OrElse (_model IsNot Nothing AndAlso _model.Updating) Then Return
            Dim s = ChangeStamp.Value
            If s = _lastStamp Then Return
            _lastStamp = s
            UpdateScrollBars()
            Invalidate()
        End Sub

        Private Sub OnNodeVisibleChanged(sender As Object, e As EventArgs)
            If IsHandleCreated AndAlso Not InvokeRequired AndAlso _updateDepth = 0 Then Invalidate()
        End Sub

        ' ---- coordinates, zoom and scrolling ----
        Private ReadOnly Property Scale As Single
            Get
                Return _view.Magnification / 100.0F
            End Get
        End Property
        Friend Function ClientToModel(p As PointF) As PointF
            Return New PointF(_origin.X + p.X / Scale, _origin.Y + p.Y / Scale)
        End Function
        Public Function ModelToClient(p As PointF) As PointF
            Return New PointF((p.X - _origin.X) * Scale, (p.Y - _origin.Y) * Scale)
        End Function
        Friend ReadOnly Property HitTolerance As Single
            Get
                Return 3 / Scale
            End Get
        End Property
        Private ReadOnly Property ViewSize As Size
            Get
                Return New Size(ClientSize.Width - If(_vbar.Visible, _vbar.Width, 0), ClientSize.Height - If(_hbar.Visible, _hbar.Height, 0))
            End Get
        End Property
        ''' <summary>The part of the model shown, in model coordinates.</summary>
        Friend Property VisibleModelBounds As RectangleF
            Get
                Dim s = ViewSize
                Return New RectangleF(_origin, New SizeF(s.Width / Scale, s.Height / Scale))
            End Get
            Set(value As RectangleF)
                Dim s = ViewSize
                If value.Width > 0 AndAlso value.Height > 0 AndAlso s.Width > 0 AndAlso s.Height > 0 Then
                    Dim mag = CSng(Math.Min(s.Width / value.Width, s.Height / value.Height) * 100)
                    If Math.Abs(mag - _view.Magnification) > 0.5 Then _view.Magnification = mag
                End If
                _origin = value.Location
                UpdateScrollBars()
                Invalidate()
            End Set
        End Property
        Friend Sub ScrollBy(dxPixels As Integer, dyPixels As Integer)
            _origin = New PointF(_origin.X + dxPixels / Scale, _origin.Y + dyPixels / Scale)
            UpdateScrollBars()
            Invalidate()
        End Sub
        Friend Sub ZoomAt(clientPt As Point, magnification As Single)
            Dim before = ClientToModel(clientPt)
            _view.Magnification = magnification
            Dim after = ClientToModel(clientPt)
            _origin = New PointF(_origin.X + before.X - after.X, _origin.Y + before.Y - after.Y)
            UpdateScrollBars()
            Invalidate()
        End Sub
        ''' <summary>Zooms so that the whole drawing fits the control.</summary>
        Public Sub FitDocument()
            If _model Is Nothing Then Return
            Dim ext = _model.GetExtent()
            Dim s = ClientSize
            If ext.Width <= 0 OrElse ext.Height <= 0 OrElse s.Width <= 0 OrElse s.Height <= 0 Then Return
            _origin = ext.Location
            _view.Magnification = CSng(Math.Min(s.Width / ext.Width, s.Height / ext.Height) * 100)
            UpdateScrollBars()
            Invalidate()
        End Sub
        Private Sub UpdateScrollBars()
            If _model Is Nothing OrElse _settingBars Then Return
            _settingBars = True
            Try
                Dim ext = RectangleF.Union(_model.GetExtent(), New RectangleF(_origin, New SizeF(1, 1)))
                Dim vis = VisibleModelBounds
                Dim total = RectangleF.Union(ext, vis)
                Dim needH = HScroll AndAlso ext.Width > vis.Width + 0.5
                Dim needV = VScroll AndAlso ext.Height > vis.Height + 0.5
                _hbar.Visible = needH
                _vbar.Visible = needV
                If needH Then SetBar(_hbar, total.Left, total.Right, vis.Left, vis.Width)
                If needV Then SetBar(_vbar, total.Top, total.Bottom, vis.Top, vis.Height)
            Finally
                _settingBars = False
            End Try
        End Sub
        Private Shared Sub SetBar(bar As ScrollBar, lo As Single, hi As Single, value As Single, page As Single)
            bar.Minimum = CInt(Math.Floor(lo))
            bar.Maximum = CInt(Math.Ceiling(hi))
            bar.LargeChange = Math.Max(1, CInt(page))
            bar.SmallChange = Math.Max(1, CInt(page / 10))
            bar.Value = Math.Max(bar.Minimum, Math.Min(CInt(value), Math.Max(bar.Minimum, bar.Maximum - bar.LargeChange + 1)))
        End Sub
        Private Sub OnBarScroll()
            If _settingBars Then Return
            _origin = New PointF(If(_hbar.Visible, _hbar.Value, _origin.X), If(_vbar.Visible, _vbar.Value, _origin.Y))
            Invalidate()
        End Sub
        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            UpdateScrollBars()
        End Sub
        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            If (ModifierKeys And Keys.Control) <> 0 Then
                ZoomAt(e.Location, _view.Magnification * If(e.Delta > 0, 1.1F, 1 / 1.1F))
            ElseIf (ModifierKeys And Keys.Shift) <> 0 Then
                ScrollBy(-e.Delta \ 2, 0)
            Else
                ScrollBy(0, -e.Delta \ 2)
            End If
            MyBase.OnMouseWheel(e)
        End Sub

        ' ---- painting ----
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g = e.Graphics
            g.ResetClip() ' a clip set before a scale transform is mis-scaled by some GDI+ implementations
            g.Clear(BackColor)
            If _model Is Nothing Then Return
            g.SmoothingMode = SmoothingMode.AntiAlias
            Dim state = g.Save()
            g.ScaleTransform(Scale, Scale)
            g.TranslateTransform(-_origin.X, -_origin.Y)
            PaintBackground(g)
            PaintGrid(g)
            For Each n As Node In _model.Nodes
                n.Paint(g, Nothing)
            Next
            If _controller.ActiveTool IsNot Nothing Then _controller.ActiveTool.DrawFeedback(g)
            g.Restore(state)
            PaintSelection(g)
            MyBase.OnPaint(e)
        End Sub
        Private Sub PaintBackground(g As Graphics)
            Dim bg = _model.BackgroundStyle
            If bg.Type = FillStyleType.Texture AndAlso bg.Texture IsNot Nothing Then
                g.DrawImage(bg.Texture, New RectangleF(0, 0, bg.Texture.Width, bg.Texture.Height))
            ElseIf Not bg.Color.IsEmpty AndAlso bg.Color.A > 0 Then
                Using b As New SolidBrush(bg.Color)
                    g.FillRectangle(b, _model.GetExtent())
                End Using
            End If
        End Sub
        Private Sub PaintGrid(g As Graphics)
            Dim gr = _view.Grid
            If Not gr.Visible OrElse gr.HorizontalSpacing * Scale < 4 OrElse gr.VerticalSpacing * Scale < 4 Then Return
            Dim vis = VisibleModelBounds
            Using p As New Pen(Color.Gainsboro, 0)
                Dim x = CSng(Math.Floor(vis.Left / gr.HorizontalSpacing) * gr.HorizontalSpacing)
                While x <= vis.Right
                    g.DrawLine(p, x, vis.Top, x, vis.Bottom) : x += gr.HorizontalSpacing
                End While
                Dim y = CSng(Math.Floor(vis.Top / gr.VerticalSpacing) * gr.VerticalSpacing)
                While y <= vis.Bottom
                    g.DrawLine(p, vis.Left, y, vis.Right, y) : y += gr.VerticalSpacing
                End While
            End Using
        End Sub
        ''' <summary>Corners and edge middles of a node's frame, in client coordinates (clockwise from top-left).</summary>
        Private Function HandlePoints(n As Node) As PointF()
            Dim f = n.Frame
            Dim pts = {New PointF(f.Left, f.Top), New PointF(f.Left + f.Width / 2, f.Top), New PointF(f.Right, f.Top), New PointF(f.Right, f.Top + f.Height / 2),
                       New PointF(f.Right, f.Bottom), New PointF(f.Left + f.Width / 2, f.Bottom), New PointF(f.Left, f.Bottom), New PointF(f.Left, f.Top + f.Height / 2)}
            If n.Parent IsNot Nothing Then
                Dim b = n.BoundingRectangle
                pts = {New PointF(b.Left, b.Top), New PointF(b.Left + b.Width / 2, b.Top), New PointF(b.Right, b.Top), New PointF(b.Right, b.Top + b.Height / 2),
                       New PointF(b.Right, b.Bottom), New PointF(b.Left + b.Width / 2, b.Bottom), New PointF(b.Left, b.Bottom), New PointF(b.Left, b.Top + b.Height / 2)}
            End If
            Return pts.Select(Function(p) ModelToClient(p)).ToArray()
        End Function
        Friend Function HandleAt(n As Node, clientPt As Point) As Integer
            If n.Parent IsNot Nothing OrElse n.RotationAngle <> 0 Then Return -1
            Dim pts = HandlePoints(n)
            Dim hs = CSng(Math.Max(3, _view.HandleSize))
            For i = 0 To pts.Length - 1
                If Math.Abs(pts(i).X - clientPt.X) <= hs AndAlso Math.Abs(pts(i).Y - clientPt.Y) <= hs Then Return i
            Next
            Return -1
        End Function
        Private Sub PaintSelection(g As Graphics)
            If _view.SelectionList.Count = 0 Then Return
            g.SmoothingMode = SmoothingMode.None
            Dim hs = CSng(Math.Max(3, _view.HandleSize))
            Using outline As New Pen(_view.HandleColor, 1) With {.DashStyle = DashStyle.Dot}, b As New SolidBrush(Color.White), p As New Pen(_view.HandleColor)
                For Each n As Node In _view.SelectionList
                    If n Is Nothing OrElse Not n.IsShown() Then Continue For
                    Dim r = n.BoundingRectangle
                    Dim a = ModelToClient(r.Location), c = ModelToClient(New PointF(r.Right, r.Bottom))
                    g.DrawRectangle(outline, a.X, a.Y, c.X - a.X, c.Y - a.Y)
                    For Each h In HandlePoints(n)
                        g.FillRectangle(b, h.X - hs / 2, h.Y - hs / 2, hs, hs)
                        g.DrawRectangle(p, h.X - hs / 2, h.Y - hs / 2, hs, hs)
                    Next
                Next
            End Using
        End Sub

        ' ---- mouse ----
        ''' <summary>The active tool; the select tool when none is active.</summary>
        Private ReadOnly Property CurrentTool As Tool
            Get
                Return If(_controller.ActiveTool, _controller.GetTool("SelectTool"))
            End Get
        End Property
        Private Sub TrackMouse(location As Point)
            _controller.MouseLocation = Point.Round(ClientToModel(location))
            _controller.NodesHit.Clear()
            For Each n As Node In _controller.GetNodesAtPoint(location)
                _controller.NodesHit.Add(n)
            Next
        End Sub
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            If Not IsEditingText Then Focus() Else EndTextEdit()
            TrackMouse(e.Location)
            If CurrentTool IsNot Nothing Then CurrentTool.OnMouseDown(ClientToModel(e.Location), e)
            MyBase.OnMouseDown(e)
        End Sub
        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            TrackMouse(e.Location)
            If CurrentTool IsNot Nothing Then CurrentTool.OnMouseMove(ClientToModel(e.Location), e)
            MyBase.OnMouseMove(e)
            ShowToolTipsAlways()
        End Sub
        ''' <summary>
        ''' A tooltip the form's code set on the diagram (a ToolTip in the same components container) shows on hover
        ''' whichever form is active: Mono shows one only for the active form (ShowAlways aside), and an MDI child or
        ''' a display without a window manager has none.
        ''' </summary>
        Private Sub ShowToolTipsAlways()
            If Site Is Nothing OrElse Site.Container Is Nothing Then Return
            For Each t In Site.Container.Components.OfType(Of ToolTip)()
                If Not t.ShowAlways AndAlso t.GetToolTip(Me) <> "" Then t.ShowAlways = True
            Next
        End Sub
        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            TrackMouse(e.Location)
            If CurrentTool IsNot Nothing Then CurrentTool.OnMouseUp(ClientToModel(e.Location), e)
            MyBase.OnMouseUp(e)
        End Sub
        Protected Overrides Sub OnDoubleClick(e As EventArgs)
            If CurrentTool IsNot Nothing Then CurrentTool.OnDoubleClick(_controller.MouseLocation)
            MyBase.OnDoubleClick(e)
        End Sub
        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Left, Keys.Right, Keys.Up, Keys.Down : Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function
        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled OrElse IsEditingText Then Return
            Select Case e.KeyCode
                Case Keys.Delete
                    DeleteSelection()
                Case Keys.Left : NudgeLeft()
                Case Keys.Right : NudgeRight()
                Case Keys.Up : NudgeUp()
                Case Keys.Down : NudgeDown()
                Case Keys.Escape
                    _view.SelectionList.Clear() : Invalidate()
                Case Else
                    Return
            End Select
            e.Handled = True
        End Sub
        ''' <summary>Deletes the selected nodes (Delete key).</summary>
        Private Sub DeleteSelection()
            Dim sel = _view.SelectionList.ToArray().Where(Function(n) n.EditStyle.Enabled).ToList()
            If sel.Count = 0 OrElse _model Is Nothing Then Return
            _model.HistoryManager.Record()
            For Each n In sel : _model.RemoveChild(n) : Next
            _view.SelectionList.Clear()
            _model.Modified = True
        End Sub

        ' ---- in-place text editing ----
        Friend ReadOnly Property IsEditingText As Boolean
            Get
                Return _editBox IsNot Nothing AndAlso _editBox.Visible
            End Get
        End Property
        Friend Sub BeginTextEdit(t As TextNode)
            EndTextEdit()
            If _editBox Is Nothing Then
                _editBox = New TextBox With {.Multiline = True, .BorderStyle = BorderStyle.FixedSingle, .Visible = False}
                Controls.Add(_editBox)
                AddHandler _editBox.Leave, Sub(s, e) EndTextEdit()
                AddHandler _editBox.KeyDown, Sub(s, e)
                                                 If e.KeyCode = Keys.Escape OrElse (e.KeyCode = Keys.Enter AndAlso e.Control) Then e.SuppressKeyPress = True : EndTextEdit()
                                             End Sub
            End If
            _editNode = t
            Dim r = t.BoundingRectangle
            Dim a = ModelToClient(r.Location), c = ModelToClient(New PointF(r.Right, r.Bottom))
            _editBox.Bounds = Rectangle.Round(RectangleF.FromLTRB(a.X, a.Y, Math.Max(c.X, a.X + 60), Math.Max(c.Y, a.Y + 20)))
            _editBox.Text = t.Text
            _editBox.Visible = True
            _editBox.Focus()
            _controller.TextEditor.OnFormatChanged()
        End Sub
        Friend Sub EndTextEdit()
            If Not IsEditingText Then Return
            _editBox.Visible = False
            If _editNode IsNot Nothing AndAlso _editNode.Text <> _editBox.Text Then
                If _model IsNot Nothing Then _model.HistoryManager.Record()
                _editNode.Text = _editBox.Text
                If _model IsNot Nothing Then _model.Modified = True
            End If
            _editNode = Nothing
            _controller.TextEditor.OnFormatChanged()
        End Sub

        ' ---- binary save/load ----
        ''' <summary>Writes the diagram with BinaryFormatter; the stream is left open after it.</summary>
        Public Sub SaveBinary(s As System.IO.Stream)
            EndTextEdit()
            _model.Save(s)
        End Sub
        Public Sub SaveBinary(path As String)
            Using fs As New FileStream(path, FileMode.Create)
                SaveBinary(fs)
            End Using
        End Sub
        ''' <summary>Reads a diagram written by SaveBinary into the current model; anything after it in the file is ignored.</summary>
        Public Sub LoadBinary(path As String)
            Using fs As New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.Read)
                LoadBinary(fs)
            End Using
        End Sub
        Public Sub LoadBinary(s As Stream)
            If _model Is Nothing Then Model = New Model()
            _view.SelectionList.Clear()
            _model.Load(s)
            _origin = PointF.Empty
            UpdateScrollBars()
            Invalidate()
        End Sub

        ' ---- arrange commands on the selection (first selected node is the reference) ----
        Private Function Selected() As List(Of Node)
            Return _view.SelectionList.ToArray().Where(Function(n) n IsNot Nothing AndAlso n.EditStyle.Enabled).ToList()
        End Function
        Private Sub Arrange(minCount As Integer, action As Action(Of List(Of Node)))
            Dim sel = Selected()
            If sel.Count < minCount OrElse _model Is Nothing Then Return
            _model.HistoryManager.Record()
            action(sel)
            _model.Modified = True
            ChangeStamp.Bump()
        End Sub
        Private Shared Sub MoveBoundsTo(n As Node, x As Single?, y As Single?)
            Dim b = n.BoundingRectangle
            n.Offset(If(x.HasValue, x.Value - b.X, 0), If(y.HasValue, y.Value - b.Y, 0))
        End Sub
        Public Sub AlignLeft()
            Arrange(2, Sub(l) l.ForEach(Sub(n) MoveBoundsTo(n, l(0).BoundingRectangle.Left, Nothing)))
        End Sub
        Public Sub AlignCenter()
            Arrange(2, Sub(l)
                           Dim c = l(0).BoundingRectangle.Left + l(0).BoundingRectangle.Width / 2
                           l.ForEach(Sub(n) MoveBoundsTo(n, c - n.BoundingRectangle.Width / 2, Nothing))
                       End Sub)
        End Sub
        Public Sub AlignRight()
            Arrange(2, Sub(l) l.ForEach(Sub(n) MoveBoundsTo(n, l(0).BoundingRectangle.Right - n.BoundingRectangle.Width, Nothing)))
        End Sub
        Public Sub AlignTop()
            Arrange(2, Sub(l) l.ForEach(Sub(n) MoveBoundsTo(n, Nothing, l(0).BoundingRectangle.Top)))
        End Sub
        Public Sub AlignMiddle()
            Arrange(2, Sub(l)
                           Dim c = l(0).BoundingRectangle.Top + l(0).BoundingRectangle.Height / 2
                           l.ForEach(Sub(n) MoveBoundsTo(n, Nothing, c - n.BoundingRectangle.Height / 2))
                       End Sub)
        End Sub
        Public Sub AlignBottom()
            Arrange(2, Sub(l) l.ForEach(Sub(n) MoveBoundsTo(n, Nothing, l(0).BoundingRectangle.Bottom - n.BoundingRectangle.Height)))
        End Sub
        Public Sub FlipHorizontal()
            Arrange(1, Sub(l) l.ForEach(Sub(n) n.FlipX = Not n.FlipX))
        End Sub
        Public Sub FlipVertical()
            Arrange(1, Sub(l) l.ForEach(Sub(n) n.FlipY = Not n.FlipY))
        End Sub
        Public Sub Rotate(degrees As Single)
            Arrange(1, Sub(l) l.ForEach(Sub(n) n.RotationAngle = n.RotationAngle + degrees))
        End Sub
        Private Sub Nudge(dx As Single, dy As Single)
            Dim stepX = If(_view.Grid.SnapToGrid, _view.Grid.HorizontalSpacing, 1.0F)
            Dim stepY = If(_view.Grid.SnapToGrid, _view.Grid.VerticalSpacing, 1.0F)
            Arrange(1, Sub(l) l.ForEach(Sub(n) n.Offset(dx * stepX, dy * stepY)))
        End Sub
        Public Sub NudgeUp()
            Nudge(0, -1)
        End Sub
        Public Sub NudgeDown()
            Nudge(0, 1)
        End Sub
        Public Sub NudgeLeft()
            Nudge(-1, 0)
        End Sub
        Public Sub NudgeRight()
            Nudge(1, 0)
        End Sub
        Public Sub SameWidth()
            Arrange(2, Sub(l) l.ForEach(Sub(n) n.Size = New SizeF(l(0).Size.Width, n.Size.Height)))
        End Sub
        Public Sub SameHeight()
            Arrange(2, Sub(l) l.ForEach(Sub(n) n.Size = New SizeF(n.Size.Width, l(0).Size.Height)))
        End Sub
        Public Sub SameSize()
            Arrange(2, Sub(l) l.ForEach(Sub(n) n.Size = l(0).Size))
        End Sub
        ''' <summary>Equal horizontal gaps between the selected nodes, the outer ones staying in place.</summary>
        Public Sub SpaceAcross()
            Arrange(3, Sub(l)
                           Dim s = l.OrderBy(Function(n) n.BoundingRectangle.Left).ToList()
                           Dim total = s.Sum(Function(n) n.BoundingRectangle.Width)
                           Dim span = s.Last().BoundingRectangle.Right - s.First().BoundingRectangle.Left
                           Dim gap = (span - total) / (s.Count - 1)
                           Dim x = s.First().BoundingRectangle.Right + gap
                           For i = 1 To s.Count - 2
                               MoveBoundsTo(s(i), x, Nothing)
                               x += s(i).BoundingRectangle.Width + gap
                           Next
                       End Sub)
        End Sub
        Public Sub SpaceDown()
            Arrange(3, Sub(l)
                           Dim s = l.OrderBy(Function(n) n.BoundingRectangle.Top).ToList()
                           Dim total = s.Sum(Function(n) n.BoundingRectangle.Height)
                           Dim span = s.Last().BoundingRectangle.Bottom - s.First().BoundingRectangle.Top
                           Dim gap = (span - total) / (s.Count - 1)
                           Dim y = s.First().BoundingRectangle.Bottom + gap
                           For i = 1 To s.Count - 2
                               MoveBoundsTo(s(i), Nothing, y)
                               y += s(i).BoundingRectangle.Height + gap
                           Next
                       End Sub)
        End Sub

        ' ---- drag and drop of palette symbols ----
        ''' <summary>The name, or the name followed by the first number that no top-level node uses.</summary>
        Private Function UniqueName(name As String) As String
            If String.IsNullOrEmpty(name) OrElse _model.Nodes(name) Is Nothing Then Return name
            Dim i = 1
            While _model.Nodes(name & i.ToString()) IsNot Nothing
                i += 1
            End While
            Return name & i.ToString()
        End Function
        Protected Overrides Sub OnDragEnter(e As DragEventArgs)
            If e.Data IsNot Nothing AndAlso e.Data.GetDataPresent(GetType(PaletteSymbolData)) Then e.Effect = DragDropEffects.Copy
            MyBase.OnDragEnter(e)
        End Sub
        Protected Overrides Sub OnDragOver(e As DragEventArgs)
            TrackMouse(PointToClient(New Point(e.X, e.Y)))
            If e.Data IsNot Nothing AndAlso e.Data.GetDataPresent(GetType(PaletteSymbolData)) Then e.Effect = DragDropEffects.Copy
            MyBase.OnDragOver(e)
        End Sub
        ''' <summary>Drops a copy of a palette symbol at the mouse position, then lets the program's handler run.</summary>
        Protected Overrides Sub OnDragDrop(e As DragEventArgs)
            Dim data = TryCast(e.Data.GetData(GetType(PaletteSymbolData)), PaletteSymbolData)
            If data IsNot Nothing AndAlso _model IsNot Nothing AndAlso data.Node IsNot Nothing Then
                Dim n = CType(data.Node.Clone(), Node)
                Dim p = ClientToModel(PointToClient(New Point(e.X, e.Y)))
                n.PinPoint = New PointF(p.X - n.PinPointOffset.Width + n.Size.Width / 2, p.Y - n.PinPointOffset.Height + n.Size.Height / 2)
                n.Visible = True
                n.Name = UniqueName(n.Name)
                _model.HistoryManager.Record()
                _model.AppendChild(n)
                _view.SelectionList.Clear()
                _view.SelectionList.Add(n)
                _model.Modified = True
                Focus()
            End If
            MyBase.OnDragDrop(e)
        End Sub
    End Class

    ''' <summary>Drag-and-drop payload: a palette symbol.</summary>
    Public Class PaletteSymbolData
        Public Sub New(n As Node)
            Node = n
        End Sub
        Public ReadOnly Property Node As Node
    End Class

    ''' <summary>Small picture of the whole diagram with the visible part framed; clicking or dragging moves the view.</summary>
    Public Class OverviewControl
        Inherits System.Windows.Forms.Control
        Private _diagram As Diagram
        Private ReadOnly _timer As New System.Windows.Forms.Timer With {.Interval = 300}
        Private _lastStamp As Integer = -1
        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
            AddHandler _timer.Tick, Sub(s, e)
                                        If ChangeStamp.Value <> _lastStamp Then _lastStamp = ChangeStamp.Value : Invalidate()
                                    End Sub
        End Sub
        Public Sub New(container As IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            _timer.Start()
        End Sub
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _timer.Dispose()
            MyBase.Dispose(disposing)
        End Sub
        Public Property Diagram As Diagram
            Get
                Return _diagram
            End Get
            Set(value As Diagram)
                _diagram = value
                Invalidate()
            End Set
        End Property
        Public Sub DetachDiagram()
            Diagram = Nothing
        End Sub
        Public Property AutoScroll As Boolean
        Public Property AutoSizeMode As AutoSizeMode
        ''' <summary>Scale and offset that fit the diagram's extent into this control.</summary>
        Private Function Fit(ByRef offset As PointF) As Single
            If _diagram Is Nothing OrElse _diagram.Model Is Nothing Then Return 0
            Dim ext = RectangleF.Union(_diagram.Model.GetExtent(), _diagram.VisibleModelBounds)
            If ext.Width <= 0 OrElse ext.Height <= 0 OrElse Width <= 0 OrElse Height <= 0 Then Return 0
            Dim s = CSng(Math.Min(Width / ext.Width, Height / ext.Height))
            offset = New PointF(-ext.X * s, -ext.Y * s)
            Return s
        End Function
        ''' <summary>The visible part of the diagram, in this control's coordinates.</summary>
        Public Property ViewportBounds As RectangleF
            Get
                Dim off As PointF
                Dim s = Fit(off)
                If s = 0 Then Return New RectangleF(0, 0, Width, Height)
                Dim v = _diagram.VisibleModelBounds
                Return New RectangleF(v.X * s + off.X, v.Y * s + off.Y, v.Width * s, v.Height * s)
            End Get
            Set(value As RectangleF)
                Dim off As PointF
                Dim s = Fit(off)
                If s = 0 Then Return
                _diagram.VisibleModelBounds = New RectangleF((value.X - off.X) / s, (value.Y - off.Y) / s, value.Width / s, value.Height / s)
                Invalidate()
            End Set
        End Property
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g = e.Graphics
            g.ResetClip()
            g.Clear(If(BackColor.IsEmpty, Color.White, BackColor))
            Dim off As PointF
            Dim s = Fit(off)
            If s = 0 Then Return
            Dim state = g.Save()
            g.TranslateTransform(off.X, off.Y)
            g.ScaleTransform(s, s)
            Dim bg = _diagram.Model.BackgroundStyle
            If bg.Type = FillStyleType.Texture AndAlso bg.Texture IsNot Nothing Then g.DrawImage(bg.Texture, New RectangleF(0, 0, bg.Texture.Width, bg.Texture.Height))
            For Each n As Node In _diagram.Model.Nodes
                n.Paint(g, Nothing)
            Next
            g.Restore(state)
            Dim r = ViewportBounds
            Using p As New Pen(Color.Red, 2)
                g.DrawRectangle(p, r.X, r.Y, r.Width, r.Height)
            End Using
            MyBase.OnPaint(e)
        End Sub
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MoveViewportTo(e.Location)
            MyBase.OnMouseDown(e)
        End Sub
        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            If e.Button = MouseButtons.Left Then MoveViewportTo(e.Location)
            MyBase.OnMouseMove(e)
        End Sub
        Private Sub MoveViewportTo(p As Point)
            If _diagram Is Nothing Then Return
            Dim r = ViewportBounds
            ViewportBounds = New RectangleF(p.X - r.Width / 2, p.Y - r.Height / 2, r.Width, r.Height)
        End Sub
    End Class

    ''' <summary>Stack of palettes: each loaded palette file becomes a group bar item showing a PaletteGroupView.</summary>
    Public Class PaletteGroupBar
        Inherits Syncfusion.Windows.Forms.Tools.GroupBar
        Implements ISupportInitialize
        Private ReadOnly _views As New List(Of PaletteGroupView)
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        Public Property EditMode As Boolean
        Public Property PopupClientSize As Size
        Public ReadOnly Property PaletteCount As Integer
            Get
                Return _views.Count
            End Get
        End Property
        Public Function GetPalette(index As Integer) As Syncfusion.Windows.Forms.Diagram.SymbolPalette
            If index < 0 OrElse index >= _views.Count Then Return Nothing
            Return _views(index).Palette
        End Function
        ''' <summary>Reads a palette file (BinaryFormatter of a SymbolPalette; trailing bytes ignored) and shows it; Nothing on failure.</summary>
        Public Function LoadPalette(path As String) As PaletteGroupView
            Dim pal As Syncfusion.Windows.Forms.Diagram.SymbolPalette
            Try
                Using fs As New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.Read)
                    Dim f As New BinaryFormatter() With {.Binder = New LoadedAssemblyBinder()}
                    pal = TryCast(f.Deserialize(fs), Syncfusion.Windows.Forms.Diagram.SymbolPalette)
                End Using
            Catch ex As Exception
                Debug.WriteLine("LoadPalette " & path & ": " & ex.Message)
                Return Nothing
            End Try
            If pal Is Nothing Then Return Nothing
            Return AddPalette(pal)
        End Function
        ''' <summary>Shows a palette as a new group bar item.</summary>
        Public Function AddPalette(pal As Syncfusion.Windows.Forms.Diagram.SymbolPalette) As PaletteGroupView
            Dim v As New PaletteGroupView With {.Palette = pal}
            _views.Add(v)
            Dim item As New Syncfusion.Windows.Forms.Tools.GroupBarItem With {.Text = pal.Name, .Client = v}
            GroupBarItems.Add(item)
            Return v
        End Function
    End Class

    ''' <summary>Shows a palette's symbols as a list of small pictures; a symbol can be dragged onto a diagram.</summary>
    Public Class PaletteGroupView
        Inherits System.Windows.Forms.Control
        Private _palette As Syncfusion.Windows.Forms.Diagram.SymbolPalette
        Private _selected As Integer = -1
        Private _downAt As Point
        Private _downIndex As Integer = -1
        Private ReadOnly _tip As New ToolTip With {.ShowAlways = True}
        Private _scroll As Integer
        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            BackColor = Color.White
        End Sub
        Public Sub New(container As IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        Public Property Palette As Syncfusion.Windows.Forms.Diagram.SymbolPalette
            Get
                Return _palette
            End Get
            Set(value As Syncfusion.Windows.Forms.Diagram.SymbolPalette)
                _palette = value
                Invalidate()
            End Set
        End Property
        ''' <summary>
        ''' FlatLook, FlowView, ImageSpacing, TextSpacing, SelectingItemColor and SmallImageView are
        ''' only stored in this stub; OnPaint always draws one 56-pixel row per symbol whatever they
        ''' hold, unlike the Syncfusion palette view, which changes its layout and look according to
        ''' them.
        ''' </summary>
        Public Property FlatLook As Boolean
        Public Property FlowView As Boolean
        Public Property FlowViewItemTextLength As Integer
        Public Property ImageSpacing As Integer
        Public Property TextSpacing As Integer
        Public Property SelectedItemColor As Color = Color.LightSteelBlue
        Public Property SelectingItemColor As Color
        Public Property ShowFlowViewItemText As Boolean = True
        Public Property ShowToolTips As Boolean
        Public Property SmallImageView As Boolean
        Public ReadOnly Property SelectedNode As Node
            Get
                If _palette Is Nothing OrElse _selected < 0 OrElse _selected >= _palette.Nodes.Count Then Return Nothing
                Return _palette.Nodes(_selected)
            End Get
        End Property
        Private Const ItemHeight As Integer = 56
        Private Function ItemRect(i As Integer) As Rectangle
            Return New Rectangle(0, i * ItemHeight - _scroll, Width, ItemHeight)
        End Function
        Private Function IndexAt(p As Point) As Integer
            If _palette Is Nothing Then Return -1
            Dim i = (p.Y + _scroll) \ ItemHeight
            Return If(i >= 0 AndAlso i < _palette.Nodes.Count, i, -1)
        End Function
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g = e.Graphics
            g.ResetClip()
            g.Clear(BackColor)
            If _palette Is Nothing Then Return
            g.SmoothingMode = SmoothingMode.AntiAlias
            For i = 0 To _palette.Nodes.Count - 1
                Dim r = ItemRect(i)
                If r.Bottom < 0 OrElse r.Top > Height Then Continue For
                Dim n = _palette.Nodes(i)
                If i = _selected Then
                    Using b As New SolidBrush(SelectedItemColor)
                        g.FillRectangle(b, r)
                    End Using
                End If
                Dim icon As New Rectangle(r.X + 4, r.Y + 4, ItemHeight - 8, ItemHeight - 8)
                DrawSymbol(g, n, icon)
                If ShowFlowViewItemText Then
                    Dim text = If(n.Name, "")
                    If FlowViewItemTextLength > 0 AndAlso text.Length > FlowViewItemTextLength Then text = text.Substring(0, FlowViewItemTextLength)
                    TextRenderer.DrawText(g, text, Font, New Rectangle(icon.Right + 4, r.Y, r.Width - icon.Right - 4, r.Height), ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
                End If
            Next
        End Sub
        ''' <summary>Draws a symbol scaled into a box.</summary>
        Friend Shared Sub DrawSymbol(g As Graphics, n As Node, box As Rectangle)
            Dim b = n.BoundingRectangle
            If b.Width <= 0 OrElse b.Height <= 0 Then Return
            Dim s = CSng(Math.Min(box.Width / b.Width, box.Height / b.Height))
            Dim state = g.Save()
            g.TranslateTransform(box.X + (box.Width - b.Width * s) / 2, box.Y + (box.Height - b.Height * s) / 2)
            g.ScaleTransform(s, s)
            g.TranslateTransform(-b.X, -b.Y)
            Dim wasVisible = n.Visible
            Try
                Dim saveVisible = n.IsShown()
                If Not saveVisible Then
                    ' palette symbols that the program hides are still drawn in the palette
                    Dim r = n.Clone()
                    CType(r, Node).Visible = True
                    CType(r, Node).Paint(g, Nothing)
                Else
                    n.Paint(g, Nothing)
                End If
            Finally
                g.Restore(state)
            End Try
        End Sub
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            Focus()
            _downAt = e.Location
            _downIndex = IndexAt(e.Location)
            If _downIndex >= 0 Then _selected = _downIndex : Invalidate()
            MyBase.OnMouseDown(e)
        End Sub
        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If e.Button = MouseButtons.Left AndAlso _downIndex >= 0 AndAlso (Math.Abs(e.X - _downAt.X) > 4 OrElse Math.Abs(e.Y - _downAt.Y) > 4) Then
                Dim n = _palette.Nodes(_downIndex)
                _downIndex = -1
                DoDragDrop(New DataObject(GetType(PaletteSymbolData).FullName, New PaletteSymbolData(n)), DragDropEffects.Copy)
            ElseIf ShowToolTips AndAlso e.Button = MouseButtons.None Then
                Dim i = IndexAt(e.Location)
                Dim text = If(i >= 0, _palette.Nodes(i).Name, Nothing)
                If _tip.GetToolTip(Me) <> text Then _tip.SetToolTip(Me, text)
            End If
        End Sub
        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            _downIndex = -1
            MyBase.OnMouseUp(e)
        End Sub
        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            Dim max = If(_palette Is Nothing, 0, Math.Max(0, _palette.Nodes.Count * ItemHeight - Height))
            _scroll = Math.Max(0, Math.Min(max, _scroll - e.Delta \ 2))
            Invalidate()
            MyBase.OnMouseWheel(e)
        End Sub
    End Class

    Public Class PropertyEditor
        Inherits System.Windows.Forms.Control
        Private ReadOnly _grid As New PropertyGrid With {.Dock = DockStyle.Fill}
        Private _diagram As Diagram
        Public Sub New()
            Controls.Add(_grid)
        End Sub
        Public Sub New(container As IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        ''' <summary>Shows the properties of the diagram's selected node, as the selection changes.</summary>
        Public Property Diagram As Diagram
            Get
                Return _diagram
            End Get
            Set(value As Diagram)
                If _diagram IsNot Nothing Then RemoveHandler _diagram.EventSink.NodeCollectionChanged, AddressOf ShowSelection
                _diagram = value
                If value IsNot Nothing Then AddHandler value.EventSink.NodeCollectionChanged, AddressOf ShowSelection
                ShowSelection(Nothing)
            End Set
        End Property
        Private Sub ShowSelection(e As CollectionExEventArgs)
            Dim n = If(_diagram Is Nothing OrElse _diagram.View.SelectionList.Count = 0, Nothing, _diagram.View.SelectionList(0))
            If _grid.SelectedObject IsNot n Then _grid.SelectedObject = n
        End Sub
    End Class

    ''' <summary>A small dialog with the arrange commands of a diagram.</summary>
    Public Class LayoutDialog
        Inherits System.Windows.Forms.Form
        Public Sub New(diagram As Diagram)
            Text = "Layout"
            FormBorderStyle = FormBorderStyle.FixedToolWindow
            Dim flow As New FlowLayoutPanel With {.Dock = DockStyle.Fill}
            Dim commands As New List(Of KeyValuePair(Of String, Action)) From {
                New KeyValuePair(Of String, Action)("Align left", AddressOf diagram.AlignLeft),
                New KeyValuePair(Of String, Action)("Align center", AddressOf diagram.AlignCenter),
                New KeyValuePair(Of String, Action)("Align right", AddressOf diagram.AlignRight),
                New KeyValuePair(Of String, Action)("Align top", AddressOf diagram.AlignTop),
                New KeyValuePair(Of String, Action)("Align middle", AddressOf diagram.AlignMiddle),
                New KeyValuePair(Of String, Action)("Align bottom", AddressOf diagram.AlignBottom),
                New KeyValuePair(Of String, Action)("Space across", AddressOf diagram.SpaceAcross),
                New KeyValuePair(Of String, Action)("Space down", AddressOf diagram.SpaceDown)}
            For Each c In commands
                Dim cmd = c.Value
                Dim b As New Button With {.Text = c.Key, .Width = 100}
                AddHandler b.Click, Sub(s, e) cmd()
                flow.Controls.Add(b)
            Next
            Controls.Add(flow)
            ClientSize = New Size(220, 150)
        End Sub
    End Class
End Namespace
