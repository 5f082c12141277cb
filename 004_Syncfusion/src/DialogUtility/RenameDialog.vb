' Form that shows an existing name in a text box under a title chosen by the caller and returns
' the edited text, trimmed, through NewName. The constructor builds an error-context prefix and
' takes the shared error reporter from frmMain before InitializeComponent runs. Each guarded
' member adds its own method name to that prefix and passes the exception's HRESULT and message to
' SendErrorToAm5 instead of rethrowing.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports System.Data.SqlClient
Imports Syncfusion.Tools.Windows
Imports Syncfusion.Diagram.Base
Imports Syncfusion.Drawing
Imports Syncfusion.Diagram.Windows
Imports Syncfusion.Windows.Forms.Diagram.Samples.DiagramTool

Namespace DialogUtility
	Partial Public Class RenameDialog
		Inherits System.Windows.Forms.Form
	    Private messageWELDAVIKErrContext As String
	    Private weldavikErrContext As String
	    Private objComOper As WELDAVIKComOper

		Public Sub New(inOldName As String, inTitle As String)
	        MyBase.New()
			Try
			    messageWELDAVIKErrContext = My.Application.Info.AssemblyName + "_Version_" + My.Application.Info.Version.ToString + "_" + Me.ToString + "_"
			    ' The reporter is taken before InitializeComponent so that designer failures can
			    ' still be reported.
			    objComOper = frmMain.objComOper
				InitializeComponent()

				Me.TextBox1.Text = inOldName
				Me.Text = inTitle
				' Focus set before the form is visible may not take effect, so the Shown handler
				' sets it again.
				TextBox1.Focus()

			Catch ex As Exception
	            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
	            If objComOper IsNot Nothing Then
	                objComOper.SendErrorToAm5(Runtime.InteropServices.marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
	            End If
			End Try
		End Sub

		Private Sub RenameDialog_Load(sender As Object, e As EventArgs) Handles Me.Load

		End Sub

		Public ReadOnly Property NewName() As String
			Get
				Try
					' Trim strips only leading and trailing spaces, so "  Part A " becomes "Part
					' A", and an empty box gives "".
					Return Trim(Me.TextBox1.Text)
				Catch ex As Exception
	                weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
	                objComOper.SendErrorToAm5(Runtime.InteropServices.marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
	                ' When reading fails, callers get Nothing rather than a string.
	                Return Nothing
				End Try
			End Get
		End Property

		Private Sub RenameDialog_Shown(sender As Object, e As EventArgs) Handles Me.Shown
			Try
				TextBox1.Focus()

			Catch ex As Exception
	            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
	            objComOper.SendErrorToAm5(Runtime.InteropServices.marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
			End Try
		End Sub

	End Class
End Namespace
