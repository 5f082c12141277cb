' Stand-in for the Syncfusion WinForms libraries (not the vendor's code): types and members written from this project's callers.
Namespace Syncfusion.Drawing
    Public Enum GradientStyle
        None
        Vertical
        BackwardDiagonal
    End Enum
    Public Enum PatternStyle
        None
        Vertical
    End Enum
    Public Class BrushInfo
        Public Sub New()
        End Sub
        Public Sub New(c As Color)
        End Sub
        Public Sub New(s As GradientStyle, c1 As Color, c2 As Color)
        End Sub
        Public Sub New(s As PatternStyle, c1 As Color, c2 As Color)
        End Sub
    End Class
End Namespace
