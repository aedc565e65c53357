<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSettings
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
        Me.lblCheckEveryMinutes = New System.Windows.Forms.Label
        Me.nudCheckEveryMinutes = New System.Windows.Forms.NumericUpDown
        Me.lblNumberOfSamplesToKeep = New System.Windows.Forms.Label
        Me.nudNumberOfSamplesToKeep = New System.Windows.Forms.NumericUpDown
        Me.lblEnterpriseAddress = New System.Windows.Forms.Label
        Me.txtEnterpriseAddress = New System.Windows.Forms.TextBox
        Me.chkForwardAll = New System.Windows.Forms.CheckBox
        Me.chkForwardAdvisory = New System.Windows.Forms.CheckBox
        Me.chkForwardPreFailure = New System.Windows.Forms.CheckBox
        Me.lblForwardingEnterpriseAddress = New System.Windows.Forms.Label
        Me.txtForwardingEnterpriseAddress = New System.Windows.Forms.TextBox
        Me.chkAlarmOnNoContact = New System.Windows.Forms.CheckBox
        Me.nudNoContactAlarmMinutes = New System.Windows.Forms.NumericUpDown
        Me.chkOnAlarmSendEmail = New System.Windows.Forms.CheckBox
        Me.lblEmailAddress = New System.Windows.Forms.Label
        Me.txtEmailAddress = New System.Windows.Forms.TextBox
        Me.lblEmailServer = New System.Windows.Forms.Label
        Me.txtEmailServer = New System.Windows.Forms.TextBox
        Me.lblPing = New System.Windows.Forms.Label
        Me.txtPing = New System.Windows.Forms.TextBox
        Me.lblWeb = New System.Windows.Forms.Label
        Me.txtWeb = New System.Windows.Forms.TextBox
        Me.lblProcess = New System.Windows.Forms.Label
        Me.txtProcess = New System.Windows.Forms.TextBox
        Me.chkOnAlarmPlaySound = New System.Windows.Forms.CheckBox
        Me.chkOnAlarmShowMessage = New System.Windows.Forms.CheckBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        CType(Me.nudCheckEveryMinutes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudNumberOfSamplesToKeep, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudNoContactAlarmMinutes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblCheckEveryMinutes
        '
        Me.lblCheckEveryMinutes.AutoSize = True
        Me.lblCheckEveryMinutes.Location = New System.Drawing.Point(12, 15)
        Me.lblCheckEveryMinutes.Name = "lblCheckEveryMinutes"
        Me.lblCheckEveryMinutes.Size = New System.Drawing.Size(192, 13)
        Me.lblCheckEveryMinutes.TabIndex = 0
        Me.lblCheckEveryMinutes.Text = "Check the drives every (minutes)"
        '
        'nudCheckEveryMinutes
        '
        Me.nudCheckEveryMinutes.Location = New System.Drawing.Point(300, 12)
        Me.nudCheckEveryMinutes.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudCheckEveryMinutes.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudCheckEveryMinutes.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudCheckEveryMinutes.Name = "nudCheckEveryMinutes"
        Me.nudCheckEveryMinutes.Size = New System.Drawing.Size(80, 20)
        Me.nudCheckEveryMinutes.TabIndex = 1
        '
        'lblNumberOfSamplesToKeep
        '
        Me.lblNumberOfSamplesToKeep.AutoSize = True
        Me.lblNumberOfSamplesToKeep.Location = New System.Drawing.Point(12, 41)
        Me.lblNumberOfSamplesToKeep.Name = "lblNumberOfSamplesToKeep"
        Me.lblNumberOfSamplesToKeep.Size = New System.Drawing.Size(192, 13)
        Me.lblNumberOfSamplesToKeep.TabIndex = 2
        Me.lblNumberOfSamplesToKeep.Text = "Samples to keep for each machine"
        '
        'nudNumberOfSamplesToKeep
        '
        Me.nudNumberOfSamplesToKeep.Location = New System.Drawing.Point(300, 38)
        Me.nudNumberOfSamplesToKeep.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudNumberOfSamplesToKeep.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudNumberOfSamplesToKeep.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudNumberOfSamplesToKeep.Name = "nudNumberOfSamplesToKeep"
        Me.nudNumberOfSamplesToKeep.Size = New System.Drawing.Size(80, 20)
        Me.nudNumberOfSamplesToKeep.TabIndex = 3
        '
        'lblEnterpriseAddress
        '
        Me.lblEnterpriseAddress.AutoSize = True
        Me.lblEnterpriseAddress.Location = New System.Drawing.Point(12, 67)
        Me.lblEnterpriseAddress.Name = "lblEnterpriseAddress"
        Me.lblEnterpriseAddress.Size = New System.Drawing.Size(108, 13)
        Me.lblEnterpriseAddress.TabIndex = 4
        Me.lblEnterpriseAddress.Text = "Enterprise address"
        '
        'txtEnterpriseAddress
        '
        Me.txtEnterpriseAddress.Location = New System.Drawing.Point(300, 64)
        Me.txtEnterpriseAddress.Name = "txtEnterpriseAddress"
        Me.txtEnterpriseAddress.Size = New System.Drawing.Size(200, 20)
        Me.txtEnterpriseAddress.TabIndex = 5
        '
        'chkForwardAll
        '
        Me.chkForwardAll.AutoSize = True
        Me.chkForwardAll.Location = New System.Drawing.Point(12, 92)
        Me.chkForwardAll.Name = "chkForwardAll"
        Me.chkForwardAll.Size = New System.Drawing.Size(278, 17)
        Me.chkForwardAll.TabIndex = 6
        Me.chkForwardAll.Text = "Forward all items to the enterprise address"
        Me.chkForwardAll.UseVisualStyleBackColor = True
        '
        'chkForwardAdvisory
        '
        Me.chkForwardAdvisory.AutoSize = True
        Me.chkForwardAdvisory.Location = New System.Drawing.Point(12, 118)
        Me.chkForwardAdvisory.Name = "chkForwardAdvisory"
        Me.chkForwardAdvisory.Size = New System.Drawing.Size(200, 17)
        Me.chkForwardAdvisory.TabIndex = 7
        Me.chkForwardAdvisory.Text = "Forward items with an advisory"
        Me.chkForwardAdvisory.UseVisualStyleBackColor = True
        '
        'chkForwardPreFailure
        '
        Me.chkForwardPreFailure.AutoSize = True
        Me.chkForwardPreFailure.Location = New System.Drawing.Point(12, 144)
        Me.chkForwardPreFailure.Name = "chkForwardPreFailure"
        Me.chkForwardPreFailure.Size = New System.Drawing.Size(212, 17)
        Me.chkForwardPreFailure.TabIndex = 8
        Me.chkForwardPreFailure.Text = "Forward items with a pre-failure"
        Me.chkForwardPreFailure.UseVisualStyleBackColor = True
        '
        'lblForwardingEnterpriseAddress
        '
        Me.lblForwardingEnterpriseAddress.AutoSize = True
        Me.lblForwardingEnterpriseAddress.Location = New System.Drawing.Point(12, 171)
        Me.lblForwardingEnterpriseAddress.Name = "lblForwardingEnterpriseAddress"
        Me.lblForwardingEnterpriseAddress.Size = New System.Drawing.Size(258, 13)
        Me.lblForwardingEnterpriseAddress.TabIndex = 9
        Me.lblForwardingEnterpriseAddress.Text = "Forward received items to (Item Forwarding)"
        '
        'txtForwardingEnterpriseAddress
        '
        Me.txtForwardingEnterpriseAddress.Location = New System.Drawing.Point(300, 168)
        Me.txtForwardingEnterpriseAddress.Name = "txtForwardingEnterpriseAddress"
        Me.txtForwardingEnterpriseAddress.Size = New System.Drawing.Size(200, 20)
        Me.txtForwardingEnterpriseAddress.TabIndex = 10
        '
        'chkAlarmOnNoContact
        '
        Me.chkAlarmOnNoContact.AutoSize = True
        Me.chkAlarmOnNoContact.Location = New System.Drawing.Point(12, 196)
        Me.chkAlarmOnNoContact.Name = "chkAlarmOnNoContact"
        Me.chkAlarmOnNoContact.Size = New System.Drawing.Size(320, 17)
        Me.chkAlarmOnNoContact.TabIndex = 11
        Me.chkAlarmOnNoContact.Text = "Alarm when a machine has not updated for (minutes)"
        Me.chkAlarmOnNoContact.UseVisualStyleBackColor = True
        '
        'nudNoContactAlarmMinutes
        '
        Me.nudNoContactAlarmMinutes.Location = New System.Drawing.Point(300, 194)
        Me.nudNoContactAlarmMinutes.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudNoContactAlarmMinutes.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudNoContactAlarmMinutes.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudNoContactAlarmMinutes.Name = "nudNoContactAlarmMinutes"
        Me.nudNoContactAlarmMinutes.Size = New System.Drawing.Size(80, 20)
        Me.nudNoContactAlarmMinutes.TabIndex = 12
        '
        'chkOnAlarmSendEmail
        '
        Me.chkOnAlarmSendEmail.AutoSize = True
        Me.chkOnAlarmSendEmail.Location = New System.Drawing.Point(12, 222)
        Me.chkOnAlarmSendEmail.Name = "chkOnAlarmSendEmail"
        Me.chkOnAlarmSendEmail.Size = New System.Drawing.Size(158, 17)
        Me.chkOnAlarmSendEmail.TabIndex = 13
        Me.chkOnAlarmSendEmail.Text = "On alarm send an e-mail"
        Me.chkOnAlarmSendEmail.UseVisualStyleBackColor = True
        '
        'lblEmailAddress
        '
        Me.lblEmailAddress.AutoSize = True
        Me.lblEmailAddress.Location = New System.Drawing.Point(12, 249)
        Me.lblEmailAddress.Name = "lblEmailAddress"
        Me.lblEmailAddress.Size = New System.Drawing.Size(84, 13)
        Me.lblEmailAddress.TabIndex = 14
        Me.lblEmailAddress.Text = "E-mail address"
        '
        'txtEmailAddress
        '
        Me.txtEmailAddress.Location = New System.Drawing.Point(300, 246)
        Me.txtEmailAddress.Name = "txtEmailAddress"
        Me.txtEmailAddress.Size = New System.Drawing.Size(200, 20)
        Me.txtEmailAddress.TabIndex = 15
        '
        'lblEmailServer
        '
        Me.lblEmailServer.AutoSize = True
        Me.lblEmailServer.Location = New System.Drawing.Point(12, 275)
        Me.lblEmailServer.Name = "lblEmailServer"
        Me.lblEmailServer.Size = New System.Drawing.Size(78, 13)
        Me.lblEmailServer.TabIndex = 16
        Me.lblEmailServer.Text = "E-mail server"
        '
        'txtEmailServer
        '
        Me.txtEmailServer.Location = New System.Drawing.Point(300, 272)
        Me.txtEmailServer.Name = "txtEmailServer"
        Me.txtEmailServer.Size = New System.Drawing.Size(200, 20)
        Me.txtEmailServer.TabIndex = 17
        '
        'lblPing
        '
        Me.lblPing.AutoSize = True
        Me.lblPing.Location = New System.Drawing.Point(12, 301)
        Me.lblPing.Name = "lblPing"
        Me.lblPing.Size = New System.Drawing.Size(72, 13)
        Me.lblPing.TabIndex = 18
        Me.lblPing.Text = "Ping address"
        '
        'txtPing
        '
        Me.txtPing.Location = New System.Drawing.Point(300, 298)
        Me.txtPing.Name = "txtPing"
        Me.txtPing.Size = New System.Drawing.Size(200, 20)
        Me.txtPing.TabIndex = 19
        '
        'lblWeb
        '
        Me.lblWeb.AutoSize = True
        Me.lblWeb.Location = New System.Drawing.Point(12, 327)
        Me.lblWeb.Name = "lblWeb"
        Me.lblWeb.Size = New System.Drawing.Size(66, 13)
        Me.lblWeb.TabIndex = 20
        Me.lblWeb.Text = "Web address"
        '
        'txtWeb
        '
        Me.txtWeb.Location = New System.Drawing.Point(300, 324)
        Me.txtWeb.Name = "txtWeb"
        Me.txtWeb.Size = New System.Drawing.Size(200, 20)
        Me.txtWeb.TabIndex = 21
        '
        'lblProcess
        '
        Me.lblProcess.AutoSize = True
        Me.lblProcess.Location = New System.Drawing.Point(12, 353)
        Me.lblProcess.Name = "lblProcess"
        Me.lblProcess.Size = New System.Drawing.Size(72, 13)
        Me.lblProcess.TabIndex = 22
        Me.lblProcess.Text = "Process name"
        '
        'txtProcess
        '
        Me.txtProcess.Location = New System.Drawing.Point(300, 350)
        Me.txtProcess.Name = "txtProcess"
        Me.txtProcess.Size = New System.Drawing.Size(200, 20)
        Me.txtProcess.TabIndex = 23
        '
        'chkOnAlarmPlaySound
        '
        Me.chkOnAlarmPlaySound.AutoSize = True
        Me.chkOnAlarmPlaySound.Location = New System.Drawing.Point(12, 378)
        Me.chkOnAlarmPlaySound.Name = "chkOnAlarmPlaySound"
        Me.chkOnAlarmPlaySound.Size = New System.Drawing.Size(146, 17)
        Me.chkOnAlarmPlaySound.TabIndex = 24
        Me.chkOnAlarmPlaySound.Text = "On alarm play a sound"
        Me.chkOnAlarmPlaySound.UseVisualStyleBackColor = True
        '
        'chkOnAlarmShowMessage
        '
        Me.chkOnAlarmShowMessage.AutoSize = True
        Me.chkOnAlarmShowMessage.Location = New System.Drawing.Point(12, 404)
        Me.chkOnAlarmShowMessage.Name = "chkOnAlarmShowMessage"
        Me.chkOnAlarmShowMessage.Size = New System.Drawing.Size(158, 17)
        Me.chkOnAlarmShowMessage.TabIndex = 25
        Me.chkOnAlarmShowMessage.Text = "On alarm show a message"
        Me.chkOnAlarmShowMessage.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(344, 436)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 26
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(425, 436)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 27
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmSettings
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(512, 471)
        Me.Controls.Add(Me.lblCheckEveryMinutes)
        Me.Controls.Add(Me.nudCheckEveryMinutes)
        Me.Controls.Add(Me.lblNumberOfSamplesToKeep)
        Me.Controls.Add(Me.nudNumberOfSamplesToKeep)
        Me.Controls.Add(Me.lblEnterpriseAddress)
        Me.Controls.Add(Me.txtEnterpriseAddress)
        Me.Controls.Add(Me.chkForwardAll)
        Me.Controls.Add(Me.chkForwardAdvisory)
        Me.Controls.Add(Me.chkForwardPreFailure)
        Me.Controls.Add(Me.lblForwardingEnterpriseAddress)
        Me.Controls.Add(Me.txtForwardingEnterpriseAddress)
        Me.Controls.Add(Me.chkAlarmOnNoContact)
        Me.Controls.Add(Me.nudNoContactAlarmMinutes)
        Me.Controls.Add(Me.chkOnAlarmSendEmail)
        Me.Controls.Add(Me.lblEmailAddress)
        Me.Controls.Add(Me.txtEmailAddress)
        Me.Controls.Add(Me.lblEmailServer)
        Me.Controls.Add(Me.txtEmailServer)
        Me.Controls.Add(Me.lblPing)
        Me.Controls.Add(Me.txtPing)
        Me.Controls.Add(Me.lblWeb)
        Me.Controls.Add(Me.txtWeb)
        Me.Controls.Add(Me.lblProcess)
        Me.Controls.Add(Me.txtProcess)
        Me.Controls.Add(Me.chkOnAlarmPlaySound)
        Me.Controls.Add(Me.chkOnAlarmShowMessage)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Settings"
        CType(Me.nudCheckEveryMinutes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudNumberOfSamplesToKeep, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudNoContactAlarmMinutes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend lblCheckEveryMinutes As System.Windows.Forms.Label
    Friend nudCheckEveryMinutes As System.Windows.Forms.NumericUpDown
    Friend lblNumberOfSamplesToKeep As System.Windows.Forms.Label
    Friend nudNumberOfSamplesToKeep As System.Windows.Forms.NumericUpDown
    Friend lblEnterpriseAddress As System.Windows.Forms.Label
    Friend txtEnterpriseAddress As System.Windows.Forms.TextBox
    Friend WithEvents chkForwardAll As System.Windows.Forms.CheckBox
    Friend WithEvents chkForwardAdvisory As System.Windows.Forms.CheckBox
    Friend WithEvents chkForwardPreFailure As System.Windows.Forms.CheckBox
    Friend lblForwardingEnterpriseAddress As System.Windows.Forms.Label
    Friend txtForwardingEnterpriseAddress As System.Windows.Forms.TextBox
    Friend WithEvents chkAlarmOnNoContact As System.Windows.Forms.CheckBox
    Friend nudNoContactAlarmMinutes As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkOnAlarmSendEmail As System.Windows.Forms.CheckBox
    Friend lblEmailAddress As System.Windows.Forms.Label
    Friend txtEmailAddress As System.Windows.Forms.TextBox
    Friend lblEmailServer As System.Windows.Forms.Label
    Friend txtEmailServer As System.Windows.Forms.TextBox
    Friend lblPing As System.Windows.Forms.Label
    Friend txtPing As System.Windows.Forms.TextBox
    Friend lblWeb As System.Windows.Forms.Label
    Friend txtWeb As System.Windows.Forms.TextBox
    Friend lblProcess As System.Windows.Forms.Label
    Friend txtProcess As System.Windows.Forms.TextBox
    Friend WithEvents chkOnAlarmPlaySound As System.Windows.Forms.CheckBox
    Friend WithEvents chkOnAlarmShowMessage As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
