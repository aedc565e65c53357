Imports SpiffSMARTMonitorLib

''' <summary>
''' Edits one custom threshold for one machine attribute. Before showing the dialog, the caller sets
''' MachineName, AlarmUniqueID and colCustomMachineAlarms, and after DialogResult.OK it reads the
''' changed collection.
''' </summary>
Public Class frmCustomAlarmSetting

    Private _MachineName As String
    Public AlarmUniqueID As String
    'The library's CustomAlarmSetting entries, changed only on OK
    Public colCustomMachineAlarms As Collection

    Public Property MachineName() As String
        Get
            Return _MachineName
        End Get
        Set(ByVal value As String)
            _MachineName = value
        End Set
    End Property

    Private Sub frmCustomAlarmSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblMachine.Text = "Machine " + MachineName
        lblAttribute.Text = "Attribute " + AlarmUniqueID

        ' Key depends only on the machine name, upper-cased, and the UniqueID, so a throwaway
        ' setting with threshold 0 gives the lookup key, and the lookup ignores the case of the
        ' machine name.
        Dim sKey As String = New CustomAlarmSetting(MachineName, AlarmUniqueID, 0).Key
        If colCustomMachineAlarms.Contains(sKey) Then
            chkCustomThreshold.Checked = True
            ' NumericUpDown throws when Value is set outside its Minimum and Maximum, so a stored
            ' threshold out of that range makes the dialog fail to load.
            nudThreshold.Value = CType(colCustomMachineAlarms(sKey), CustomAlarmSetting).Threshold
        End If
        nudThreshold.Enabled = chkCustomThreshold.Checked
    End Sub

    Private Sub chkCustomThreshold_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCustomThreshold.CheckedChanged
        nudThreshold.Enabled = chkCustomThreshold.Checked
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim oSetting As New CustomAlarmSetting(MachineName, AlarmUniqueID, nudThreshold.Value)
        ' The old entry is removed first because Collection.Add throws on a duplicate key. With
        ' the box unchecked, no entry is added back, which clears the custom threshold.
        If colCustomMachineAlarms.Contains(oSetting.Key) Then colCustomMachineAlarms.Remove(oSetting.Key)
        If chkCustomThreshold.Checked Then colCustomMachineAlarms.Add(oSetting, oSetting.Key)

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
