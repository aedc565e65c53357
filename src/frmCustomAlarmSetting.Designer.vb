<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCustomAlarmSetting
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblMachine = New System.Windows.Forms.Label
        Me.lblAttribute = New System.Windows.Forms.Label
        Me.chkCustomThreshold = New System.Windows.Forms.CheckBox
        Me.nudThreshold = New System.Windows.Forms.NumericUpDown
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        CType(Me.nudThreshold, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblMachine
        '
        Me.lblMachine.AutoSize = True
        Me.lblMachine.Location = New System.Drawing.Point(12, 12)
        Me.lblMachine.Name = "lblMachine"
        Me.lblMachine.Size = New System.Drawing.Size(200, 13)
        Me.lblMachine.TabIndex = 0
        Me.lblMachine.Text = "Machine"
        '
        'lblAttribute
        '
        Me.lblAttribute.AutoSize = True
        Me.lblAttribute.Location = New System.Drawing.Point(12, 34)
        Me.lblAttribute.Name = "lblAttribute"
        Me.lblAttribute.Size = New System.Drawing.Size(200, 13)
        Me.lblAttribute.TabIndex = 1
        Me.lblAttribute.Text = "Attribute"
        '
        'chkCustomThreshold
        '
        Me.chkCustomThreshold.AutoSize = True
        Me.chkCustomThreshold.Location = New System.Drawing.Point(12, 58)
        Me.chkCustomThreshold.Name = "chkCustomThreshold"
        Me.chkCustomThreshold.Size = New System.Drawing.Size(265, 17)
        Me.chkCustomThreshold.TabIndex = 2
        Me.chkCustomThreshold.Text = "Alarm when the value is less than or equal to"
        Me.chkCustomThreshold.UseVisualStyleBackColor = True
        '
        'nudThreshold
        '
        Me.nudThreshold.Location = New System.Drawing.Point(290, 56)
        Me.nudThreshold.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudThreshold.Name = "nudThreshold"
        Me.nudThreshold.Size = New System.Drawing.Size(80, 20)
        Me.nudThreshold.TabIndex = 3
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(214, 90)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(295, 90)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmCustomAlarmSetting
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(382, 125)
        Me.Controls.Add(Me.lblMachine)
        Me.Controls.Add(Me.lblAttribute)
        Me.Controls.Add(Me.chkCustomThreshold)
        Me.Controls.Add(Me.nudThreshold)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCustomAlarmSetting"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Custom alarm setting"
        CType(Me.nudThreshold, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend lblMachine As System.Windows.Forms.Label
    Friend lblAttribute As System.Windows.Forms.Label
    Friend WithEvents chkCustomThreshold As System.Windows.Forms.CheckBox
    Friend nudThreshold As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
