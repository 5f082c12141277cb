' Stand-in for the Syncfusion WinForms libraries (not the vendor's code): types and members written from this project's callers.
' Tools controls: plain WinForms controls underneath (ComboBox, TextBox, Panel, SplitContainer, TabControl, TreeView, TrackBar).
Imports System.Drawing.Drawing2D

Namespace Syncfusion.Windows.Forms.Tools
    Public Enum ColorItemState
        None
        Normal
        Selected
    End Enum

    ''' <summary>A combo box; TextBox and ListBox stand for its edit part and its list.</summary>
    Public Class ComboBoxAdv
        Inherits System.Windows.Forms.ComboBox
        Implements ISupportInitialize
        Private ReadOnly _textBox As ComboTextBox
        Private ReadOnly _listBox As ComboListBox
        Public Sub New()
            _textBox = New ComboTextBox(Me)
            _listBox = New ComboListBox(Me)
        End Sub
        Public Property IgnoreThemeBackground As Boolean
        ''' <summary>
        ''' Style is only stored, and the control is drawn as a plain WinForms ComboBox whatever
        ''' value it holds. Syncfusion's ComboBoxAdv instead repaints itself in the chosen visual
        ''' style.
        ''' </summary>
        Public Property Style As Syncfusion.Windows.Forms.VisualStyle
        Public Property AllowNewText As Boolean = True
        ''' <summary>Setting it shows that text (selecting the item that has it).</summary>
        Public Shadows Property SelectedText As String
            Get
                Return Text
            End Get
            Set(value As String)
                SelectText(Me, value)
            End Set
        End Property
        Public ReadOnly Property ListBox As System.Windows.Forms.ListBox
            Get
                Return _listBox
            End Get
        End Property
        Public ReadOnly Property TextBox As System.Windows.Forms.TextBox
            Get
                Return _textBox
            End Get
        End Property
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        ''' <summary>Picking an item of the list raises TextChanged, as .NET's ComboBox does (Mono's does not).</summary>
        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            If DropDownStyle = ComboBoxStyle.DropDownList Then OnTextChanged(EventArgs.Empty)
        End Sub
        Friend Shared Sub SelectText(c As ComboBox, value As String)
            Dim i = If(value Is Nothing, -1, c.FindStringExact(value))
            If i >= 0 Then
                c.SelectedIndex = i
            ElseIf c.DropDownStyle <> ComboBoxStyle.DropDownList Then
                c.Text = value
            End If
        End Sub
        ''' <summary>Edit part: its Text is the combo's text.</summary>
        Private Class ComboTextBox
            Inherits System.Windows.Forms.TextBox
            Private ReadOnly _owner As ComboBox
            Public Sub New(owner As ComboBox)
                _owner = owner
            End Sub
            Public Overrides Property Text As String
                Get
                    Return _owner.Text
                End Get
                Set(value As String)
                    SelectText(_owner, value)
                End Set
            End Property
        End Class
        ''' <summary>List part: its Text selects the item with that text.</summary>
        Private Class ComboListBox
            Inherits System.Windows.Forms.ListBox
            Private ReadOnly _owner As ComboBox
            Public Sub New(owner As ComboBox)
                _owner = owner
            End Sub
            Public Overrides Property Text As String
                Get
                    Return _owner.Text
                End Get
                Set(value As String)
                    SelectText(_owner, value)
                End Set
            End Property
        End Class
    End Class

    ''' <summary>Settings of a ComboBoxAutoComplete; DataSource fills the combo's list and suggestions.</summary>
    Public Class AutoCompleteControl
        Inherits System.Windows.Forms.Control
        Implements ISupportInitialize
        Private _dataSource As Object
        Friend Owner As ComboBoxAutoComplete
        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                If Owner IsNot Nothing Then Owner.FillFrom(value)
            End Set
        End Property
        Public Property AdjustHeightToItemCount As Boolean
        Public Property AllowListDelete As Boolean
        Public Property AutoAddItem As Boolean
        Public Property AutoSerialize As Boolean
        Public Property CategoryName As String
        Public Property ChangeDataManagerPosition As Boolean
        Public Property OverrideCombo As Boolean
        Public Shadows Property ParentForm As Control
        Public Property PreferredHeight As Integer
        Public Property SelectedIndex As Integer
        Public Property SelectedValue As Object
        Public Property ShowCloseButton As Boolean
        Public Property ShowGripper As Boolean
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A combo box suggesting its items while typing.</summary>
    Public Class ComboBoxAutoComplete
        Inherits System.Windows.Forms.ComboBox
        Private ReadOnly _auto As New AutoCompleteControl
        Public Event AutoCompleteItemBrowsed(sender As Object, args As AutoCompleteItemEventArgs)
        Public Event AutoCompleteItemSelected(sender As Object, args As AutoCompleteItemEventArgs)
        Public Sub New()
            _auto.Owner = Me
            AutoCompleteMode = AutoCompleteMode.SuggestAppend
            AutoCompleteSource = AutoCompleteSource.ListItems
        End Sub
        Public ReadOnly Property AutoCompleteControl As AutoCompleteControl
            Get
                Return _auto
            End Get
        End Property
        Public Shadows Property ParentForm As Control
        Public Property UpdateComboSelectionProperties As Boolean
        ''' <summary>Kept, not applied: as in .NET (DrawMode Normal) the rows take the font's height; Mono would draw lower rows without their text.</summary>
        Public Shadows Property ItemHeight As Integer
        Public Property AllowNewText As Boolean = True
        Friend Sub FillFrom(source As Object)
            Dim keep = Text
            BeginUpdate()
            Items.Clear()
            If TypeOf source Is IEnumerable AndAlso Not TypeOf source Is String Then
                For Each o In CType(source, IEnumerable)
                    If o IsNot Nothing Then Items.Add(o)
                Next
            End If
            EndUpdate()
            If DropDownStyle <> ComboBoxStyle.DropDownList Then Text = keep
        End Sub
        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            If SelectedIndex >= 0 Then RaiseEvent AutoCompleteItemBrowsed(Me, New AutoCompleteItemEventArgs(SelectedItem))
        End Sub
        Protected Overrides Sub OnSelectionChangeCommitted(e As EventArgs)
            MyBase.OnSelectionChangeCommitted(e)
            If SelectedIndex >= 0 Then RaiseEvent AutoCompleteItemSelected(Me, New AutoCompleteItemEventArgs(SelectedItem))
        End Sub
        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.Enter Then RaiseEvent AutoCompleteItemSelected(Me, New AutoCompleteItemEventArgs(Text))
        End Sub
    End Class
    Public Class AutoCompleteItemEventArgs
        Inherits EventArgs
        Public Sub New()
        End Sub
        Public Sub New(item As Object)
            Me.Item = item
        End Sub
        Public ReadOnly Property Item As Object
    End Class
    Public Class ContextMenuStripEx
        Inherits System.Windows.Forms.ContextMenuStrip
    End Class

    ''' <summary>Paints a control's background from a BrushInfo (plain colour or two-colour gradient).</summary>
    Friend Module BrushPainter
        Friend Function PaintBrushInfo(g As Graphics, r As Rectangle, b As Syncfusion.Drawing.BrushInfo) As Boolean
            If b Is Nothing OrElse r.Width <= 0 OrElse r.Height <= 0 Then Return False
            If b.Style = Syncfusion.Drawing.GradientStyle.None OrElse b.BackColor = b.ForeColor Then
                Using br As New SolidBrush(b.BackColor)
                    g.FillRectangle(br, r)
                End Using
            Else
                Dim mode = If(b.Style = Syncfusion.Drawing.GradientStyle.Vertical, LinearGradientMode.Vertical, LinearGradientMode.BackwardDiagonal)
                Using br As New LinearGradientBrush(r, b.BackColor, b.ForeColor, mode)
                    g.FillRectangle(br, r)
                End Using
            End If
            Return True
        End Function
    End Module

    Public Class GradientPanel
        Inherits System.Windows.Forms.Panel
        Implements ISupportInitialize
        Private _background As Syncfusion.Drawing.BrushInfo
        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
        End Sub
        Public Property BackgroundColor As Syncfusion.Drawing.BrushInfo
            Get
                Return _background
            End Get
            Set(value As Syncfusion.Drawing.BrushInfo)
                _background = value
                Invalidate()
            End Set
        End Property
        Public Property Border3DStyle As Border3DStyle
        Public Property BorderColor As Color
        Public Property BorderSingle As ButtonBorderStyle
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
            If BackgroundImage IsNot Nothing OrElse Not PaintBrushInfo(e.Graphics, ClientRectangle, _background) Then MyBase.OnPaintBackground(e)
        End Sub
    End Class
    Public Class GradientLabel
        Inherits System.Windows.Forms.Label
        Private _background As Syncfusion.Drawing.BrushInfo
        Public Property BackgroundColor As Syncfusion.Drawing.BrushInfo
            Get
                Return _background
            End Get
            Set(value As Syncfusion.Drawing.BrushInfo)
                _background = value
                Invalidate()
            End Set
        End Property
        Public Property BorderSides As Border3DSide
        Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
            If Not PaintBrushInfo(e.Graphics, ClientRectangle, _background) Then MyBase.OnPaintBackground(e)
        End Sub
        Private _border3D As Border3DStyle = Border3DStyle.Flat
        ''' <summary>The label's border is a 3D border, drawn on the sides BorderSides names (all when none).</summary>
        Public Shadows Property BorderStyle As Border3DStyle
            Get
                Return _border3D
            End Get
            Set(value As Border3DStyle)
                _border3D = value
                Invalidate()
            End Set
        End Property
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            ControlPaint.DrawBorder3D(e.Graphics, ClientRectangle, _border3D, If(BorderSides = 0, Border3DSide.All, BorderSides))
        End Sub
    End Class
    Public Class SplitterPanelAdv
        Inherits GradientPanel
    End Class

    ''' <summary>A SplitContainer whose two panels hold a SplitterPanelAdv each (filling the panel).</summary>
    Public Class SplitContainerAdv
        Inherits System.Windows.Forms.SplitContainer
        Implements ISupportInitialize
        Private ReadOnly _panel1 As New SplitterPanelAdv With {.Dock = DockStyle.Fill}
        Private ReadOnly _panel2 As New SplitterPanelAdv With {.Dock = DockStyle.Fill}
        Private _collapsed As Enums.CollapsedPanel
        Public Sub New()
            MyBase.Panel1.Controls.Add(_panel1)
            MyBase.Panel2.Controls.Add(_panel2)
        End Sub
        ''' <summary>Horizontal (the default) puts Panel1 left of Panel2, Vertical above it: the opposite of SplitContainer.</summary>
        Public Shadows Property Orientation As Orientation
            Get
                Return If(MyBase.Orientation = Orientation.Vertical, Orientation.Horizontal, Orientation.Vertical)
            End Get
            Set(value As Orientation)
                MyBase.Orientation = If(value = Orientation.Vertical, Orientation.Horizontal, Orientation.Vertical)
            End Set
        End Property
        Public Shadows ReadOnly Property Panel1 As SplitterPanelAdv
            Get
                Return _panel1
            End Get
        End Property
        Public Shadows ReadOnly Property Panel2 As SplitterPanelAdv
            Get
                Return _panel2
            End Get
        End Property
        Public Shadows Property FixedPanel As Enums.FixedPanel
            Get
                Return CType(MyBase.FixedPanel, Enums.FixedPanel)
            End Get
            Set(value As Enums.FixedPanel)
                MyBase.FixedPanel = CType(value, System.Windows.Forms.FixedPanel)
            End Set
        End Property
        ''' <summary>Which panel is hidden (None shows both).</summary>
        Public Property CollapsedPanel As Enums.CollapsedPanel
            Get
                Return _collapsed
            End Get
            Set(value As Enums.CollapsedPanel)
                _collapsed = value
                Panel1Collapsed = value = Enums.CollapsedPanel.Panel1
                Panel2Collapsed = value = Enums.CollapsedPanel.Panel2
            End Set
        End Property
        Public Property PanelToBeCollapsed As Enums.CollapsedPanel
        ''' <summary>
        ''' Style, ThemesEnabled and the brush properties below (BackgroundColor, ExpandFill, the
        ''' grip brushes and their hot variants) are only stored. The splitter is drawn by
        ''' SplitContainer as usual, whereas Syncfusion's SplitContainerAdv paints its splitter and
        ''' grip with these brushes.
        ''' </summary>
        Public Property Style As Enums.Style
        Public Property ThemesEnabled As Boolean
        Public Property BackgroundColor As Syncfusion.Drawing.BrushInfo
        Public Property HotBackgroundColor As Syncfusion.Drawing.BrushInfo
        Public Property ExpandFill As Syncfusion.Drawing.BrushInfo
        Public Property HotExpandFill As Syncfusion.Drawing.BrushInfo
        Public Property GripDark As Syncfusion.Drawing.BrushInfo
        Public Property GripLight As Syncfusion.Drawing.BrushInfo
        Public Property HotGripDark As Syncfusion.Drawing.BrushInfo
        Public Property HotGripLight As Syncfusion.Drawing.BrushInfo
        Public Shadows Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Shadows Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A tab page; TabEnabled = False makes its tab unselectable.</summary>
    Public Class TabPageAdv
        Inherits System.Windows.Forms.TabPage
        Private _tabEnabled As Boolean = True
        Public Property TabEnabled As Boolean
            Get
                Return _tabEnabled
            End Get
            Set(value As Boolean)
                _tabEnabled = value
                If Parent IsNot Nothing Then Parent.Invalidate()
            End Set
        End Property
        Public Property TabFont As Font
        Public Property ThemesEnabled As Boolean
    End Class
    Public Class TabPageAdvCollection
        Inherits CollectionBase
        Private ReadOnly _owner As TabControl
        Public Sub New()
        End Sub
        Friend Sub New(owner As TabControl)
            _owner = owner
        End Sub
        Private Function Pages() As List(Of TabPageAdv)
            If _owner Is Nothing Then Return InnerList.Cast(Of TabPageAdv)().ToList()
            Return _owner.TabPages.OfType(Of TabPageAdv)().ToList()
        End Function
        Default Public ReadOnly Property Item(index As Integer) As TabPageAdv
            Get
                Return Pages()(index)
            End Get
        End Property
        Public Shadows ReadOnly Property Count As Integer
            Get
                Return Pages().Count
            End Get
        End Property
        Public Sub Add(page As TabPageAdv)
            If _owner Is Nothing Then InnerList.Add(page) Else _owner.TabPages.Add(page)
        End Sub
        Public Shadows Function GetEnumerator() As IEnumerator
            Return Pages().GetEnumerator()
        End Function
    End Class
    Public Class TabControlAdv
        Inherits System.Windows.Forms.TabControl
        Implements ISupportInitialize
        Private ReadOnly _pages As TabPageAdvCollection
        Public Sub New()
            _pages = New TabPageAdvCollection(Me)
        End Sub
        Public Shadows ReadOnly Property TabPages As TabPageAdvCollection
            Get
                Return _pages
            End Get
        End Property
        ''' <summary>
        ''' ActiveTabFont, TabGap, TabPanelBackColor and TabStyle are only stored, so the tabs look
        ''' like those of a plain TabControl. In Syncfusion's TabControlAdv, a renderer type such as
        ''' TabRendererOffice2007 assigned to TabStyle changes how the tabs are drawn.
        ''' </summary>
        Public Property ActiveTabFont As Font
        Public Property BorderStyle As BorderStyle
        Public Property FocusOnTabClick As Boolean
        Public Property TabGap As Integer
        Public Property TabPanelBackColor As Color
        Public Property TabStyle As Type
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Protected Overrides Sub OnSelecting(e As TabControlCancelEventArgs)
            Dim p = TryCast(e.TabPage, TabPageAdv)
            If p IsNot Nothing AndAlso Not p.TabEnabled Then e.Cancel = True
            MyBase.OnSelecting(e)
        End Sub
    End Class
    Public Class TabRendererOffice2007
    End Class
    Public Class TextBoxExt
        Inherits System.Windows.Forms.TextBox
        Implements ISupportInitialize
        Public Property OverflowIndicatorToolTipText As String
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A track bar whose Value is kept within Minimum..Maximum.</summary>
    Public Class TrackBarEx
        Inherits System.Windows.Forms.TrackBar
        Public Sub New(min As Integer, max As Integer)
            Minimum = min
            Maximum = max
            TickStyle = TickStyle.None
        End Sub
        Public Shadows Property Value As Integer
            Get
                Return MyBase.Value
            End Get
            Set(value As Integer)
                MyBase.Value = Math.Max(Minimum, Math.Min(Maximum, value))
            End Set
        End Property
        Public Property TimerInterval As Integer
    End Class

    ''' <summary>Holds task boxes stacked from the top.</summary>
    Public Class XPTaskBar
        Inherits System.Windows.Forms.Panel
        Implements ISupportInitialize
        Public Sub New()
            AutoScroll = True
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            e.Control.Dock = DockStyle.Top
            e.Control.SendToBack()
            MyBase.OnControlAdded(e)
        End Sub
    End Class

    ''' <summary>A box with a header (its Text); clicking the header collapses or expands it.</summary>
    Public Class XPTaskBarBox
        Inherits System.Windows.Forms.Panel
        Private Const HeaderHeight As Integer = 24
        Private _collapsed As Boolean
        Private _expandedHeight As Integer
        Public Event BeforeAnimation As EventHandler
        Public Event ItemClick(sender As Object, e As XPTaskBarItemClickArgs)
        Public Event CollapsedStateChanged As EventHandler
        Public Sub New()
            Padding = New Padding(0, HeaderHeight, 0, 0)
            SetStyle(ControlStyles.ResizeRedraw, True)
        End Sub
        Public Property HeaderBackColor As Color = Color.FromArgb(228, 237, 248)
        Public Property HeaderForeColor As Color = Color.Black
        Public Property HeaderFont As Font
        Public Property HeaderImageIndex As Integer
        Public Property HeaderTextAlign As StringAlignment
        Public Property HitTaskBoxArea As Boolean
        Public Property ItemBackColor As Color
        Public Property PreferredChildPanelHeight As Integer
        Public Property PropagateBackColorToItems As Boolean
        Public Property ShowCollapseButton As Boolean = True
        Public Property DrawFocusRect As Boolean
        Public Property FocusOnClick As Boolean
        Private Property Collapsed As Boolean
            Get
                Return _collapsed
            End Get
            Set(value As Boolean)
                If value = _collapsed Then Return
                ' The height changes at once with no animation, even though BeforeAnimation is
                ' still raised first. Syncfusion's XPTaskBarBox animates collapsing and expanding.
                RaiseEvent BeforeAnimation(Me, EventArgs.Empty)
                _collapsed = value
                If value Then
                    _expandedHeight = Height
                    Height = HeaderHeight
                Else
                    Height = Math.Max(HeaderHeight, If(_expandedHeight > 0, _expandedHeight, HeaderHeight + PreferredChildPanelHeight))
                End If
                RaiseEvent CollapsedStateChanged(Me, EventArgs.Empty)
            End Set
        End Property
        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim r As New Rectangle(0, 0, Width, HeaderHeight)
            Using b As New SolidBrush(HeaderBackColor), fb As New SolidBrush(HeaderForeColor),
                  sf As New StringFormat With {.Alignment = HeaderTextAlign, .LineAlignment = StringAlignment.Center}
                e.Graphics.FillRectangle(b, r)
                e.Graphics.DrawString(Text, If(HeaderFont, Font), fb, New RectangleF(4, 0, Width - 8, HeaderHeight), sf)
            End Using
        End Sub
        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            If e.Y < HeaderHeight AndAlso ShowCollapseButton Then
                Collapsed = Not Collapsed
            ElseIf e.Y >= HeaderHeight Then
                ' The event args carry no item, and any click below the header raises ItemClick,
                ' even where no item lies. Syncfusion's XPTaskBarItemClickArgs identifies the
                ' clicked task item.
                RaiseEvent ItemClick(Me, New XPTaskBarItemClickArgs())
            End If
        End Sub
    End Class
    Public Class XPTaskBarItemClickArgs
        Inherits EventArgs
    End Class
    ''' <summary>Stack of items: a header button per item, the selected item's client control fills the rest.</summary>
    Public Class GroupBar
        Inherits System.Windows.Forms.Control
        Private ReadOnly _items As GroupBarItemCollection
        Private _selected As GroupBarItem
        Public Sub New()
            _items = New GroupBarItemCollection(Me)
        End Sub
        Public ReadOnly Property GroupBarItems As GroupBarItemCollection
            Get
                Return _items
            End Get
        End Property
        Public Property SelectedItem As Integer
            Get
                Return _items.IndexOf(_selected)
            End Get
            Set(value As Integer)
                If value >= 0 AndAlso value < _items.Count Then _selected = _items(value) : LayoutItems()
            End Set
        End Property
        Friend Sub LayoutItems()
            If _selected Is Nothing AndAlso _items.Count > 0 Then _selected = _items(0)
            SuspendLayout()
            Controls.Clear()
            ' docked controls are laid out from the last added: add bottom headers, the client, then top headers
            Dim index = _items.IndexOf(_selected)
            For i = _items.Count - 1 To index + 1 Step -1
                Controls.Add(_items(i).Header)
                _items(i).Header.Dock = DockStyle.Bottom
            Next
            If _selected IsNot Nothing AndAlso _selected.Client IsNot Nothing Then
                _selected.Client.Dock = DockStyle.Fill
                Controls.Add(_selected.Client)
                _selected.Client.BringToFront()
            End If
            For i = index To 0 Step -1
                If i < 0 Then Exit For
                Controls.Add(_items(i).Header)
                _items(i).Header.Dock = DockStyle.Top
                _items(i).Header.SendToBack()
            Next
            ResumeLayout()
        End Sub
        Friend Sub Select_(item As GroupBarItem)
            _selected = item
            LayoutItems()
        End Sub
        Public Class GroupBarItemCollection
            Inherits CollectionBase
            Private ReadOnly _bar As GroupBar
            Public Sub New()
            End Sub
            Friend Sub New(bar As GroupBar)
                _bar = bar
            End Sub
            Public Function IndexOf(item As GroupBarItem) As Integer
                Return List.IndexOf(item)
            End Function
            Public Function Add(item As GroupBarItem) As Integer
                Return List.Add(item)
            End Function
            Public Sub AddRange(items As GroupBarItem())
                For Each i In items : List.Add(i) : Next
            End Sub
            Default Public ReadOnly Property Item(index As Integer) As GroupBarItem
                Get
                    Return CType(List(index), GroupBarItem)
                End Get
            End Property
            Protected Overrides Sub OnInsertComplete(index As Integer, value As Object)
                Dim item = CType(value, GroupBarItem)
                item._bar = _bar
                If _bar IsNot Nothing Then _bar.LayoutItems()
            End Sub
            Protected Overrides Sub OnRemoveComplete(index As Integer, value As Object)
                If _bar IsNot Nothing Then _bar.LayoutItems()
            End Sub
        End Class
    End Class
    Public Class GroupBarItem
        Inherits Component
        Friend _bar As GroupBar
        Private _client As Control
        Friend ReadOnly Header As New Button With {.Height = 24, .FlatStyle = FlatStyle.Flat, .TextAlign = ContentAlignment.MiddleLeft}
        Public Sub New()
            AddHandler Header.Click, Sub(s, e)
                                         If _bar IsNot Nothing Then _bar.Select_(Me)
                                     End Sub
        End Sub
        Public Property Text As String
            Get
                Return Header.Text
            End Get
            Set(value As String)
                Header.Text = value
            End Set
        End Property
        Public Property Client As Control
            Get
                Return _client
            End Get
            Set(value As Control)
                _client = value
                If _bar IsNot Nothing Then _bar.LayoutItems()
            End Set
        End Property
        Public Property BackColor As Color
            Get
                Return Header.BackColor
            End Get
            Set(value As Color)
                Header.BackColor = value
            End Set
        End Property
        Public Property ForeColor As Color
            Get
                Return Header.ForeColor
            End Get
            Set(value As Color)
                Header.ForeColor = value
            End Set
        End Property
        Public Property Font As Font
            Get
                Return Header.Font
            End Get
            Set(value As Font)
                If value IsNot Nothing Then Header.Font = value
            End Set
        End Property
        ''' <summary>
        ''' Icon is only stored and never shown on the header button. Syncfusion's GroupBar draws an
        ''' item's icon in its header.
        ''' </summary>
        Public Property Icon As Icon
    End Class
    Public Class ColorGroup
        Public Property Name As String
        Public Property Visible As Boolean = True
        Public Property IsSubItemsVisible As Boolean
    End Class
    Public Class ColorItem
        Public Sub New()
        End Sub
        Public Sub New(c As Color)
            Color = c
        End Sub
        Public Property Color As Color
        Public Property State As ColorItemState
    End Class

    ''' <summary>A plain colour picker: a grid of colour swatches; clicking one selects it and raises Picked.</summary>
    Public Class ColorPickerUIAdv
        Inherits System.Windows.Forms.Control
        Private Shared ReadOnly Swatches As Color() = {
            Color.White, Color.Black, Color.Gray, Color.Silver, Color.Red, Color.DarkRed, Color.Orange, Color.Brown,
            Color.Yellow, Color.Gold, Color.Lime, Color.Green, Color.Cyan, Color.Teal, Color.Blue, Color.Navy,
            Color.Magenta, Color.Purple, Color.Pink, Color.LightBlue, Color.LightGreen, Color.LightYellow, Color.Beige, Color.Transparent}
        Private Const Columns As Integer = 8
        Private _itemSize As New Size(16, 16)
        Public Event Picked(sender As Object, args As ColorPickedEventArgs)
        Public Sub New()
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            BackColor = SystemColors.Control
        End Sub
        Public Property ColorItemSize As Size
            Get
                Return _itemSize
            End Get
            Set(value As Size)
                If value.Width > 0 AndAlso value.Height > 0 Then _itemSize = value
                Invalidate()
            End Set
        End Property
        Public Property SelectedColor As Color
        Public Property SelectedItem As ColorItem
        ''' <summary>
        ''' The three colour groups are only held: their Name, Visible and IsSubItemsVisible
        ''' settings have no effect. OnPaint always draws the same fixed grid of Swatches (24
        ''' colours in 8 columns), while Syncfusion's ColorPickerUIAdv lays its colours out by these
        ''' groups.
        ''' </summary>
        Public ReadOnly Property RecentGroup As New ColorGroup
        Public ReadOnly Property StandardGroup As New ColorGroup
        Public ReadOnly Property ThemeGroup As New ColorGroup
        Private Function SwatchRect(i As Integer) As Rectangle
            Return New Rectangle(4 + (i Mod Columns) * (_itemSize.Width + 4), 4 + (i \ Columns) * (_itemSize.Height + 4), _itemSize.Width, _itemSize.Height)
        End Function
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            For i = 0 To Swatches.Length - 1
                Dim r = SwatchRect(i)
                Using b As New SolidBrush(Swatches(i))
                    e.Graphics.FillRectangle(b, r)
                End Using
                e.Graphics.DrawRectangle(If(Swatches(i) = SelectedColor, Pens.Red, Pens.DimGray), r)
            Next
        End Sub
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            For i = 0 To Swatches.Length - 1
                If SwatchRect(i).Contains(e.Location) Then
                    SelectedColor = Swatches(i)
                    SelectedItem = New ColorItem(Swatches(i)) With {.State = ColorItemState.Selected}
                    Invalidate()
                    RaiseEvent Picked(Me, New ColorPickedEventArgs(Swatches(i)))
                    Return
                End If
            Next
        End Sub
        Public Class ColorPickedEventArgs
            Inherits EventArgs
            Public Sub New()
            End Sub
            Public Sub New(c As Color)
                Color = c
            End Sub
            Public ReadOnly Property Color As Color
        End Class
    End Class

    Public Class TreeNodeAdvCollection
        Inherits CollectionBase
        Private ReadOnly _nodes As TreeNodeCollection
        Public Sub New()
        End Sub
        Friend Sub New(nodes As TreeNodeCollection)
            _nodes = nodes
        End Sub
        Public Function Add(n As TreeNodeAdv) As Integer
            If _nodes Is Nothing Then Return List.Add(n)
            Return _nodes.Add(n)
        End Function
        Public Shadows Sub Clear()
            If _nodes Is Nothing Then List.Clear() Else _nodes.Clear()
        End Sub
        Public Shadows ReadOnly Property Count As Integer
            Get
                Return If(_nodes Is Nothing, List.Count, _nodes.Count)
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As TreeNodeAdv
            Get
                Return CType(If(_nodes Is Nothing, List(index), _nodes(index)), TreeNodeAdv)
            End Get
        End Property
        Public Shadows Function GetEnumerator() As IEnumerator
            If _nodes Is Nothing Then Return InnerList.ToArray().GetEnumerator()
            Return _nodes.Cast(Of TreeNode)().ToArray().GetEnumerator()
        End Function
    End Class

    ''' <summary>A tree view of TreeNodeAdv nodes; clicking a node that shows an option button options it (one per sibling group).</summary>
    Public Class TreeViewAdv
        Inherits System.Windows.Forms.TreeView
        Private ReadOnly _nodes As TreeNodeAdvCollection
        Public Sub New()
            _nodes = New TreeNodeAdvCollection(MyBase.Nodes)
            HideSelection = False
        End Sub
        Public Shadows ReadOnly Property Nodes As TreeNodeAdvCollection
            Get
                Return _nodes
            End Get
        End Property
        Public Shadows Property SelectedNode As TreeNodeAdv
            Get
                Return TryCast(MyBase.SelectedNode, TreeNodeAdv)
            End Get
            Set(value As TreeNodeAdv)
                MyBase.SelectedNode = value
            End Set
        End Property
        ''' <summary>The last node shown when every expanded node is open.</summary>
        Public ReadOnly Property LastVisibleNode As TreeNodeAdv
            Get
                If MyBase.Nodes.Count = 0 Then Return Nothing
                Dim n = MyBase.Nodes(MyBase.Nodes.Count - 1)
                While n.IsExpanded AndAlso n.Nodes.Count > 0
                    n = n.Nodes(n.Nodes.Count - 1)
                End While
                Return TryCast(n, TreeNodeAdv)
            End Get
        End Property
        Protected Overrides Sub OnBeforeSelect(e As TreeViewCancelEventArgs)
            Dim n = TryCast(e.Node, TreeNodeAdv)
            If n IsNot Nothing AndAlso Not n.Enabled Then e.Cancel = True
            MyBase.OnBeforeSelect(e)
        End Sub
        Protected Overrides Sub OnNodeMouseClick(e As TreeNodeMouseClickEventArgs)
            Dim n = TryCast(e.Node, TreeNodeAdv)
            If n IsNot Nothing AndAlso n.Enabled AndAlso n.ShowOptionButton AndAlso e.Button = MouseButtons.Left Then n.Optioned = True
            MyBase.OnNodeMouseClick(e)
        End Sub
    End Class

    Public Class TreeNodeAdv
        Inherits System.Windows.Forms.TreeNode
        Private _nodes As TreeNodeAdvCollection
        Private _optioned As Boolean
        Private _enabled As Boolean = True
        Private _showOption As Boolean = True
        Public Sub New()
        End Sub
        Public Sub New(text As String)
            MyBase.New(text)
        End Sub
        Public Shadows ReadOnly Property Nodes As TreeNodeAdvCollection
            Get
                If _nodes Is Nothing Then _nodes = New TreeNodeAdvCollection(MyBase.Nodes)
                Return _nodes
            End Get
        End Property
        ''' <summary>Option (radio) state: optioning a node clears its siblings'. Shown in bold.</summary>
        Public Property Optioned As Boolean
            Get
                Return _optioned
            End Get
            Set(value As Boolean)
                _optioned = value
                If value Then
                    Dim siblings As TreeNodeCollection = If(Parent IsNot Nothing, Parent.Nodes, If(TreeView IsNot Nothing, TreeView.Nodes, Nothing))
                    If siblings IsNot Nothing Then
                        For Each s As TreeNode In siblings
                            Dim a = TryCast(s, TreeNodeAdv)
                            If a IsNot Nothing AndAlso a IsNot Me AndAlso a._optioned Then a._optioned = False : a.UpdateLook()
                        Next
                    End If
                End If
                UpdateLook()
            End Set
        End Property
        ''' <summary>
        ''' No option button is drawn here. This flag only decides whether a left click in
        ''' TreeViewAdv.OnNodeMouseClick options the node, and an optioned node shows only as bold
        ''' text. Syncfusion's TreeViewAdv paints a radio button beside such a node.
        ''' </summary>
        Public Property ShowOptionButton As Boolean
            Get
                Return _showOption
            End Get
            Set(value As Boolean)
                _showOption = value
            End Set
        End Property
        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                UpdateLook()
            End Set
        End Property
        Public Property Expanded As Boolean
            Get
                Return IsExpanded
            End Get
            Set(value As Boolean)
                If value Then Expand() Else Collapse()
            End Set
        End Property
        Private Sub UpdateLook()
            ForeColor = If(_enabled, Color.Empty, SystemColors.GrayText)
            If TreeView IsNot Nothing Then
                NodeFont = If(_optioned, New Font(TreeView.Font, FontStyle.Bold), Nothing)
            End If
        End Sub
    End Class
End Namespace
Namespace Syncfusion.Windows.Forms.Tools.Enums
    Public Enum FixedPanel
        None
        Panel1
        Panel2
    End Enum
    Public Enum CollapsedPanel
        None
        Panel1
        Panel2
    End Enum
    Public Enum Style
        [Default]
        OneNote2007
    End Enum
End Namespace
