' Stand-in for the Syncfusion WinForms libraries (not the vendor's code): types and members written from this project's callers.
Namespace Syncfusion.Windows.Forms
    Public Enum VisualStyle
        [Default]
        Office2003
        Office2007
        Office2007Black
        Office2010
    End Enum
    Public Enum ButtonAppearance
        [Default]
        Office2007
    End Enum
    Public Enum AccelerateScrollingBehavior
        None
        [New]
    End Enum
    Public Class ButtonAdv
        Inherits System.Windows.Forms.Button
        Public Property Appearance As ButtonAppearance
        Public Property UseVisualStyle As Boolean
    End Class
    Public Class CancelMouseEventArgs
        Inherits System.ComponentModel.CancelEventArgs
        Public Sub New()
        End Sub
        Public Sub New(e As MouseEventArgs)
            MouseEventArgs = e
        End Sub
        Public ReadOnly Property MouseEventArgs As MouseEventArgs
    End Class
End Namespace
