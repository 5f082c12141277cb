' Part of the Syncfusion Diagram stand-in: members the alarm-monitoring program (001) calls.
Namespace Syncfusion.Windows.Forms.Diagram

    Partial Public Class Node
        ''' <summary>The name with the names of the groups that hold the node before it, dot-separated.</summary>
        Public ReadOnly Property FullName As String
            Get
                If _parent Is Nothing Then Return Name
                Return _parent.FullName & "." & Name
            End Get
        End Property
    End Class

    Partial Public Class NodeCollection
        ''' <summary>The nodes of the list, as a snapshot.</summary>
        Public ReadOnly Property Members As IEnumerable
            Get
                Return New ArrayList(InnerList)
            End Get
        End Property
    End Class

End Namespace

Namespace Syncfusion.Windows.Forms.Tools

    Partial Public Class GradientLabel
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

End Namespace

Namespace Syncfusion.Windows.Forms.Tools.XPMenus

    Partial Public Class BarManager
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
    End Class

End Namespace
