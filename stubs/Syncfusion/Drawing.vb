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
    ''' <summary>A fill: one colour, or a gradient or pattern of two.</summary>
    Public Class BrushInfo
        Public Sub New()
        End Sub
        Public Sub New(c As Color)
            BackColor = c : ForeColor = c
        End Sub
        Public Sub New(s As GradientStyle, c1 As Color, c2 As Color)
            Style = s : ForeColor = c1 : BackColor = c2
        End Sub
        Public Sub New(s As PatternStyle, c1 As Color, c2 As Color)
            ForeColor = c1 : BackColor = c2
        End Sub
        Public ReadOnly Property Style As GradientStyle
        Public ReadOnly Property BackColor As Color
        Public ReadOnly Property ForeColor As Color
    End Class
End Namespace
