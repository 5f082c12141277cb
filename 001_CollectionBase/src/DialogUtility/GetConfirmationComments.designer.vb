Namespace DialogUtility
Partial Class GetConfirmationComments
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtInputName As System.Windows.Forms.TextBox
    Friend WithEvents txtAlarmDate As System.Windows.Forms.TextBox
    Friend WithEvents txtAlarmType As System.Windows.Forms.TextBox
    Friend WithEvents rtxtComments As System.Windows.Forms.RichTextBox
    Friend WithEvents lblInput As System.Windows.Forms.Label
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents lblAlarmType As System.Windows.Forms.Label
    Friend WithEvents lblComments As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.Container

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If (Not (components Is Nothing)) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()

        Try
            Me.txtInputName = New System.Windows.Forms.TextBox
            Me.txtAlarmDate = New System.Windows.Forms.TextBox
            Me.txtAlarmType = New System.Windows.Forms.TextBox
            Me.rtxtComments = New System.Windows.Forms.RichTextBox
            Me.lblInput = New System.Windows.Forms.Label
            Me.lblDate = New System.Windows.Forms.Label
            Me.lblAlarmType = New System.Windows.Forms.Label
            Me.lblComments = New System.Windows.Forms.Label
            Me.Button1 = New System.Windows.Forms.Button
            Me.Button2 = New System.Windows.Forms.Button
            Me.SuspendLayout()
            '
            'txtInputName
            '
            Me.txtInputName.Location = New System.Drawing.Point(65, 12)
            Me.txtInputName.Name = "txtInputName"
            Me.txtInputName.Size = New System.Drawing.Size(157, 20)
            Me.txtInputName.TabIndex = 3
            '
            'txtAlarmDate
            '
            Me.txtAlarmDate.Location = New System.Drawing.Point(65, 40)
            Me.txtAlarmDate.Name = "txtAlarmDate"
            Me.txtAlarmDate.Size = New System.Drawing.Size(157, 20)
            Me.txtAlarmDate.TabIndex = 4
            '
            'txtAlarmType
            '
            Me.txtAlarmType.Location = New System.Drawing.Point(65, 68)
            Me.txtAlarmType.Name = "txtAlarmType"
            Me.txtAlarmType.Size = New System.Drawing.Size(157, 20)
            Me.txtAlarmType.TabIndex = 5
            '
            'rtxtComments
            '
            Me.rtxtComments.Location = New System.Drawing.Point(65, 117)
            Me.rtxtComments.Name = "rtxtComments"
            Me.rtxtComments.Size = New System.Drawing.Size(217, 105)
            Me.rtxtComments.TabIndex = 6
            Me.rtxtComments.Text = ""
            '
            'lblInput
            '
            Me.lblInput.AutoSize = True
            Me.lblInput.Location = New System.Drawing.Point(4, 18)
            Me.lblInput.Name = "lblInput"
            Me.lblInput.Size = New System.Drawing.Size(31, 13)
            Me.lblInput.TabIndex = 7
            Me.lblInput.Text = "&Input"
            '
            'lblDate
            '
            Me.lblDate.AutoSize = True
            Me.lblDate.Location = New System.Drawing.Point(3, 47)
            Me.lblDate.Name = "lblDate"
            Me.lblDate.Size = New System.Drawing.Size(30, 13)
            Me.lblDate.TabIndex = 8
            Me.lblDate.Text = "&Date"
            '
            'lblAlarmType
            '
            Me.lblAlarmType.AutoSize = True
            Me.lblAlarmType.Location = New System.Drawing.Point(4, 71)
            Me.lblAlarmType.Name = "lblAlarmType"
            Me.lblAlarmType.Size = New System.Drawing.Size(57, 13)
            Me.lblAlarmType.TabIndex = 9
            Me.lblAlarmType.Text = "&AlarmType"
            '
            'lblComments
            '
            Me.lblComments.AutoSize = True
            Me.lblComments.Location = New System.Drawing.Point(62, 101)
            Me.lblComments.Name = "lblComments"
            Me.lblComments.Size = New System.Drawing.Size(56, 13)
            Me.lblComments.TabIndex = 10
            Me.lblComments.Text = "&Comments"
            '
            'Button1
            '
            Me.Button1.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Button1.Location = New System.Drawing.Point(67, 228)
            Me.Button1.Name = "Button1"
            Me.Button1.Size = New System.Drawing.Size(75, 23)
            Me.Button1.TabIndex = 11
            Me.Button1.Text = "&OK"
            Me.Button1.UseVisualStyleBackColor = True
            '
            'Button2
            '
            Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Button2.Location = New System.Drawing.Point(149, 228)
            Me.Button2.Name = "Button2"
            Me.Button2.Size = New System.Drawing.Size(75, 23)
            Me.Button2.TabIndex = 12
            Me.Button2.Text = "&Cancel"
            Me.Button2.UseVisualStyleBackColor = True
            '
            'GetConfirmationComments
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.BackColor = System.Drawing.SystemColors.Control
            Me.ClientSize = New System.Drawing.Size(291, 255)
            Me.ControlBox = False
            Me.Controls.Add(Me.Button2)
            Me.Controls.Add(Me.Button1)
            Me.Controls.Add(Me.lblComments)
            Me.Controls.Add(Me.lblAlarmType)
            Me.Controls.Add(Me.lblDate)
            Me.Controls.Add(Me.lblInput)
            Me.Controls.Add(Me.rtxtComments)
            Me.Controls.Add(Me.txtAlarmType)
            Me.Controls.Add(Me.txtAlarmDate)
            Me.Controls.Add(Me.txtInputName)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
            Me.Name = "GetConfirmationComments"
            Me.ShowInTaskbar = False
            Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "Confrmation"
            Me.ResumeLayout(False)
            Me.PerformLayout()

        Catch ex As Exception

            ddsErrContext = messageDDSErrContext + System.Reflection.MethodInfo.GetCurrentMethod().Name
            objComOper.SendErrorToAm5(Runtime.InteropServices.Marshal.GetHRForException(ex).ToString(), _
               "Fatal Error:" + ex.Message(), ddsErrContext)
        End Try
    End Sub

End Class
End Namespace
