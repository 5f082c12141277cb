' Stand-in for the Syncfusion WinForms libraries (not the vendor's code): types and members written from this project's callers.
' Menus and tool bars: bar managers show their bars as a MenuStrip, ToolStrips and a StatusStrip on the form; items raise Click.
Namespace Syncfusion.Windows.Forms.Tools.XPMenus
    <Flags>
    Public Enum BarStyle
        None = 0
        Visible = 1
        DrawDragBorder = 2
        Flat = 4
        ShowCaptionInCustDialog = 8
        StatusBar = 16
    End Enum
    Public Enum PaintStyle
        [Default]
        ImageAndTextOnlyWhenDocked
    End Enum
    Public Class BarItemCollection
        Inherits ArrayList
    End Class
    Public Class BarCollection
        Inherits ArrayList
    End Class

    ''' <summary>A command; shown as a menu item or tool bar button. Its state is kept in step with every strip item made for it.</summary>
    Public Class BarItem
        Inherits Component
        Private _text As String
        Private _tooltip As String
        Private _visible As Boolean = True
        Private _enabled As Boolean = True
        Private _checked As Boolean
        Private _font As Font
        Friend ReadOnly Views As New List(Of ToolStripItem)
        Public Event Click As EventHandler
        Public Event BeforePopupItemPaint(sender As Object, e As PopupItemPaintEventArgs)
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
                For Each v In Views : ShowCaption(v) : Next
            End Set
        End Property
        Public Property Tooltip As String
            Get
                Return _tooltip
            End Get
            Set(value As String)
                _tooltip = value
                For Each v In Views : v.ToolTipText = value : Next
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                For Each v In Views : v.Visible = value : Next
            End Set
        End Property
        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                For Each v In Views : v.Enabled = value : Next
            End Set
        End Property
        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                _checked = value
                For Each v In Views
                    If TypeOf v Is ToolStripMenuItem Then CType(v, ToolStripMenuItem).Checked = value
                    If TypeOf v Is ToolStripButton Then CType(v, ToolStripButton).Checked = value
                Next
            End Set
        End Property
        Public Property CustomTextFont As Font
            Get
                Return _font
            End Get
            Set(value As Font)
                _font = value
                If value IsNot Nothing Then
                    For Each v In Views : v.Font = value : Next
                End If
            End Set
        End Property
        Public Property ID As String
        Public Property CategoryIndex As Integer
        Public Property ImageIndex As Integer = -1
        Public Property ImageList As ImageList
        Public Property ImageSize As Size
        Public Property PaintStyle As PaintStyle
        Public Property Shortcut As Shortcut
        Public Property Customizable As Boolean = True
        Public Property CustomNormalTextColor As Color
        Public Property Tag As Object
        ''' <summary>Raises Click, as when the user picks the item.</summary>
        Public Sub PerformClick()
            If _enabled Then RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
        Protected Sub RaiseBeforePopupItemPaint()
            RaiseEvent BeforePopupItemPaint(Me, New PopupItemPaintEventArgs())
        End Sub
        ' A box shows its value: the caption goes on menu items, buttons and labels only.
        Private Sub ShowCaption(v As ToolStripItem)
            If Not TypeOf v Is ToolStripControlHost Then v.Text = If(_text, "")
        End Sub
        Friend Function ItemImage() As Image
            Try
                If ImageList IsNot Nothing AndAlso ImageIndex >= 0 AndAlso ImageIndex < ImageList.Images.Count Then Return ImageList.Images(ImageIndex)
            Catch ex As Exception
            End Try
            Return Nothing
        End Function
        ''' <summary>Makes a strip item for this command, in a menu or on a tool bar.</summary>
        Friend Overridable Function CreateView(inMenu As Boolean) As ToolStripItem
            Dim v As ToolStripItem
            If inMenu Then
                Dim mi As New ToolStripMenuItem With {.Checked = _checked}
                Try
                    If Shortcut <> Shortcut.None Then mi.ShortcutKeys = CType(Shortcut, Keys)
                Catch ex As Exception
                End Try
                v = mi
            Else
                v = New ToolStripButton With {.Checked = _checked, .DisplayStyle = ToolStripItemDisplayStyle.ImageAndText}
            End If
            AddHandler v.Click, Sub(s, e) PerformClick()
            Return Attach(v)
        End Function
        Friend Function Attach(v As ToolStripItem) As ToolStripItem
            ShowCaption(v)
            v.ToolTipText = _tooltip
            v.Visible = _visible
            v.Enabled = _enabled
            v.Image = ItemImage()
            If _font IsNot Nothing Then v.Font = _font
            v.Tag = Me
            Views.Add(v)
            AddHandler v.Disposed, Sub(s, e) Views.Remove(v)
            Return v
        End Function
    End Class

    ''' <summary>A sub-menu; its Items are read each time it opens.</summary>
    Public Class ParentBarItem
        Inherits BarItem
        Public Event BeforePopup As CancelEventHandler
        Public ReadOnly Property Items As New BarItemCollection
        Public ReadOnly Property SeparatorIndices As New ArrayList
        Public Property Style As Syncfusion.Windows.Forms.VisualStyle
        Friend Function RaiseBeforePopup() As Boolean
            Dim e As New CancelEventArgs()
            RaiseEvent BeforePopup(Me, e)
            Return Not e.Cancel
        End Function
        Friend Overrides Function CreateView(inMenu As Boolean) As ToolStripItem
            Dim v As ToolStripDropDownItem
            If inMenu Then v = New ToolStripMenuItem() Else v = New ToolStripDropDownButton()
            FillItems(v.DropDownItems, Items, SeparatorIndices)
            If v.DropDownItems.Count = 0 Then v.DropDownItems.Add(New ToolStripSeparator())
            AddHandler v.DropDownOpening, Sub(s, e)
                                              RaiseBeforePopup()
                                              FillItems(v.DropDownItems, Items, SeparatorIndices)
                                          End Sub
            AddHandler v.Click, Sub(s, e) PerformClick()
            Return Attach(v)
        End Function
        ''' <summary>Fills a strip item list with views of bar items, separators before the listed indices.</summary>
        Friend Shared Sub FillItems(target As ToolStripItemCollection, items As IList, separators As ArrayList)
            Dim old = target.Cast(Of ToolStripItem)().ToList()
            target.Clear()
            For Each o In old : o.Dispose() : Next
            For i = 0 To items.Count - 1
                Dim bi = TryCast(items(i), BarItem)
                If bi Is Nothing Then Continue For
                If i > 0 AndAlso separators IsNot Nothing AndAlso separators.Contains(i) Then target.Add(New ToolStripSeparator())
                target.Add(bi.CreateView(True))
            Next
        End Sub
    End Class
    Public Class StaticBarItem
        Inherits BarItem
        Friend Overrides Function CreateView(inMenu As Boolean) As ToolStripItem
            If inMenu Then Return MyBase.CreateView(inMenu)
            Return Attach(New ToolStripLabel() With {.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText})
        End Function
    End Class

    ''' <summary>An edit box on a tool bar; TextBoxValue is its text.</summary>
    Public Class TextBoxBarItem
        Inherits BarItem
        Private _value As String
        Public Property MinWidth As Integer
        Public Property TextBoxValue As String
            Get
                Return _value
            End Get
            Set(value As String)
                _value = value
                ShowValue()
            End Set
        End Property
        ' Takes the value the user gave in a box, without writing it back to the boxes.
        Friend Sub SetValueFromView(value As String)
            _value = value
        End Sub
        ' Puts the value into the boxes made for this item.
        Friend Overridable Sub ShowValue()
            For Each v In Views
                If TypeOf v Is ToolStripControlHost AndAlso CType(v, ToolStripControlHost).Text <> _value Then CType(v, ToolStripControlHost).Text = _value
            Next
        End Sub
        Public Property Value As String
            Get
                Return TextBoxValue
            End Get
            Set(value As String)
                TextBoxValue = value
            End Set
        End Property
        Friend Overrides Function CreateView(inMenu As Boolean) As ToolStripItem
            Dim t As New ToolStripTextBox() With {.Text = _value}
            t.Width = Math.Max(t.Width, MinWidth) : t.TextBox.MinimumSize = New Size(t.Width, 0) ' at least MinWidth wide, also in a status strip (which sizes by the text)
            AddHandler t.KeyDown, Sub(s, e)
                                      If e.KeyCode = Keys.Enter Then
                                          _value = t.Text
                                          e.SuppressKeyPress = True
                                          PerformClick()
                                      End If
                                  End Sub
            AddHandler t.TextChanged, Sub(s, e) _value = t.Text
            AddHandler t.GotFocus, Sub(s, e) RaiseBeforePopupItemPaint()
            Return Attach(t)
        End Function
    End Class

    ''' <summary>A drop-down list on a tool bar: items from ChoiceList (or the ListBox the code gives it); typing only when Editable.</summary>
    Public Class ComboBoxBarItem
        Inherits TextBoxBarItem
        Implements ISupportInitialize
        Private _listBox As ListBox
        Public Event TextBoxValueChange(sender As Object, e As TextBoxValueChangeEventArgs)
        Public ReadOnly Property ChoiceList As New System.Collections.Specialized.StringCollection
        Public Property Editable As Boolean = True
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Public Property MaxDropDownItems As Integer
        Public Property ListBox As ListBox
            Get
                Return _listBox
            End Get
            Set(value As ListBox)
                _listBox = value
            End Set
        End Property
        Private Function Choices() As Object()
            If _listBox IsNot Nothing Then Return _listBox.Items.Cast(Of Object)().ToArray()
            Return ChoiceList.Cast(Of Object)().ToArray()
        End Function
        Private _filling As Boolean
        ' Lists the choices in a box and shows the value, also one that is not among them.
        Private Sub Fill(c As ToolStripComboBox)
            _filling = True
            Try
                c.Items.Clear()
                c.Items.AddRange(Choices())
                c.Text = TextBoxValue
            Finally
                _filling = False
            End Try
        End Sub
        Friend Overrides Sub ShowValue()
            For Each v In Views
                If TypeOf v Is ToolStripComboBox Then Fill(CType(v, ToolStripComboBox))
            Next
        End Sub
        Friend Overrides Function CreateView(inMenu As Boolean) As ToolStripItem
            Dim c As New ToolStripComboBox()
            AddHandler c.KeyPress, Sub(s, e) e.Handled = Not Editable
            If MinWidth > 0 Then c.Width = MinWidth
            If MaxDropDownItems > 0 Then c.MaxDropDownItems = MaxDropDownItems
            Fill(c)
            AddHandler c.DropDown, Sub(s, e)
                                       RaiseBeforePopupItemPaint()
                                       Fill(c)
                                   End Sub
            AddHandler c.SelectedIndexChanged, Sub(s, e)
                                                   If _filling OrElse c.SelectedIndex < 0 Then Return
                                                   Choose(c.SelectedIndex, CStr(c.SelectedItem.ToString()))
                                               End Sub
            AddHandler c.KeyDown, Sub(s, e)
                                      If e.KeyCode = Keys.Enter Then
                                          e.SuppressKeyPress = True
                                          Choose(-1, c.Text)
                                      End If
                                  End Sub
            Return Attach(c)
        End Function
        ''' <summary>The user picked or typed a value.</summary>
        Private Sub Choose(index As Integer, value As String)
            SetValueFromView(value)
            RaiseEvent TextBoxValueChange(Me, New TextBoxValueChangeEventArgs(value))
            If _listBox IsNot Nothing AndAlso index >= 0 AndAlso index < _listBox.Items.Count Then
                If Not _listBox.IsHandleCreated Then _listBox.CreateControl()
                Dim unused = _listBox.Handle
                _listBox.SelectedIndex = index
            End If
            PerformClick()
        End Sub
    End Class
    Public Class CustomParentMenuItem
        Inherits ParentBarItem
    End Class

    ''' <summary>A context menu: shows its ParentBarItem's items.</summary>
    Public Class PopupMenu
        Inherits Component
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        Public Event BeforePopup(sender As Object, e As Syncfusion.Windows.Forms.CancelMouseEventArgs)
        Public Property ParentBarItem As ParentBarItem
        ''' <summary>Raises BeforePopup and, unless cancelled, shows the menu at a point of a control.</summary>
        Friend Sub ShowPopup(target As Control, location As Point)
            Dim e As New Syncfusion.Windows.Forms.CancelMouseEventArgs(New MouseEventArgs(MouseButtons.Right, 1, location.X, location.Y, 0))
            RaiseEvent BeforePopup(Me, e)
            If e.Cancel OrElse ParentBarItem Is Nothing Then Return
            ParentBarItem.RaiseBeforePopup()
            Dim strip As New ContextMenuStrip()
            ParentBarItem.FillItems(strip.Items, ParentBarItem.Items, ParentBarItem.SeparatorIndices)
            AddHandler strip.Closed, Sub(s, a) target.BeginInvoke(New MethodInvoker(AddressOf strip.Dispose))
            strip.Show(target, location)
        End Sub
    End Class
    Public Class PopupMenusManager
        Inherits Component
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        Public Property ParentForm As System.Windows.Forms.Form
        ''' <summary>Shows the popup menu when the control is right-clicked, in place of the control's own context menu.</summary>
        Public Sub SetXPContextMenu(target As Control, menu As PopupMenu)
            If target Is Nothing OrElse menu Is Nothing Then Return
            target.ContextMenu = Nothing
            target.ContextMenuStrip = Nothing
            AddHandler target.MouseUp, Sub(s, e)
                                           If e.Button = MouseButtons.Right Then menu.ShowPopup(target, e.Location)
                                       End Sub
        End Sub
    End Class

    ''' <summary>Builds the form's menu bar, tool bars and status bar from its Bars.</summary>
    Public Class BarManager
        Inherits Component
        Implements ISupportInitialize
        Private Shared ReadOnly Managers As New Dictionary(Of Form, BarManager)
        Private _form As Form
        Private _font As Font
        Private ReadOnly _strips As New List(Of ToolStrip)
        Private _built As Boolean
        Public Sub New()
        End Sub
        Public Sub New(form As System.Windows.Forms.Form)
            Me.Form = form
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Build()
        End Sub
        Public ReadOnly Property Bars As New BarCollection
        Public ReadOnly Property Items As New BarItemCollection
        Public ReadOnly Property Categories As New System.Collections.Specialized.StringCollection
        Public Property CustomizingItem As BarItem
        Public Property Font As Font
            Get
                Return _font
            End Get
            Set(value As Font)
                _font = value
                If value IsNot Nothing Then
                    For Each s In _strips : s.Font = value : Next
                End If
            End Set
        End Property
        Public Property Form As System.Windows.Forms.Form
            Get
                Return _form
            End Get
            Set(value As System.Windows.Forms.Form)
                If _form Is value Then Return
                _form = value
                If value Is Nothing Then Return
                SyncLock Managers
                    Managers(value) = Me
                End SyncLock
                AddHandler value.Load, Sub(s, e) Build()
                HandleShortcuts(value)
            End Set
        End Property
        ''' <summary>
        ''' The style is only stored here, and the strips keep the standard WinForms look, unlike
        ''' Syncfusion, where this property changes how the bars are painted.
        ''' </summary>
        Public Property Style As Syncfusion.Windows.Forms.VisualStyle
        ''' <summary>
        ''' Only stored and never read by the strips, unlike Syncfusion, where turning it on makes
        ''' the bars draw with the system's visual themes.
        ''' </summary>
        Public Property ThemesEnabled As Boolean
        ''' <summary>
        ''' This stub has no customization dialog, so this flag and the customizing flags below it
        ''' are only stored, unlike Syncfusion, whose bar manager lets the user customize the bars
        ''' when customizing is enabled.
        ''' </summary>
        Public Property EnableCustomizing As Boolean = True
        Public Property AllowUserRenaming As Boolean = True
        Public Property ResetCustomization As Boolean
        Public Property UpdateUIMFCStyle As Boolean
        Public Property CurrentBaseFormType As String
        Public Property BarPositionInfo As System.IO.MemoryStream
        ''' <summary>The manager of the main (MDI parent) form.</summary>
        Public ReadOnly Property MainFrameBarManager As MainFrameBarManager
            Get
                If TypeOf Me Is MainFrameBarManager Then Return CType(Me, MainFrameBarManager)
                Dim f = If(_form Is Nothing, Nothing, If(_form.MdiParent, _form.Owner))
                If f IsNot Nothing Then
                    SyncLock Managers
                        If Managers.ContainsKey(f) AndAlso TypeOf Managers(f) Is MainFrameBarManager Then Return CType(Managers(f), MainFrameBarManager)
                    End SyncLock
                End If
                If _detachedMain Is Nothing Then _detachedMain = New MainFrameBarManager(Nothing)
                Return _detachedMain
            End Get
        End Property
        Private _detachedMain As MainFrameBarManager
        ''' <summary>A key pressed in the form that is the Shortcut of one of the manager's items clicks that item.</summary>
        Private Sub HandleShortcuts(form As Form)
            Application.AddMessageFilter(New ShortcutFilter(Me, form))
        End Sub

        Private NotInheritable Class ShortcutFilter
            Implements IMessageFilter
            Private ReadOnly _manager As BarManager
            Private ReadOnly _form As Form
            Public Sub New(manager As BarManager, form As Form)
                _manager = manager
                _form = form
            End Sub
            Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
                If m.Msg <> &H100 AndAlso m.Msg <> &H104 Then Return False ' WM_KEYDOWN, WM_SYSKEYDOWN
                Dim target = Control.FromHandle(m.HWnd)
                If target Is Nothing OrElse target.FindForm() IsNot _form Then Return False
                Dim keys = CType(m.WParam.ToInt32(), Keys) Or Control.ModifierKeys
                For Each item In _manager.Items.OfType(Of BarItem)()
                    If item.Shortcut <> Shortcut.None AndAlso CType(item.Shortcut, Keys) = keys AndAlso item.Enabled Then
                        item.PerformClick()
                        Return True
                    End If
                Next
                Return False
            End Function
        End Class
        ''' <summary>The strips made for the bars (menu bar first).</summary>
        Public ReadOnly Property Strips As IList(Of ToolStrip)
            Get
                Return _strips
            End Get
        End Property
        ''' <summary>Makes (again) the strips on the form: a menu bar for bars holding only sub-menus, a status bar, tool bars otherwise.</summary>
        Public Sub Build()
            If _form Is Nothing OrElse _form.IsDisposed Then Return
            If _built Then Rebuild() : Return
            _built = True
            Rebuild()
        End Sub
        Private Sub Rebuild()
            For Each s In _strips
                _form.Controls.Remove(s)
                s.Dispose()
            Next
            _strips.Clear()
            Dim tops As New List(Of ToolStrip)
            For Each bar As Bar In Bars
                If bar Is Nothing Then Continue For
                Dim strip As ToolStrip
                Dim isStatus = (bar.BarStyle And BarStyle.StatusBar) <> 0
                Dim allMenus = bar.Items.Count > 0 AndAlso bar.Items.Cast(Of Object)().All(Function(i) TypeOf i Is ParentBarItem)
                If isStatus Then
                    strip = New StatusStrip()
                ElseIf allMenus Then
                    strip = New MenuStrip()
                Else
                    strip = New ToolStrip() With {.GripStyle = ToolStripGripStyle.Hidden}
                End If
                strip.Text = If(bar.Caption, bar.BarName)
                strip.Name = bar.BarName
                If _font IsNot Nothing Then strip.Font = _font
                For i = 0 To bar.Items.Count - 1
                    Dim bi = TryCast(bar.Items(i), BarItem)
                    If bi Is Nothing Then Continue For
                    If i > 0 AndAlso bar.SeparatorIndices.Contains(i) Then strip.Items.Add(New ToolStripSeparator())
                    strip.Items.Add(bi.CreateView(allMenus))
                Next
                strip.Visible = bar.Visible
                bar._strip = strip
                _strips.Add(strip)
                If isStatus Then
                    strip.Dock = DockStyle.Bottom
                    _form.Controls.Add(strip)
                Else
                    tops.Add(strip)
                End If
            Next
            ' the menu bar goes on top: docked controls added last are placed first
            Dim ordered = tops.OfType(Of MenuStrip)().Cast(Of ToolStrip)().Concat(tops.Where(Function(t) Not TypeOf t Is MenuStrip)).ToList()
            For i = ordered.Count - 1 To 0 Step -1
                ordered(i).Dock = DockStyle.Top
                _form.Controls.Add(ordered(i))
            Next
            Dim menu = ordered.OfType(Of MenuStrip)().FirstOrDefault()
            If menu IsNot Nothing AndAlso Not _form.IsMdiChild Then _form.MainMenuStrip = menu
        End Sub
    End Class
    Public Class MainFrameBarManager
        Inherits BarManager
        Public Sub New(form As System.Windows.Forms.Form)
            MyBase.New(form)
        End Sub
    End Class
    Public Class ChildFrameBarManager
        Inherits BarManager
        Public ReadOnly Property CategoriesToIgnoreInCustDialog As New ArrayList
        Public Property ShowItemsInCustomizationDialog As Boolean
        Public Sub New(form As System.Windows.Forms.Form)
            MyBase.New(form)
        End Sub
    End Class
    Public Class Bar
        Friend _strip As ToolStrip
        Private _visible As Boolean = True
        Public Sub New(manager As BarManager, name As String)
            Me.Manager = manager
            BarName = name
        End Sub
        Public Property BarName As String
        Public Property Caption As String
        Public Property BarStyle As BarStyle = BarStyle.Visible
        Public Property Manager As BarManager
        Public ReadOnly Property Items As New BarItemCollection
        Public ReadOnly Property SeparatorIndices As New ArrayList
        Public Property AllowCustomizing As Boolean
        Public Property AllowHiding As Boolean
        Public Property AllowItemsReorderOnShrunk As Boolean
        Public Property AllowResizing As Boolean
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                If _strip IsNot Nothing Then _strip.Visible = value
            End Set
        End Property
    End Class
    Public Class TextBoxValueChangeEventArgs
        Inherits EventArgs
        Public Sub New()
        End Sub
        Public Sub New(newValue As String)
            _newValue = newValue
        End Sub
        Private ReadOnly _newValue As String
        Public ReadOnly Property NewValue As String
            Get
                Return _newValue
            End Get
        End Property
    End Class
    Public Class PopupItemPaintEventArgs
        Inherits EventArgs
    End Class
End Namespace
