' Stand-in for the Syncfusion WinForms libraries (not the vendor's code): types and members written from this project's callers.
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
    Public Class BarItem
        Inherits Component
        Public Event Click As EventHandler
        Public Event BeforePopupItemPaint(sender As Object, e As PopupItemPaintEventArgs)
        Public Property Text As String
        Public Property ID As String
        Public Property Tooltip As String
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
        Public Property Checked As Boolean
        Public Property CategoryIndex As Integer
        Public Property CustomTextFont As Font
        Public Property ImageIndex As Integer = -1
        Public Property ImageList As ImageList
        Public Property ImageSize As Size
        Public Property PaintStyle As PaintStyle
        Public Property Shortcut As Shortcut
        Public Property Customizable As Boolean = True
        Public Property CustomNormalTextColor As Color
        Public Property Tag As Object
        Public Sub PerformClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class
    Public Class ParentBarItem
        Inherits BarItem
        Public Event BeforePopup As CancelEventHandler
        Public ReadOnly Property Items As New BarItemCollection
        Public ReadOnly Property SeparatorIndices As New ArrayList
        Public Property Style As Syncfusion.Windows.Forms.VisualStyle
    End Class
    Public Class StaticBarItem
        Inherits BarItem
    End Class
    Public Class TextBoxBarItem
        Inherits BarItem
        Public Property TextBoxValue As String
        Public Property Value As String
        Public Property MinWidth As Integer
    End Class
    Public Class ComboBoxBarItem
        Inherits TextBoxBarItem
        Implements ISupportInitialize
        Public Event TextBoxValueChange(sender As Object, e As TextBoxValueChangeEventArgs)
        Public ReadOnly Property ChoiceList As New System.Collections.Specialized.StringCollection
        Public Property Editable As Boolean = True
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Public Property MaxDropDownItems As Integer
        Public Property ListBox As ListBox
    End Class
    Public Class CustomParentMenuItem
        Inherits ParentBarItem
    End Class
    Public Class PopupMenu
        Inherits Component
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
        End Sub
        Public Event BeforePopup(sender As Object, e As Syncfusion.Windows.Forms.CancelMouseEventArgs)
        Public Property ParentBarItem As ParentBarItem
    End Class
    Public Class PopupMenusManager
        Inherits Component
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
        End Sub
        Public Property ParentForm As System.Windows.Forms.Form
        Public Sub SetXPContextMenu(target As Control, menu As PopupMenu)
        End Sub
    End Class
    Public Class BarManager
        Inherits Component
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Public ReadOnly Property Bars As New BarCollection
        Public ReadOnly Property Items As New BarItemCollection
        Public ReadOnly Property Categories As New System.Collections.Specialized.StringCollection
        Public Property CustomizingItem As BarItem
        Public Property Font As Font
        Public Property Form As System.Windows.Forms.Form
        Public Property Style As Syncfusion.Windows.Forms.VisualStyle
        Public Property ThemesEnabled As Boolean
        Public Property EnableCustomizing As Boolean = True
        Public Property AllowUserRenaming As Boolean = True
        Public Property ResetCustomization As Boolean
        Public Property UpdateUIMFCStyle As Boolean
        Public Property CurrentBaseFormType As String
        Public Property BarPositionInfo As System.IO.MemoryStream
        Public ReadOnly Property MainFrameBarManager As MainFrameBarManager
    End Class
    Public Class MainFrameBarManager
        Inherits BarManager
        Public Sub New(form As System.Windows.Forms.Form)
        End Sub
    End Class
    Public Class ChildFrameBarManager
        Inherits BarManager
        Public ReadOnly Property CategoriesToIgnoreInCustDialog As New ArrayList
        Public Property ShowItemsInCustomizationDialog As Boolean
        Public Sub New(form As System.Windows.Forms.Form)
        End Sub
    End Class
    Public Class Bar
        Public Sub New(manager As BarManager, name As String)
        End Sub
        Public Property BarName As String
        Public Property Caption As String
        Public Property BarStyle As BarStyle
        Public Property Manager As BarManager
        Public ReadOnly Property Items As New BarItemCollection
        Public ReadOnly Property SeparatorIndices As New ArrayList
        Public Property AllowCustomizing As Boolean
        Public Property AllowHiding As Boolean
        Public Property AllowItemsReorderOnShrunk As Boolean
        Public Property AllowResizing As Boolean
    End Class
    Public Class TextBoxValueChangeEventArgs
        Inherits EventArgs
        Public ReadOnly Property NewValue As String
    End Class
    Public Class PopupItemPaintEventArgs
        Inherits EventArgs
    End Class
End Namespace
