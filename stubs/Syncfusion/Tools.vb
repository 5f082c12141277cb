' Stand-in for the Syncfusion WinForms libraries (not the vendor's code): types and members written from this project's callers.
Namespace Syncfusion.Windows.Forms.Tools
    Public Enum ColorItemState
        None
        Normal
    End Enum
    Public Class ComboBoxAdv
        Inherits System.Windows.Forms.Control
        Implements ISupportInitialize
        Public Event SelectedValueChanged As EventHandler
        Public Property DataSource As Object
        Public Property DropDownStyle As ComboBoxStyle
        Public Property IgnoreThemeBackground As Boolean
        Public Property Style As Syncfusion.Windows.Forms.VisualStyle
        Public Property AllowNewText As Boolean
        Public Property SelectedText As String
        Public ReadOnly Property Items As New ArrayList
        Public ReadOnly Property ListBox As New System.Windows.Forms.ListBox
        Public ReadOnly Property TextBox As New System.Windows.Forms.TextBox
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
    Public Class AutoCompleteControl
        Inherits System.Windows.Forms.Control
        Implements ISupportInitialize
        Public Property DataSource As Object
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
    Public Class ComboBoxAutoComplete
        Inherits System.Windows.Forms.ComboBox
        Public Event AutoCompleteItemBrowsed(sender As Object, args As AutoCompleteItemEventArgs)
        Public Event AutoCompleteItemSelected(sender As Object, args As AutoCompleteItemEventArgs)
        Public ReadOnly Property AutoCompleteControl As New AutoCompleteControl
        Public Shadows Property ParentForm As Control
        Public Property UpdateComboSelectionProperties As Boolean
        Public Property AllowNewText As Boolean
    End Class
    Public Class AutoCompleteItemEventArgs
        Inherits EventArgs
    End Class
    Public Class ContextMenuStripEx
        Inherits System.Windows.Forms.ContextMenuStrip
    End Class
    Public Class GradientPanel
        Inherits System.Windows.Forms.Panel
        Implements ISupportInitialize
        Public Property BackgroundColor As Syncfusion.Drawing.BrushInfo
        Public Property Border3DStyle As Border3DStyle
        Public Property BorderColor As Color
        Public Property BorderSingle As ButtonBorderStyle
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
    Public Class GradientLabel
        Inherits System.Windows.Forms.Label
        Public Property BackgroundColor As Syncfusion.Drawing.BrushInfo
        Public Property BorderSides As Border3DSide
    End Class
    Public Class SplitterPanelAdv
        Inherits GradientPanel
    End Class
    Public Class SplitContainerAdv
        Inherits System.Windows.Forms.Control
        Implements ISupportInitialize
        Public ReadOnly Property Panel1 As New SplitterPanelAdv
        Public ReadOnly Property Panel2 As New SplitterPanelAdv
        Public Property SplitterDistance As Integer
        Public Property Orientation As Orientation
        Public Property FixedPanel As Enums.FixedPanel
        Public Property CollapsedPanel As Enums.CollapsedPanel
        Public Property PanelToBeCollapsed As Enums.CollapsedPanel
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
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
    Public Class TabPageAdv
        Inherits System.Windows.Forms.Panel
        Public Property TabEnabled As Boolean = True
        Public Property TabFont As Font
        Public Property ThemesEnabled As Boolean
        Public Property ImageIndex As Integer
    End Class
    Public Class TabPageAdvCollection
        Inherits CollectionBase
        Default Public ReadOnly Property Item(index As Integer) As TabPageAdv
            Get
                Return CType(List(index), TabPageAdv)
            End Get
        End Property
    End Class
    Public Class TabControlAdv
        Inherits System.Windows.Forms.Control
        Implements ISupportInitialize
        Public ReadOnly Property TabPages As New TabPageAdvCollection
        Public Property ActiveTabFont As Font
        Public Property BorderStyle As BorderStyle
        Public Property FocusOnTabClick As Boolean
        Public Property TabGap As Integer
        Public Property TabPanelBackColor As Color
        Public Property TabStyle As Type
        Public Property ImageList As ImageList
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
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
    Public Class TrackBarEx
        Inherits System.Windows.Forms.Control
        Public Sub New(min As Integer, max As Integer)
        End Sub
        Public Property Value As Integer
        Public Property SmallChange As Integer
        Public Property TimerInterval As Integer
    End Class
    Public Class XPTaskBar
        Inherits System.Windows.Forms.Control
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
    Public Class XPTaskBarBox
        Inherits System.Windows.Forms.Control
        Public Event BeforeAnimation As EventHandler
        Public Event ItemClick(sender As Object, e As XPTaskBarItemClickArgs)
        Public Event CollapsedStateChanged As EventHandler
        Public Property HeaderBackColor As Color
        Public Property HeaderForeColor As Color
        Public Property HeaderFont As Font
        Public Property HeaderImageIndex As Integer
        Public Property HeaderTextAlign As StringAlignment
        Public Property HitTaskBoxArea As Boolean
        Public Property ItemBackColor As Color
        Public Property PreferredChildPanelHeight As Integer
        Public Property PropagateBackColorToItems As Boolean
        Public Property ShowCollapseButton As Boolean
        Public Property DrawFocusRect As Boolean
        Public Property FocusOnClick As Boolean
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
        Public Property ForeColor As Color
        Public Property Font As Font
        Public Property Icon As Icon
    End Class
    Public Class ColorGroup
        Public Property Name As String
        Public Property Visible As Boolean
        Public Property IsSubItemsVisible As Boolean
    End Class
    Public Class ColorItem
        Public Property Color As Color
        Public Property State As ColorItemState
    End Class
    Public Class ColorPickerUIAdv
        Inherits System.Windows.Forms.Control
        Public Event Picked(sender As Object, args As ColorPickedEventArgs)
        Public Property ColorItemSize As Size
        Public Property SelectedColor As Color
        Public Property SelectedItem As ColorItem
        Public ReadOnly Property RecentGroup As New ColorGroup
        Public ReadOnly Property StandardGroup As New ColorGroup
        Public ReadOnly Property ThemeGroup As New ColorGroup
        Public Class ColorPickedEventArgs
            Inherits EventArgs
        End Class
    End Class
    Public Class TreeNodeAdvCollection
        Inherits CollectionBase
        Public Function Add(n As TreeNodeAdv) As Integer
            Return List.Add(n)
        End Function
    End Class
    Public Class TreeViewAdv
        Inherits System.Windows.Forms.Control
        Public ReadOnly Property Nodes As New TreeNodeAdvCollection
        Public Property SelectedNode As TreeNodeAdv
        Public ReadOnly Property LastVisibleNode As TreeNodeAdv
    End Class
    Public Class TreeNodeAdv
        Public Sub New()
        End Sub
        Public Property Text As String
        Public Property Tag As Object
        Public Property Optioned As Boolean
        Public Property Checked As Boolean
        Public Property Enabled As Boolean = True
        Public Property Expanded As Boolean
        Public Property ShowOptionButton As Boolean
        Public ReadOnly Property Nodes As New TreeNodeAdvCollection
        Public Sub Expand()
            Expanded = True
        End Sub
    End Class
End Namespace
Namespace Syncfusion.Windows.Forms.Tools.Enums
    Public Enum FixedPanel
        None
        Panel1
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
