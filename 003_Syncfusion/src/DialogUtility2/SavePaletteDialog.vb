' Builds the dialog's controls, then fills its name box with the given palette's current name.
Imports Syncfusion.Windows.Forms.Diagram

Namespace DialogUtility2
    Public Class SavePaletteDialog
        Public Sub New(ByVal palette As SymbolPalette)
            Try
                InitializeComponent()
                ' Must follow InitializeComponent, which creates the name text box this line
                ' fills.
                Me.txtPaletteName.Text = palette.Name
            Catch ex As Exception
                Throw
            End Try
        End Sub
    End Class
End Namespace
