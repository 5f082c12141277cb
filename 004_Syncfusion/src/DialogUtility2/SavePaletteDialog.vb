' Form that opens with the given symbol palette's name in txtPaletteName so it can be edited
' before saving.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports System.Data.SqlClient
Imports Syncfusion.Tools.Windows
Imports Syncfusion.Diagram.Base
Imports Syncfusion.Drawing
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Diagram


Namespace DialogUtility2
	Partial Public Class SavePaletteDialog
		Inherits System.Windows.Forms.Form
		Public Sub New(ByVal palette As SymbolPalette)
			MyBase.New()
			Try
				'
				' The Me.InitializeComponent call is required for Windows Forms designer support.
				'
				InitializeComponent()

				txtPaletteName.Text = palette.Name

			Catch ex As Exception
				' Throw rethrows with the original stack trace, so a palette that is Nothing
				' reaches the caller as the exception from reading its Name.
				Throw
			End Try
		End Sub

	End Class
End Namespace
