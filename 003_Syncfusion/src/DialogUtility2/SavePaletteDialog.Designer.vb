Namespace DialogUtility2
    Partial Public Class SavePaletteDialog
        Inherits System.Windows.Forms.Form

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing AndAlso (Not components Is Nothing) Then
                    components.Dispose()
                End If
                MyBase.Dispose(disposing)
            Catch ex As Exception
                Throw
            End Try
        End Sub

        Private Sub InitializeComponent()
            Try
                Me.lblPaletteName = New System.Windows.Forms.Label
                Me.txtPaletteName = New System.Windows.Forms.TextBox
                Me.lblAnimationType = New System.Windows.Forms.Label
                Me.cboAnimationTypes = New System.Windows.Forms.ComboBox
                Me.btnOK = New System.Windows.Forms.Button
                Me.btnCancel = New System.Windows.Forms.Button
                Me.SuspendLayout()
                '
                'lblPaletteName
                '
                Me.lblPaletteName.AutoSize = True
                Me.lblPaletteName.Location = New System.Drawing.Point(15, 12)
                Me.lblPaletteName.Name = "lblPaletteName"
                Me.lblPaletteName.Size = New System.Drawing.Size(74, 13)
                Me.lblPaletteName.TabIndex = 3
                Me.lblPaletteName.Text = "Palette Name:"
                '
                'txtPaletteName
                '
                Me.txtPaletteName.Location = New System.Drawing.Point(125, 12)
                Me.txtPaletteName.Name = "txtPaletteName"
                Me.txtPaletteName.Size = New System.Drawing.Size(168, 20)
                Me.txtPaletteName.TabIndex = 4
                '
                'lblAnimationType
                '
                Me.lblAnimationType.AutoSize = True
                Me.lblAnimationType.Location = New System.Drawing.Point(15, 48)
                Me.lblAnimationType.Name = "lblAnimationType"
                Me.lblAnimationType.Size = New System.Drawing.Size(83, 13)
                Me.lblAnimationType.TabIndex = 5
                Me.lblAnimationType.Text = "Animation Type:"
                '
                'cboAnimationTypes
                '
                Me.cboAnimationTypes.FormattingEnabled = True
                Me.cboAnimationTypes.Items.AddRange(New Object() {"Default Animation", "Animation2", "Animation3"})
                Me.cboAnimationTypes.Location = New System.Drawing.Point(125, 46)
                Me.cboAnimationTypes.Name = "cboAnimationTypes"
                Me.cboAnimationTypes.Size = New System.Drawing.Size(168, 21)
                Me.cboAnimationTypes.TabIndex = 6
                '
                'btnOK
                '
                Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.btnOK.Location = New System.Drawing.Point(80, 88)
                Me.btnOK.Name = "btnOK"
                Me.btnOK.Size = New System.Drawing.Size(75, 23)
                Me.btnOK.TabIndex = 7
                Me.btnOK.Text = "&OK"
                Me.btnOK.UseVisualStyleBackColor = True
                '
                'btnCancel
                '
                Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
                Me.btnCancel.Location = New System.Drawing.Point(162, 88)
                Me.btnCancel.Name = "btnCancel"
                Me.btnCancel.Size = New System.Drawing.Size(75, 23)
                Me.btnCancel.TabIndex = 8
                Me.btnCancel.Text = "&Cancel"
                Me.btnCancel.UseVisualStyleBackColor = True
                '
                'SavePaletteDialog
                '
                Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
                Me.BackColor = System.Drawing.SystemColors.MenuBar
                Me.ClientSize = New System.Drawing.Size(316, 122)
                Me.ControlBox = False
                Me.Controls.Add(Me.btnCancel)
                Me.Controls.Add(Me.btnOK)
                Me.Controls.Add(Me.cboAnimationTypes)
                Me.Controls.Add(Me.lblAnimationType)
                Me.Controls.Add(Me.lblPaletteName)
                Me.Controls.Add(Me.txtPaletteName)
                Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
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

        Friend WithEvents lblPaletteName As System.Windows.Forms.Label
        Friend WithEvents txtPaletteName As System.Windows.Forms.TextBox
        Friend WithEvents lblAnimationType As System.Windows.Forms.Label
        Friend WithEvents cboAnimationTypes As System.Windows.Forms.ComboBox
        Friend WithEvents btnOK As System.Windows.Forms.Button
        Friend WithEvents btnCancel As System.Windows.Forms.Button
        Private components As System.ComponentModel.Container
    End Class
End Namespace
