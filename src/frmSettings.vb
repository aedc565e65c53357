''' <summary>
''' Edits the console's My.Settings. Load copies each setting into its control, and OK writes every
''' control back and saves, so a new setting needs a line in both handlers. Closing the form any
''' other way leaves the stored values as they were. The caller sets bForwardingEnabled before
''' showing the form. When it is False, the forwarding address box is disabled, but its text is
''' still written back on OK.
''' </summary>
Public Class frmSettings

    Public AppName As String
    'The paid Item Forwarding feature: only then can received items be forwarded on
    Public bForwardingEnabled As Boolean

    Private Sub frmSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' NumericUpDown throws when Value is set outside its Minimum and Maximum, so a stored
        ' value out of range makes Load fail.
        nudCheckEveryMinutes.Value = My.Settings.CheckEveryMinutes
        nudNumberOfSamplesToKeep.Value = My.Settings.NumberOfSamplesToKeep
        txtEnterpriseAddress.Text = My.Settings.EnterpriseAddress
        chkForwardAll.Checked = My.Settings.ForwardAll
        chkForwardAdvisory.Checked = My.Settings.ForwardAdvisory
        chkForwardPreFailure.Checked = My.Settings.ForwardPreFailure
        txtForwardingEnterpriseAddress.Text = My.Settings.ForwardingEnterpriseAddress
        txtForwardingEnterpriseAddress.Enabled = bForwardingEnabled
        chkAlarmOnNoContact.Checked = My.Settings.AlarmOnNoContact
        nudNoContactAlarmMinutes.Value = My.Settings.NoContactAlarmMinutes
        chkOnAlarmSendEmail.Checked = My.Settings.OnAlarmSendEmail
        txtEmailAddress.Text = My.Settings.EmailAddress
        txtEmailServer.Text = My.Settings.EmailServer
        txtPing.Text = My.Settings.Ping
        txtWeb.Text = My.Settings.Web
        txtProcess.Text = My.Settings.Process
        chkOnAlarmPlaySound.Checked = My.Settings.OnAlarmPlaySound
        chkOnAlarmShowMessage.Checked = My.Settings.OnAlarmShowMessage
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        My.Settings.CheckEveryMinutes = nudCheckEveryMinutes.Value
        My.Settings.NumberOfSamplesToKeep = nudNumberOfSamplesToKeep.Value
        My.Settings.EnterpriseAddress = txtEnterpriseAddress.Text
        My.Settings.ForwardAll = chkForwardAll.Checked
        My.Settings.ForwardAdvisory = chkForwardAdvisory.Checked
        My.Settings.ForwardPreFailure = chkForwardPreFailure.Checked
        My.Settings.ForwardingEnterpriseAddress = txtForwardingEnterpriseAddress.Text
        My.Settings.AlarmOnNoContact = chkAlarmOnNoContact.Checked
        My.Settings.NoContactAlarmMinutes = nudNoContactAlarmMinutes.Value
        My.Settings.OnAlarmSendEmail = chkOnAlarmSendEmail.Checked
        My.Settings.EmailAddress = txtEmailAddress.Text
        My.Settings.EmailServer = txtEmailServer.Text
        My.Settings.Ping = txtPing.Text
        My.Settings.Web = txtWeb.Text
        My.Settings.Process = txtProcess.Text
        My.Settings.OnAlarmPlaySound = chkOnAlarmPlaySound.Checked
        My.Settings.OnAlarmShowMessage = chkOnAlarmShowMessage.Checked
        ' Without Save, the new values would last only until the program exits.
        My.Settings.Save()

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
