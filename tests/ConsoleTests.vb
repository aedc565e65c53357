Imports SpiffSMARTMonitorLib

''' <summary>
''' xUnit runs the tests of one collection one at a time against the single ConsoleFixture, so they
''' never drive the form at once, but each test inherits the settings and machines the previous one
''' left; that is why tests forget their own machines and put NumberOfSamplesToKeep back to 100.
''' </summary>
<Collection("Console")> _
Public Class ConsoleTests

    ''' <summary>
    ''' The same fixture instance is handed to every ConsoleTests object xUnit builds, one object
    ''' per test.
    ''' </summary>
    Private ReadOnly C As ConsoleFixture
    ''' <summary>
    ''' Both services started by the fixture know this machine by this name, and the console files
    ''' it under the same key in colMachines.
    ''' </summary>
    Private ReadOnly ThisMachine As String = Environment.MachineName

    Public Sub New(ByVal oFixture As ConsoleFixture)
        C = oFixture
    End Sub

    'Redraws the machine list now, as the menu items do
    Private Sub RefreshMachines()
        ' Goes through OnUI because the timer belongs to the form's thread.
        C.OnUI(Sub() C.Form.timerUpdateMachines.Interval = 100)
    End Sub

    ''' <summary>
    ''' Returns Nothing while the machine has no row yet, so callers can poll it inside Eventually;
    ''' otherwise columns 1 and 2 are joined, e.g. "OK" and "&lt; 1 minute ago" give "OK &lt; 1
    ''' minute ago".
    ''' </summary>
    Private Function MachineStatusText(ByVal sMachineName As String) As String
        Dim oRow As ListViewItem = C.Row(C.Form.ListViewMachines, sMachineName)
        Return If(oRow Is Nothing, Nothing, oRow.SubItems(1).Text + " " + oRow.SubItems(2).Text)
    End Function

    ''' <summary>
    ''' Removes the test's own machines from the console so later tests, such as the licence count
    ''' of 5 minus the machines present, see only the two real ones.
    ''' </summary>
    Private Sub Forget(ByVal ParamArray sMachineNames() As String)
        For Each sMachineName As String In sMachineNames
            ' The Contains check through C.Machine skips names already gone, since
            ' Collection.Remove raises an error for a missing key.
            If C.Machine(sMachineName) IsNot Nothing Then CType(C.Field("colMachines"), Collection).Remove(sMachineName)
        Next
    End Sub

    <Fact()> _
    Public Sub StartMinimizedShowsThisMachineAndTheForwardingQueue()
        ' The fixture answered the "PLEASE READ" dialog at start-up and kept all its text, so the
        ' install notice is checked here.
        Assert.Contains("Installing the SpiffSMARTMonitor data collection service", C.StartQuestion)
        Assert.True(C.StartInTray)
        Assert.Equal("Spiff SMART Monitor Enterprise", C.OnUI(Function() C.Form.Text))
        Assert.True(C.Eventually(Function() MachineStatusText(ThisMachine) = "OK < 1 minute ago"))
        Assert.True(C.Eventually(Function() C.Form.ToolStripStatusLabel1.Text = "Forwarding Queue: 0"))
        Assert.True(C.Eventually(Function() C.Form.ToolStripStatusLabel2.Text = ""))
    End Sub

    <Fact()> _
    Public Sub UninstallServiceRunsToItsErrorPath()
        C.Start(C.Form.UninstallServiceToolStripMenuItem)
        C.Answer("This will uninstall the SpiffSMARTMonitor data collection service", "OK")
        'Shell finds no service installer here: on a click, that shows the exception dialog (see My Project)
        Assert.True(C.Eventually(Function() TypeOf C.ClickError Is IO.FileNotFoundException))
        ' The status label still holds the text set before the failing step.
        Assert.Equal("Uninstalling data collection service", C.OnUI(Function() C.Form.ToolStripStatusLabel2.Text))
    End Sub

    <Fact()> _
    Public Sub MachineListShowsStatusRejectsOldItemsAndPrunes()
        C.Push(LibraryTests.NewItem("TESTADVISORY", 5, 100))
        C.Push(LibraryTests.NewItem("TESTPREFAILURE", 85, 36))
        RefreshMachines()
        Assert.True(C.Eventually(Function() MachineStatusText("TESTADVISORY") = "Advisory < 1 minute ago"))
        Assert.Equal("Pre-Failure < 1 minute ago", MachineStatusText("TESTPREFAILURE"))
        Assert.Equal(Color.LightCoral, C.Row(C.Form.ListViewMachines, "TESTPREFAILURE").BackColor)

        ' An item stamped five minutes in the past must be turned away, so TESTADVISORY still has
        ' one history item afterwards.
        Dim oOld As HistoryItem = LibraryTests.NewItem("TESTADVISORY", 85, 100)
        oOld.Timestamp = Now.AddMinutes(-5)
        C.Push(oOld)
        ' Pruning trace: TESTPREFAILURE holds its first item plus three new ones, 4 in all, cut to
        ' the 2 newest, so item 1 of the 1-based Collection is no longer the pre-failure item
        ' pushed first.
        CyleVex.My.MySettings.Default.NumberOfSamplesToKeep = 2
        For n As Integer = 1 To 3
            C.Push(LibraryTests.NewItem("TESTPREFAILURE", 85, 100))
        Next
        Assert.True(C.Eventually(Function() C.Machine("TESTPREFAILURE").colDriveInfoHistory.Count = 2 AndAlso _
                                            Not CType(C.Machine("TESTPREFAILURE").colDriveInfoHistory(1), HistoryItem).HasSMARTPreFailure))
        Assert.Equal(1, C.Machine("TESTADVISORY").colDriveInfoHistory.Count)
        ' The setting is shared by all tests, and the fixture resets it only once.
        CyleVex.My.MySettings.Default.NumberOfSamplesToKeep = 100
        Forget("TESTADVISORY", "TESTPREFAILURE")
    End Sub

    <Fact()> _
    Public Sub AlarmsShowTheBalloonPlayTheSoundAndCatchNoContact()
        ' Cleared first so an earlier test's balloon text cannot satisfy the check below.
        C.OnUI(Sub() C.Form.NotifyIcon1.BalloonTipText = "")
        C.Push(LibraryTests.NewItem("TESTALARM", 85, 36))
        RefreshMachines()
        Assert.True(C.Eventually(Function() C.Form.NotifyIcon1.BalloonTipText = "Spiff SMART Alarm"))
        Assert.True(C.OnUI(Function() C.Form.timerAlarmSound.Enabled))

        ' The last-added time is moved 90 minutes back, so the next refresh must raise the
        ' no-contact alarm for this machine.
        C.Machine("TESTALARM").TimestampLastHistoryAdded = Now.AddMinutes(-90)
        RefreshMachines()
        Assert.True(C.Eventually(Function() C.Machine("TESTALARM").HasNoContactAlarm))
        Assert.Contains("NOCONTACT|", C.Machine("TESTALARM").AlarmFingerprint)
        Forget("TESTALARM")
    End Sub

    <Fact()> _
    Public Sub AttributesOfTheSelectedMachineAndTheirChart()
        C.Click(C.Form.ListViewMachines, ThisMachine, MouseButtons.Left)
        Assert.True(C.Eventually(Function() C.Row(C.Form.ListView1, "CPU") IsNot Nothing))
        ' Group headers are joined with "|" so both the machine group and the drive group can be
        ' found in one string.
        Dim sGroups As String = C.OnUI(Function() String.Join("|", C.Form.ListView1.Groups.Cast(Of ListViewGroup).Select(Function(o) o.Header)))
        Assert.Contains("Machine " + ThisMachine + " (", sGroups)
        Assert.Contains("Physical Drive 0 (", sGroups)

        ' Attribute rows are keyed "00-" plus the attribute number; the chart title shows "00-194"
        ' as Physical Drive 0 Attribute 194.
        Dim oReallocated As ListViewItem = C.Row(C.Form.ListView1, "00-005")
        Assert.Equal("Reallocated Sectors Count", oReallocated.SubItems(1).Text)
        ' The row's Tag carries the attribute's description text.
        Assert.Contains("potential indicator of imminent electromechanical failure", CStr(oReallocated.Tag))

        C.Click(C.Form.ListView1, "00-194", MouseButtons.Left)
        Dim sChart As String = C.OnUI(Function() C.Form.Chart1.Text)
        Assert.Contains("Machine " + ThisMachine + " Physical Drive 0 Attribute 194 Temperature", sChart)
        Assert.Contains("Raw Word 1: 36", sChart)

        'an item without machine information: its disks are still listed and charted
        Dim oItem As HistoryItem = LibraryTests.NewItem("TESTNOMACHINEINFO", 85, 100)
        ' With no machine information the list must still show the disk rows, but no CPU row.
        oItem.MachineInfo = Nothing
        C.Push(oItem)
        C.Click(C.Form.ListViewMachines, "TESTNOMACHINEINFO", MouseButtons.Left)
        Assert.True(C.Eventually(Function() C.Row(C.Form.ListView1, "00-194") IsNot Nothing AndAlso C.Row(C.Form.ListView1, "CPU") Is Nothing))
        C.Click(C.Form.ListView1, "00-194", MouseButtons.Left)
        Assert.Contains("Machine TESTNOMACHINEINFO Physical Drive 0 Attribute 194 Temperature", C.OnUI(Function() C.Form.Chart1.Text))
        Forget("TESTNOMACHINEINFO")
    End Sub

    <Fact()> _
    Public Sub ShowRouteAndVersionNamesBothMachines()
        C.Click(C.Form.ListViewMachines, ConsoleFixture.SecondMachine, MouseButtons.Right)
        ' Start is used because the menu item opens a modal dialog that would block an Invoke
        ' until it closed.
        C.Start(C.Form.ShowRouteAndVersionToolStripMenuItem)
        Dim sRoute As String = C.Answer("Route and version information", "OK")
        ' The item was created by the second machine's service and forwarded to this machine, so
        ' the route names both.
        Assert.Contains("Item created at machine " + ConsoleFixture.SecondMachine + " version ", sRoute)
        Assert.Contains("Routed to machine " + ThisMachine + " version ", sRoute)
    End Sub

    <Fact()> _
    Public Sub IgnoreAlarmsTogglesAndTellsTheService()
        ' The loop toggles twice, expecting first the flipped value and then the original, so the
        ' test leaves the machine as it found it.
        Dim bIgnore As Boolean = C.Machine(ConsoleFixture.SecondMachine).IgnoreAlarms
        For Each bExpected As Boolean In {Not bIgnore, bIgnore}
            C.Click(C.Form.ListViewMachines, ConsoleFixture.SecondMachine, MouseButtons.Right)
            ' Called through OnUI rather than Start because no dialog opens; Invoke returns only
            ' after the handler is done, so the checks that follow see its result at once.
            C.OnUI(Sub() C.Form.IgnoreAlarmsToolStripMenuItem.PerformClick())
            Assert.Equal(bExpected, C.Machine(ConsoleFixture.SecondMachine).IgnoreAlarms)
            ' Asked of the service through its port, so this proves the console passed the change
            ' on, not just its own state.
            Assert.Equal(bExpected, C.ServiceStatus(ConsoleFixture.SecondMachine).IgnoreAlarms)
        Next
        ' When the loop ends with alarms no longer ignored, the machine's row must show OK again.
        If Not bIgnore Then Assert.True(C.Eventually(Function() MachineStatusText(ConsoleFixture.SecondMachine).StartsWith("OK")))
    End Sub

    <Fact()> _
    Public Sub RemoveMachineOnlyWhenConfirmed()
        C.Push(LibraryTests.NewItem("TESTREMOVE", 85, 100))
        ' The machine must be in colMachines before the refresh, or the list would be redrawn
        ' without its row.
        Assert.True(C.Eventually(Function() C.Machine("TESTREMOVE") IsNot Nothing))
        RefreshMachines()
        Assert.True(C.Eventually(Function() MachineStatusText("TESTREMOVE") IsNot Nothing))
        ' "No" comes first, so the machine is still there to be removed by "Yes" on the second
        ' pass.
        For Each sAnswer As String In {"No", "Yes"}
            C.Click(C.Form.ListViewMachines, "TESTREMOVE", MouseButtons.Right)
            C.Start(C.Form.ClearToolStripMenuItem)
            C.Answer("Are you sure you want to remove the machine?", sAnswer)
            If sAnswer = "No" Then Assert.NotNull(C.Machine("TESTREMOVE"))
        Next
        ' Polled, because the removal happens on the form's thread after the dialog closes.
        Assert.True(C.Eventually(Function() C.Machine("TESTREMOVE") Is Nothing))
    End Sub

    <Fact()> _
    Public Sub HideAndShowHiddenHoldAtTheService()
        C.Click(C.Form.ListViewMachines, ConsoleFixture.SecondMachine, MouseButtons.Right)
        C.OnUI(Sub() C.Form.HideToolStripMenuItem.PerformClick())
        Assert.True(C.Eventually(Function() C.Row(C.Form.ListViewMachines, ConsoleFixture.SecondMachine) Is Nothing))
        ' Hidden is checked at the service, so the flag outlives the console's own list.
        Assert.True(C.ServiceStatus(ConsoleFixture.SecondMachine).Hidden)

        C.OnUI(Sub() C.Form.ShowHiddenToolStripMenuItem.PerformClick())
        Assert.True(C.Eventually(Function() C.Row(C.Form.ListViewMachines, ConsoleFixture.SecondMachine) IsNot Nothing))
        Assert.False(C.ServiceStatus(ConsoleFixture.SecondMachine).Hidden)
        C.Click(C.Form.ListViewMachines, ConsoleFixture.SecondMachine, MouseButtons.Right)
        C.OnUI(Sub() C.Form.IgnoreAlarmsToolStripMenuItem.PerformClick())
    End Sub

    <Fact()> _
    Public Sub RebootAsksThisConsoleAndOnlyYesReboots()
        ' "No" then "Yes": what the services write to Console lands in ServiceOutput, which the
        ' fixture redirected.
        For Each sAnswer As String In {"No", "Yes"}
            C.Click(C.Form.ListViewMachines, ConsoleFixture.SecondMachine, MouseButtons.Right)
            C.OnUI(Sub() C.Form.RebootToolStripMenuItem.PerformClick())
            C.Answer("Are you sure you want to reboot " + ConsoleFixture.SecondMachine + "?", sAnswer)
        Next
        Assert.True(C.Eventually(Function() C.ServiceOutput.ToString.Contains(ConsoleFixture.SecondMachine + ": rebooting")))
        ' The earlier "No" must have left a cancelled line for the second machine.
        Assert.Contains(ConsoleFixture.SecondMachine + ": reboot cancelled", C.ServiceOutput.ToString)
        ' No reboot line may name this machine, so the command reached only the second machine's
        ' service.
        Assert.DoesNotContain(ThisMachine + ": reboot", C.ServiceOutput.ToString)
    End Sub

    'Opens Custom alarm settings on the CPU attribute of this machine, sets it in the dialog and sends the next item
    Private Function CustomAlarm(ByVal aSet As Action(Of CyleVex.frmCustomAlarmSetting)) As String
        C.Click(C.Form.ListViewMachines, ThisMachine, MouseButtons.Left)
        Assert.True(C.Eventually(Function() C.Row(C.Form.ListView1, "CPU") IsNot Nothing))
        C.Click(C.Form.ListView1, "CPU", MouseButtons.Right)
        C.Start(C.Form.CustomAlarmDetailsToolStripMenuItem)
        ' Dialog polls OpenForms until the settings dialog opened by Start appears.
        Dim frm As CyleVex.frmCustomAlarmSetting = C.Dialog(Of CyleVex.frmCustomAlarmSetting)()
        ' The dialog's controls belong to the form's thread, so the caller's changes run there.
        C.OnUI(Sub() aSet(frm))
        ' The dialog hides once OK or Cancel is clicked, and only then is the setting applied or
        ' dropped.
        Assert.True(C.Eventually(Function() Not frm.Visible))
        ' A fresh item makes the console judge the CPU attribute again under the new setting.
        C.Push(LibraryTests.NewItem(ThisMachine, 85, 100))
        C.OnUI(Sub() C.Form.timerUpdateSMART.Enabled = True)
        ' The newest item sits at index Count in the 1-based Collection; polling waits until it is
        ' the pushed one, whose first disk reads "TESTDISK".
        Assert.True(C.Eventually(Function() CType(C.Machine(ThisMachine).colDriveInfoHistory(C.Machine(ThisMachine).colDriveInfoHistory.Count), HistoryItem).DriveInfo.PhysicalDiskItems(0).HardwareName = "TESTDISK"))
        ' A fixed wait so the attribute list has been redrawn from that item before it is read.
        Threading.Thread.Sleep(1500)
        Dim oCPU As ListViewItem = C.Row(C.Form.ListView1, "CPU")
        ' Status and threshold columns joined, e.g. "Advisory" and "(90%)" give "Advisory (90%)".
        Return oCPU.SubItems(2).Text + " " + oCPU.SubItems(5).Text
    End Function

    <Fact()> _
    Public Sub CustomAlarmSetChangedAndRemovedThroughItsDialog()
        Assert.Equal("Advisory (90%)", CustomAlarm(Sub(frm)
                                                     frm.chkCustomThreshold.Checked = True
                                                     frm.nudThreshold.Value = 90
                                                     frm.btnOK.PerformClick()
                                                 End Sub))
        ' The service keeps the custom alarm for the machine's CPU with threshold 90.
        Assert.Contains("|Machine-CPU|90", C.Service("GETCUSTOMMACHINEALARMS")("CUSTOMMACHINEALARMS"))
        ' Cancel must drop the change to 10, so the alarm stays at 90.
        Assert.Equal("Advisory (90%)", CustomAlarm(Sub(frm)
                                                     frm.nudThreshold.Value = 10
                                                     frm.btnCancel.PerformClick()
                                                 End Sub))
        Assert.Equal("OK (80%)", CustomAlarm(Sub(frm)
                                               Assert.True(frm.chkCustomThreshold.Checked)
                                               frm.nudThreshold.Value = 80
                                               frm.btnOK.PerformClick()
                                           End Sub))
        ' With the custom threshold unchecked the threshold column shows "5%" without brackets and
        ' the service's list ends up empty.
        Assert.Equal("OK 5%", CustomAlarm(Sub(frm)
                                            frm.chkCustomThreshold.Checked = False
                                            frm.btnOK.PerformClick()
                                        End Sub))
        Assert.Equal("", C.Service("GETCUSTOMMACHINEALARMS")("CUSTOMMACHINEALARMS"))
    End Sub

    <Fact()> _
    Public Sub ItemDetailsShowTheAttributesDescription()
        C.Click(C.Form.ListViewMachines, ThisMachine, MouseButtons.Left)
        Assert.True(C.Eventually(Function() C.Row(C.Form.ListView1, "00-005") IsNot Nothing))
        C.Click(C.Form.ListView1, "00-005", MouseButtons.Right)
        C.Start(C.Form.ItemDetailsToolStripMenuItem)
        ' Answer returns all the dialog showed, so the description can be checked in it.
        Dim sDetails As String = C.Answer("Details for attribute 00-005", "OK")
        Assert.Contains("Reallocated Sectors Count", sDetails)
        Assert.Contains("in alarm if its Value is less than or equal to its Threshold", sDetails)
    End Sub

    'Opens File > Preferences, changes it in frmSettings and closes it with the button given
    Private Sub Preferences(ByVal aSet As Action(Of CyleVex.frmSettings))
        C.Start(C.Form.PreferencesToolStripMenuItem1)
        Dim frm As CyleVex.frmSettings = C.Dialog(Of CyleVex.frmSettings)()
        C.OnUI(Sub() aSet(frm))
        ' Either label text is accepted, so one wait serves both the OK and the Cancel path.
        Assert.True(C.Eventually(Function() C.Form.ToolStripStatusLabel2.Text = "Setting service settings" Or C.Form.ToolStripStatusLabel2.Text = ""))
    End Sub

    <Fact()> _
    Public Sub PreferencesStoreOnOKKeepOnCancelAndPruneHistory()
        ' Three items give this machine more history than the 2 kept after the change below.
        For n As Integer = 1 To 3
            C.Push(LibraryTests.NewItem(ThisMachine, 85, 100))
        Next
        Preferences(Sub(frm)
                        ' 10 minutes is the value after the fixture's settings reset.
                        Assert.Equal(10D, frm.nudCheckEveryMinutes.Value)
                        Assert.False(frm.txtForwardingEnterpriseAddress.Enabled)
                        frm.txtEmailServer.Text = "mail.test"
                        frm.nudNumberOfSamplesToKeep.Value = 2
                        frm.btnOK.PerformClick()
                    End Sub)
        ' OK must both send the email server to the service and store the samples count locally.
        Assert.Equal("mail.test", C.Service("GETSETTINGS")("EMAILSERVER"))
        Assert.Equal(2, CyleVex.My.MySettings.Default.NumberOfSamplesToKeep)
        Assert.True(C.Eventually(Function() C.Machine(ThisMachine).colDriveInfoHistory.Count = 2))

        Preferences(Sub(frm)
                        Assert.Equal("mail.test", frm.txtEmailServer.Text)
                        frm.txtEmailServer.Text = "other.test"
                        frm.nudNumberOfSamplesToKeep.Value = 100
                        frm.btnCancel.PerformClick()
                    End Sub)
        ' After Cancel neither the local setting nor the service's copy may change.
        Assert.Equal("mail.test", CyleVex.My.MySettings.Default.EmailServer)
        Assert.Equal(2, C.Service("GETSETTINGS")("NUMBEROFSAMPLESTOKEEP"))
        CyleVex.My.MySettings.Default.NumberOfSamplesToKeep = 100
    End Sub

    <Fact()> _
    Public Sub LicenceAllowsFiveClientsUnpaidAndTheRecheckRaisesIt()
        C.Start(C.Form.AboutToolStripMenuItem)
        Assert.Contains("Licensed client machines: 5", C.Answer("Spiff SMART Monitor Enterprise Version 3.4", "OK"))
        C.Start(C.Form.FeaturesOnDemandToolStripMenuItem)
        Dim sFeatures As String = C.Answer("Item Forwarding Not Activated", "Activate")
        Assert.Contains("was refused", C.Answer("was refused", "Close"))

        Dim colNames As New List(Of String)
        ' Room left under five clients; with the two fixture machines, nRoom is 3, and the loop
        ' pushes TESTCLIENT0 to TESTCLIENT3, one more than fits.
        Dim nRoom As Integer = 5 - CType(C.Field("colMachines"), Collection).Count
        For n As Integer = 0 To nRoom
            colNames.Add("TESTCLIENT" + n.ToString)
            C.Push(LibraryTests.NewItem(colNames(n), 85, 100))
        Next
        ' TESTCLIENT(nRoom-1) is the last that fits; the sleep then gives the extra item time to
        ' arrive before its absence is asserted.
        Assert.True(C.Eventually(Function() C.Machine(colNames(nRoom - 1)) IsNot Nothing))
        Threading.Thread.Sleep(1000)
        Assert.Null(C.Machine(colNames(nRoom)))

        'a test's own activated counter of client machines: the 15 s re-check takes it up
        C.Field("oFeatures").AddFeatureIfNotExist("UniqueGUID|D7189D2E-764F-4C5E-8D4D-2C9A5B98CA1C||2|Client machines|Activated|||")
        ' The handler is called directly rather than waiting 15 s for the timer.
        C.CallPrivate("Timer2_Elapsed", Nothing, Nothing)
        ' After the re-check the client that was refused is accepted.
        C.Push(LibraryTests.NewItem(colNames(nRoom), 85, 100))
        Assert.True(C.Eventually(Function() C.Machine(colNames(nRoom)) IsNot Nothing))
        Forget(colNames.ToArray)
    End Sub

    <Fact()> _
    Public Sub TrayTakesTheMinimizedWindowAndRestoresIt()
        ' Each of the three restore handlers is tried from the tray in turn.
        For Each sRestore As String In New String() {"RestoreToolStripMenuItem_Click", "NotifyIcon1_DoubleClick", "NotifyIcon1_BalloonTipClicked"}
            C.OnUI(Sub() C.Form.WindowState = FormWindowState.Minimized)
            Assert.True(C.Eventually(Function() C.Form.NotifyIcon1.Visible And C.Form.WindowState = FormWindowState.Minimized), "in the tray")
            ' The handler runs on the form's thread with the form as its sender.
            C.CallPrivate(sRestore, C.Form, EventArgs.Empty)
            'what SizeChanged does on a restore (WindowState alone reads Normal with the window still in the tray under
            'Mono), and WindowState read only after it: an earlier read would do the handler's own Mono step for it
            Assert.True(C.Eventually(Function() C.Form.ShowInTaskbar AndAlso Not C.Form.NotifyIcon1.Visible AndAlso C.Form.WindowState = FormWindowState.Normal), sRestore)
        Next
    End Sub
End Class
