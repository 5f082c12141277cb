Namespace DialogUtility
	Partial Public Class RenameDialog

		Protected Overrides Sub Dispose(disposing As Boolean)
			Try
				If disposing AndAlso Not Me.components Is Nothing Then
					Me.components.Dispose()
				End If
				MyBase.Dispose(disposing)
			Catch ex As Exception
	            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
	            objComOper.SendErrorToAm5(Runtime.InteropServices.marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
			End Try
		End Sub

#Region " Windows Form Designer generated code "

		'Required by the Windows Form Designer
		Private components As System.ComponentModel.Container

		Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
		Friend WithEvents btnOK As System.Windows.Forms.Button
		Friend WithEvents btnCancel As System.Windows.Forms.Button
		'NOTE: The following procedure is required by the Windows Form Designer
		'It can be modified using the Windows Form Designer.  
		'Do not modify it using the code editor.
		Private Sub InitializeComponent()
			Try
				Me.TextBox1 = New System.Windows.Forms.TextBox()
				Me.btnOK = New System.Windows.Forms.Button()
				Me.btnCancel = New System.Windows.Forms.Button()
				Me.SuspendLayout()
				'
				'TextBox1
				'
				Me.TextBox1.Location = New System.Drawing.Point(21, 43)
				Me.TextBox1.Name = "TextBox1"
				Me.TextBox1.Size = New System.Drawing.Size(189, 20)
				Me.TextBox1.TabIndex = 3
				'
				'btnOK
				'
				Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
				Me.btnOK.Location = New System.Drawing.Point(235, 13)
				Me.btnOK.Name = "btnOK"
				Me.btnOK.Size = New System.Drawing.Size(75, 23)
				Me.btnOK.TabIndex = 4
				Me.btnOK.Text = "&OK"
				Me.btnOK.UseVisualStyleBackColor = True
				'
				'btnCancel
				'
				Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
				Me.btnCancel.Location = New System.Drawing.Point(235, 43)
				Me.btnCancel.Name = "btnCancel"
				Me.btnCancel.Size = New System.Drawing.Size(75, 23)
				Me.btnCancel.TabIndex = 5
				Me.btnCancel.Text = "&Cancel"
				Me.btnCancel.UseVisualStyleBackColor = True
				'
				'RenameDialog
				'
				Me.AcceptButton = Me.btnOK
				Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
				Me.BackColor = System.Drawing.SystemColors.MenuBar
				Me.CancelButton = Me.btnCancel
				Me.ClientSize = New System.Drawing.Size(323, 74)
				Me.ControlBox = False
				Me.Controls.Add(Me.btnCancel)
				Me.Controls.Add(Me.btnOK)
				Me.Controls.Add(Me.TextBox1)
				Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
				Me.KeyPreview = True
				Me.Name = "RenameDialog"
				Me.ShowInTaskbar = False
				Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
				Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
				Me.ResumeLayout(False)
				Me.PerformLayout()

			Catch ex As Exception
	            weldavikErrContext = messageWELDAVIKErrContext + System.Reflection.MethodBase.GetCurrentMethod().Name
	            objComOper.SendErrorToAm5(Runtime.InteropServices.marshal.GetHRForException(ex).ToString, "Fatal Error:" + ex.Message, weldavikErrContext)
			End Try
		End Sub
#End Region

	End Class
End Namespace
