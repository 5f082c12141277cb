Namespace DialogUtility2
	Partial Public Class SavePaletteDialog

		'Form overrides dispose to clean up the component list.
		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			Try
				If disposing Then
					If Not (components Is Nothing) Then
						components.Dispose()
					End If
				End If
				MyBase.Dispose(disposing)
			Catch ex As Exception
				Throw
			End Try
		End Sub

#Region " Windows Form Designer generated code "

		'Required by the Windows Form Designer
		Private components As System.ComponentModel.Container

		'NOTE: The following procedure is required by the Windows Form Designer
		'It can be modified using the Windows Form Designer.  
		'Do not modify it using the code editor.
		Friend WithEvents lblPaletteName As System.Windows.Forms.Label
		Friend WithEvents txtPaletteName As System.Windows.Forms.TextBox
		Friend WithEvents lblAnimationType As System.Windows.Forms.Label
		Friend WithEvents cboAnimationTypes As System.Windows.Forms.ComboBox
		Friend WithEvents btnOK As System.Windows.Forms.Button
		Friend WithEvents btnCancel As System.Windows.Forms.Button
		Private Sub InitializeComponent()
			Try
				Me.lblPaletteName = New System.Windows.Forms.Label()
				Me.txtPaletteName = New System.Windows.Forms.TextBox()
				Me.lblAnimationType = New System.Windows.Forms.Label()
				Me.cboAnimationTypes = New System.Windows.Forms.ComboBox()
				Me.btnOK = New System.Windows.Forms.Button()
				Me.btnCancel = New System.Windows.Forms.Button()
				Me.SuspendLayout()
				'
				'lblPaletteName
				'
				Me.lblPaletteName.AutoSize = True
				Me.lblPaletteName.Location = New System.Drawing.Point(18, 15)
				Me.lblPaletteName.Name = "lblPaletteName"
				Me.lblPaletteName.Size = New System.Drawing.Size(74, 13)
				Me.lblPaletteName.TabIndex = 3
				Me.lblPaletteName.Text = "Palette Name:"
				'
				'txtPaletteName
				'
				Me.txtPaletteName.Location = New System.Drawing.Point(122, 12)
				Me.txtPaletteName.Name = "txtPaletteName"
				Me.txtPaletteName.Size = New System.Drawing.Size(160, 20)
				Me.txtPaletteName.TabIndex = 4
				'
				'lblAnimationType
				'
				Me.lblAnimationType.AutoSize = True
				Me.lblAnimationType.Location = New System.Drawing.Point(18, 41)
				Me.lblAnimationType.Name = "lblAnimationType"
				Me.lblAnimationType.Size = New System.Drawing.Size(83, 13)
				Me.lblAnimationType.TabIndex = 5
				Me.lblAnimationType.Text = "Animation Type:"
				'
				'cboAnimationTypes
				'
				Me.cboAnimationTypes.FormattingEnabled = True
				Me.cboAnimationTypes.Items.AddRange(New Object() {"Default Animation", "Animation2", "Animation3"})
				Me.cboAnimationTypes.Location = New System.Drawing.Point(122, 39)
				Me.cboAnimationTypes.Name = "cboAnimationTypes"
				Me.cboAnimationTypes.Size = New System.Drawing.Size(160, 21)
				Me.cboAnimationTypes.TabIndex = 6
				'
				'btnOK
				'
				Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
				Me.btnOK.Location = New System.Drawing.Point(72, 76)
				Me.btnOK.Name = "btnOK"
				Me.btnOK.Size = New System.Drawing.Size(75, 23)
				Me.btnOK.TabIndex = 7
				Me.btnOK.Text = "&OK"
				Me.btnOK.UseVisualStyleBackColor = True
				'
				'btnCancel
				'
				Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
				Me.btnCancel.Location = New System.Drawing.Point(153, 76)
				Me.btnCancel.Name = "btnCancel"
				Me.btnCancel.Size = New System.Drawing.Size(75, 23)
				Me.btnCancel.TabIndex = 8
				Me.btnCancel.Text = "&Cancel"
				Me.btnCancel.UseVisualStyleBackColor = True
				'
				'SavePaletteDialog
				'
				Me.AcceptButton = Me.btnOK
				Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
				Me.BackColor = System.Drawing.SystemColors.MenuBar
				Me.CancelButton = Me.btnCancel
				Me.ClientSize = New System.Drawing.Size(300, 107)
				Me.ControlBox = False
				Me.Controls.Add(Me.btnCancel)
				Me.Controls.Add(Me.btnOK)
				Me.Controls.Add(Me.cboAnimationTypes)
				Me.Controls.Add(Me.lblAnimationType)
				Me.Controls.Add(Me.lblPaletteName)
				Me.Controls.Add(Me.txtPaletteName)
				Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
				Me.KeyPreview = True
				Me.Name = "SavePaletteDialog"
				Me.ShowInTaskbar = False
				Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
				Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
				Me.Text = "Save Palette"
				Me.ResumeLayout(False)
				Me.PerformLayout()

			Catch ex As Exception
				Throw
			End Try
		End Sub
#End Region
	End Class
End Namespace
