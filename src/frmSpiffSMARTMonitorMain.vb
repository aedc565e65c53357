Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports SpiffSMARTMonitorLib
Imports System.Xml

Public Class frmSpiffSMARTMonitorMain

    ''' <summary>
    ''' Shown in the title bar, the tray tooltip, the About box and the dialogs, and handed to every
    ''' TCPSession. Field initializers run in declaration order, so this value is already set when
    ''' oFeatures is built from it further down.
    ''' </summary>
    Private AppName As String = "Spiff SMART Monitor Enterprise"
    Private AppVersion As String = "3.4"
    Private AppAuthor As String = "BranoRix"
    Private AppCopyright As String = "© 2009 by BranoRix, all rights reserved."
    Private AppWebLink As String = "http://branorix.example"
    Private AppComment As String = "Icons under Creative Commons Attribution 3.0 License from VistaICO.com" + vbCrLf + vbCrLf

    ''' <summary>
    ''' Key into colMachines for the machine whose attributes and chart are shown. It starts as the
    ''' local machine, and Hide resets it to the local machine.
    ''' </summary>
    Private SelectedMachineName As String = Environment.MachineName
    ''' <summary>
    ''' Holds the Text of the chosen ListView1 item: a bare machine attribute ID, or a two-digit
    ''' disk number, a dash and the drive attribute IDText, such as "03-IDText". UpdateChart matches
    ''' history against exactly this form, and an empty value means nothing is selected.
    ''' </summary>
    Private SelectedSmartAttributeID As String = ""

    Private PendingToEnterpiseHistoryItem As HistoryItem
    ''' <summary>
    ''' Machines keyed by machine name in a 1-based VB Collection. Entries are added by
    ''' AddHistoryItem (up to lAllowedNumberOfClients) and by SyncMachineStatusWithService, and
    ''' removed by ClearToolStripMenuItem_Click.
    ''' </summary>
    Private colMachines As New Collection
    ''' <summary>
    ''' Machines waiting for an alarm notice, keyed by name plus "-" plus AlarmFingerprint. The same
    ''' machine in the same alarm state is therefore queued once until timerProcessAlarms removes
    ''' that entry.
    ''' </summary>
    Private colAlarmMachines As New Collection
    ''' <summary>
    ''' Filled by the TCPSession threads started in TCPListenLocal and drained oldest-first on the
    ''' UI thread by timerInboundHistoryItems_Tick.
    ''' </summary>
    Private colInboundHistoryItems As New Collection
    Private tcpListenerLocal As TcpListener
    Private thrdListenerLocal As Thread

    ''' <summary>
    ''' Custom alarm settings deserialized from My.Settings.CustomMachineAlarms and applied to each
    ''' new item in AddHistoryItem; CustomAlarmDetailsToolStripMenuItem_Click replaces the
    ''' collection after editing.
    ''' </summary>
    Private colCustomMachineAlarms As New Collection

    Private ForwardQueueDepth As Long = 0

    Dim oFeatures As FeaturesOnDemand.Features = New FeaturesOnDemand.Features(My.Settings, AppName, True, "")
    ''' <summary>
    ''' Client cap: a base of 5 plus the counter sum for this feature GUID, so a counter sum of 10
    ''' allows 15 machines. Timer2_Elapsed recomputes it the same way and sends any change to the
    ''' service.
    ''' </summary>
    Dim lAllowedNumberOfClients As Long = 5 + oFeatures.CounterSum("D7189D2E-764F-4C5E-8D4D-2C9A5B98CA1C")

    ''' <summary>
    ''' Runs forever on thrdListenerLocal and ends only when FormClosing aborts the thread. Each
    ''' accepted connection gets its own TCPSession and thread, which receive the shared inbound
    ''' collection and this form, so this loop goes straight back to accepting.
    ''' </summary>
    Private Sub TCPListenLocal()
        Dim tcpClientLocal As TcpClient
        While 1 = 1
            Try
                'so that the catch closes no connection that an earlier session holds
                tcpClientLocal = Nothing
                ' Blocks until a client connects. If it throws, tcpClientLocal stays Nothing; the
                ' Connected check in the Catch then throws too, and the inner Catch swallows that.
                tcpClientLocal = tcpListenerLocal.AcceptTcpClient
                Dim oSession As New TCPSession(colInboundHistoryItems, _
                                               tcpClientLocal, _
                                               Me.AppName, _
                                               Me)
                Dim threadSession As Thread = New Thread(AddressOf oSession.ProcessRequest)
                threadSession.Start()

            Catch ex As Exception
                Try
                    If tcpClientLocal.Connected Then
                        tcpClientLocal.Close()
                    End If
                Catch ex2 As Exception
                End Try
            End Try
        End While
    End Sub
    ''' <summary>
    ''' Each call replaces the status text and restarts the clear timer, so a message stays up for
    ''' one full timerStatusClear interval after the last call. StatusStrip1 is refreshed at once
    ''' because several callers run long blocking loops on the UI thread.
    ''' </summary>
    Private Sub Status(ByVal sText As String)
        ToolStripStatusLabel2.Text = sText
        StatusStrip1.Refresh()

        'used to clear status, stop the timer and restart the timer in the tick event
        timerStatusClear.Enabled = False
        timerStatusClear.Enabled = True
    End Sub
    ''' <summary>
    ''' Loops until the service exists or the user picks Quit, running InstallUtil and polling for
    ''' up to 30 seconds after each attempt. It then tries to start the service, polling once a
    ''' second for up to 30 seconds. Every failure inside is swallowed, so the caller always
    ''' continues with Init.
    ''' </summary>
    Private Sub StartService()
        Dim bInstalled As Boolean
        Dim bInstallServiceNow As Boolean
        Dim bRunning As Boolean
        Try
            bInstalled = True

            Dim sServiceName As String = "SpiffSMARTMonitor"
            Dim sServiceEXE As String = "SpiffSMARTMonitorService.exe"

            bInstalled = IsServiceInstalled(sServiceName)
            While Not bInstalled
                ' Major version 6 and above is Windows Vista and later, where the notice about the
                ' administrator prompt is shown before installing.
                If Environment.OSVersion.Version.Major >= 6 Then
                    GenericDialog.Dialogs.PrivateMsgBox(Me, _
                                                        Me.Icon, _
                                                        Me.Text, _
                                                        "PLEASE READ" + vbCrLf + vbCrLf + _
                                                        "Installing the " + sServiceName + " data collection service." + vbCrLf + vbCrLf + _
                                                        "The service collects the drive status information using WMI (Windows Management Instrumentation)." + vbCrLf + vbCrLf + _
                                                        "For this version of Windows, WMI requires administrator access. You will be prompted for administrator credentials by the .Net service installer, " + AppName + " does not know or store the credentials." + vbCrLf + vbCrLf + _
                                                        "If username is a domain administrator enter it in the form domain\username, if an administrator on the local machine enter it in the form " + Environment.MachineName + "\username.", _
                                                        "OK", "", "", 1, True, -1, False)
                End If

                Application.DoEvents()

                ' Records that an install was tried in this call, so the failure message further
                ' down appears only after a fresh installation.
                bInstallServiceNow = True

                Status("Installing data collection service")
                ' Both paths are quoted so that a startup folder containing spaces still works:
                ' "<startup>\Service\InstallUtil.exe"
                ' "<startup>\Service\SpiffSMARTMonitorService.exe".
                Dim sInstallCMD As String = """" + Application.StartupPath + "\Service\InstallUtil.exe"" " + """" + Application.StartupPath + "\Service\" + sServiceEXE + """"
                ' Runs hidden, and Wait=True blocks until InstallUtil exits before polling begins.
                Shell(sInstallCMD, vbHide, True)

                Dim tmStart As DateTime = Now
                Do
                    ' Shows the remaining seconds: after 12.4 seconds, start+30s minus now is 17.6
                    ' seconds, and its Seconds part reads 17.
                    Status("Checking data collection service " + (tmStart.AddSeconds(30) - Now).Seconds.ToString + "...")
                    bInstalled = IsServiceInstalled(sServiceName)
                    Application.DoEvents()
                    Thread.Sleep(1000)
                Loop Until (tmStart.AddSeconds(30) < Now) Or (bInstalled = True)
                If Not bInstalled Then
                    ' PrivateMsgBox returns the clicked button's label, compared upper-cased. Quit
                    ' leaves without starting the service; Try Again goes round the While loop and
                    ' runs the installer again.
                    If "QUIT" = GenericDialog.Dialogs.PrivateMsgBox(Me, _
                             Me.Icon, _
                             Me.Text, _
                             "The data collection service failed to install.", _
                             "Quit", _
                             "Try Again", "", 1, False, -1, False).ToUpper Then
                        Exit Sub
                    End If
                End If
            End While

            If IsServiceRunning(sServiceName) Then
                bRunning = True
                Status("Data collection service is running")
            Else
                Dim tmStart As DateTime = Now
                Do
                    ' A new controller is made on each attempt. Start throws when the service is
                    ' already starting or cannot start; that is ignored, and the outcome is judged
                    ' only by IsServiceRunning.
                    Dim oServiceController As New ServiceProcess.ServiceController
                    oServiceController.ServiceName = sServiceName
                    Try
                        Status("Checking data collection service " + (tmStart.AddSeconds(30) - Now).Seconds.ToString + "...")
                        oServiceController.Start()
                    Catch ex As Exception
                    End Try
                    bRunning = IsServiceRunning(sServiceName)
                    Application.DoEvents()
                    Thread.Sleep(1000)
                Loop Until (tmStart.AddSeconds(30) < Now) Or (bRunning = True)
            End If

            ' Reached either when the service was already running or after the 30-second start
            ' loop ends.
            If Not bRunning Then
                Status("Data collection service failed to start")
                If bInstallServiceNow Then
                    GenericDialog.Dialogs.PrivateMsgBox(Me, Me.Icon, Me.Text, _
                                                        "The data collection service failed to start after installation. Please use Start menu/control panel/administrative tools/services, to check the service and to enter proper logon credentials.", _
                                                        "OK", "", "", 1, False, -1, False)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reading Status throws when no service has that name, so any exception on the read counts as
    ''' not installed. The status value itself is not used.
    ''' </summary>
    Private Function IsServiceInstalled(ByVal sServicename As String) As Boolean

        Dim bFound As Boolean = True

        Dim oServiceController As New ServiceProcess.ServiceController
        Try
            oServiceController.ServiceName = sServicename
            Dim stat As System.ServiceProcess.ServiceControllerStatus = oServiceController.Status

        Catch ex As Exception
            bFound = False
        End Try

        Return bFound

    End Function
    ''' <summary>
    ''' Only the Running state counts. StartPending, Paused and every other state, and any
    ''' exception, give False.
    ''' </summary>
    Private Function IsServiceRunning(ByVal sServicename As String) As Boolean

        Dim bRunning As Boolean = False

        Dim oServiceController As New ServiceProcess.ServiceController
        Try
            oServiceController.ServiceName = sServicename
            Select Case oServiceController.Status
                Case ServiceProcess.ServiceControllerStatus.Running
                    bRunning = True

                Case Else
                    bRunning = False
            End Select
        Catch ex As Exception
            bRunning = False
        End Try

        Return bRunning

    End Function
    ''' <summary>
    ''' bNoPrompt is True only from Timer2_Elapsed. The dialog's first button is Cancel and its
    ''' second is OK, and the result is compared case-sensitively with "OK", so any other result
    ''' leaves the service alone.
    ''' </summary>
    Private Sub UninstallService(ByVal bNoPrompt As Boolean)

        Dim sServiceName As String = "SpiffSMARTMonitor"
        Dim sServiceEXE As String = "SpiffSMARTMonitorService.exe"

        If Not bNoPrompt Then
            If "OK" <> GenericDialog.Dialogs.PrivateMsgBox(Me, _
                                                   Me.Icon, _
                                                   Me.Text, _
                                                   "This will uninstall the " + sServiceName + " data collection service." + vbCrLf + vbCrLf + _
                                                   "If you want to re-install the service in the future, just restart this application.", _
                                                   "Cancel", _
                                                   "OK", "", 1, False, -1, False) Then
                Exit Sub
            End If
        End If

        Application.DoEvents()

        Try
            Status("Stopping data collection service")
            Dim oServiceController As New ServiceProcess.ServiceController
            oServiceController.ServiceName = sServiceName
            ' Stop fails when the service is not running or missing. The error is ignored so that
            ' the uninstall still runs.
            oServiceController.Stop()
        Catch ex As Exception

        End Try

        Status("Uninstalling data collection service")
        ' Same command as in StartService plus /u, which makes InstallUtil uninstall the
        ' assembly's service.
        Dim sUninstallCMD As String = """" + Application.StartupPath + "\Service\InstallUtil.exe"" " + """" + Application.StartupPath + "\Service\" + sServiceEXE + """" + " /u"
        Shell(sUninstallCMD, vbHide, True)

        ' Shell waits for InstallUtil, so the check runs after it has finished. A service still
        ' marked for deletion can still show as installed here.
        Dim bInstalled As Boolean = IsServiceInstalled(sServiceName)

        If bInstalled Then
            Status("Data collection service did not uninstall")
        Else
            Status("Data collection service uninstalled")
        End If

    End Sub
    ''' <summary>
    ''' Aborts the listener thread, which is blocked in AcceptTcpClient, and then kills the whole
    ''' process. Session threads and anything else still running end with it, and nothing after this
    ''' handler runs.
    ''' </summary>
    Private Sub frmSpiffSMARTMonitorMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try
            thrdListenerLocal.Abort()
        Catch ex As Exception

        End Try

        Try
            System.Diagnostics.Process.GetCurrentProcess.Kill()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub frmSpiffSMARTMonitorMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Windows raises Load once; Mono raises it again when ShowInTaskbar recreates the window
        Static bLoaded As Boolean
        If bLoaded Then Exit Sub
        bLoaded = True

        ' Adds the pipe-separated record for the Item Forwarding feature when it is missing;
        ' PreferencesToolStripMenuItem1_Click later checks the same GUID with FeatureActive.
        oFeatures.AddFeatureIfNotExist("UniqueGUID|5E265D29-4D40-4411-BC6A-D4743550ED1D||0|Item Forwarding|Not Activated|FailureOrPendingReason|Key|User|Timestamp")

        'Create the image lists' handles first, as Windows does with the list views: Mono keeps an image added
        'before then by reference, and the loop disposes each one it adds
        Dim hSmallImages As IntPtr = ilSmallImages.Handle
        Dim hLargeImages As IntPtr = ilLargeImages.Handle
        ' Each source image is drawn unscaled onto a fresh bitmap, then resampled bicubically to
        ' 128x128 for ilLargeImages and 16x16 for ilSmallImages. Both lists therefore keep the
        ' source order, and the ImageIndex values 1 to 4 used by the list views refer to the same
        ' pictures in either list.
        For Each oImage As Image In ImageList1.Images
            Dim bm As New Bitmap(oImage.Width, oImage.Height)
            Dim gr As Graphics = Graphics.FromImage(bm)
            gr.DrawImageUnscaled(oImage, New Point(0, 0))
            gr.Dispose()

            Dim bmScaled As New Bitmap(128, 128)
            gr = Graphics.FromImage(bmScaled)
            gr.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            gr.DrawImage(bm, New Rectangle(0, 0, 128, 128), New Rectangle(0, 0, bm.Width, bm.Height), GraphicsUnit.Pixel)
            gr.Dispose()
            Me.ilLargeImages.Images.Add(bmScaled)
            bmScaled.Dispose()

            bmScaled = New Bitmap(16, 16)
            gr = Graphics.FromImage(bmScaled)
            gr.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            gr.DrawImage(bm, New Rectangle(0, 0, 16, 16), New Rectangle(0, 0, bm.Width, bm.Height), GraphicsUnit.Pixel)
            gr.Dispose()
            Me.ilSmallImages.Images.Add(bmScaled)
            bmScaled.Dispose()

            gr.Dispose()
            bm.Dispose()
        Next


        ' Index 1 is the normal application icon; UpdateMachines switches it to warning or error
        ' later.
        SetIcon(1)
        Me.Text = AppName
        Me.NotifyIcon1.Text = AppName

        ' The -MIN switch is matched case-insensitively, and only its first occurrence matters.
        For Each sCmd As String In My.Application.CommandLineArgs
            If sCmd.ToUpper = "-MIN" Then
                'Minimize once the form is shown: Mono hangs recreating the handle (ShowInTaskbar) while it is first shown
                Me.BeginInvoke(New MethodInvoker(Sub() Me.WindowState = FormWindowState.Minimized))
                Exit For
            End If
        Next

        ' Init runs from the first Timer1 tick rather than from here, so the form is created
        ' before the service install, the dialogs and the blocking network calls begin.
        Me.Timer1.Enabled = True
    End Sub
    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        GenericDialog.Dialogs.PrivateMsgBox(Me, Me.Icon, Me.AppName, _
                                            AppName + " Version " + AppVersion + vbCrLf + vbCrLf + AppWebLink + vbCrLf + vbCrLf + AppCopyright + vbCrLf + vbCrLf + AppComment + vbCrLf + "Licensed client machines: " & lAllowedNumberOfClients, _
                                            "OK", "", "", 5, False, -1, False)
    End Sub
    ''' <summary>
    ''' 1 selects the normal icon, 3 the warning icon and 4 the error icon; 2 and any other value
    ''' leave the current icon unchanged. The tray icon is updated only while it is visible.
    ''' </summary>
    Private Sub SetIcon(ByVal index As Long)
        Select Case index
            Case 1
                Me.Icon = My.Resources.Resource1.icon
            Case 2

            Case 3
                Me.Icon = My.Resources.Resource1.Warning
            Case 4
                Me.Icon = My.Resources.Resource1._Error
            Case Else
        End Select
        If NotifyIcon1.Visible = True Then NotifyIcon1.Icon = Me.Icon
    End Sub
    ''' <summary>
    ''' Order matters: the listener must be running before the service is asked for items, and
    ''' StartService must finish before any command is sent. If no local address resolves, the form
    ''' closes. If the listener cannot start, for example because the port is taken, Init returns
    ''' silently and none of the later steps run.
    ''' </summary>
    Private Sub Init()

        colCustomMachineAlarms = Utility.DeSerializeCustomAlarmSettings(My.Settings.CustomMachineAlarms)

        Try
            Dim objIP As IPEndPoint = Nothing
            ' Resolves this machine's own name, preferring an IPv4 address, so the listener binds
            ' to that one address rather than to all interfaces.
            Dim ipLocal As IPAddress = Utility.GetIPAddressByMachineName(Environment.MachineName, Utility.IPAddressPreference.IPv4ElseIPv6Any)
            If ipLocal Is Nothing Then
                GenericDialog.Dialogs.PrivateMsgBox(Me, Me.Icon, Me.AppName, "This machine does not seem to have either IPv4 or IPv6 installed." + vbCrLf + vbCrLf + AppName + " will now exit.", "OK", "", "", 1, False, -1, False)
                Me.Close()
                Exit Sub
            End If
            ' Inbound items arrive on port 24856; commands go out to the service on port 24857 in
            ' SendCommandsToServiceByMachineName.
            objIP = New IPEndPoint(ipLocal, 24856)

            tcpListenerLocal = New TcpListener(objIP)
            tcpListenerLocal.Start()
        Catch ex As Exception
            Exit Sub
        End Try

        thrdListenerLocal = New Thread(AddressOf TCPListenLocal)
        thrdListenerLocal.Start()

        Me.timerInboundHistoryItems.Enabled = True

        StartService()

        Status("Syncing with service")
        ' Creates machine entries with their stored IgnoreAlarms and Hidden flags before any item
        ' for them is processed.
        SyncMachineStatusWithService()

        Status("Asking for items from service")
        Dim dictCommands As New Dictionary(Of String, Object)
        dictCommands.Add("GETMACHINECOLLECTION", "<ALL>")
        ' The returned dictionary is discarded here.
        SendCommandsToServiceByMachineName(Environment.MachineName, dictCommands)

        ' The first machine-list refresh comes after 5 seconds; timerUpdateMachines_Tick sets 10
        ' seconds from then on.
        timerUpdateMachines.Interval = 5000

        dictCommands = New Dictionary(Of String, Object)
        dictCommands.Add("LICENSEDNUMBEROFCLIENTS", lAllowedNumberOfClients)
        SendCommandsToServiceByMachineName(Environment.MachineName, dictCommands)

        ' Starts the periodic licence recheck in Timer2_Elapsed.
        Timer2.Enabled = True
    End Sub
    ''' <summary>
    ''' Files one item under its machine. An unknown machine is created only while colMachines holds
    ''' fewer entries than the licence allows: with a cap of 5 and 5 machines present, a sixth
    ''' machine's item is dropped with a status message. An item no newer than the machine's latest
    ''' is rejected. The previous latest item is stripped of bulky data, custom alarms are
    ''' evaluated, the item is appended, and the oldest items are pruned down to
    ''' NumberOfSamplesToKeep. Every exception is swallowed.
    ''' </summary>
    Public Sub AddHistoryItem(ByVal aHistoryItem As HistoryItem)
        Try
            Dim sMachine As String = aHistoryItem.MachineName
            If Not colMachines.Contains(sMachine) Then
                If lAllowedNumberOfClients > colMachines.Count Then
                    Try
                        Dim oNewMachine As New Machine
                        oNewMachine.MachineName = sMachine
                        ' Adding an existing key throws; that is swallowed, and the lookup below
                        ' still finds the machine.
                        colMachines.Add(oNewMachine, sMachine)
                    Catch ex As Exception
                    End Try
                Else
                    Me.Status("Number of clients exceeds licensed number of clients.") 'on the add
                    Exit Sub
                End If
            End If

            ' A string index looks the Collection up by key, not by position.
            Dim oMachine As Machine = colMachines(sMachine)

            'If NOT CurrentHistoryItem has same timestamp as aHistoryItem
            If oMachine.colDriveInfoHistory.Count > 0 Then
                ' Items are always appended, so the 1-based index Count is the latest item.
                Dim oCurrentHistoryItem As HistoryItem = oMachine.colDriveInfoHistory.Item(oMachine.colDriveInfoHistory.Count)
                ' An equal timestamp is rejected too, so an item received twice is stored only
                ' once.
                If oCurrentHistoryItem.Timestamp >= aHistoryItem.Timestamp Then
                    'reject this item
                    GoTo ExitNow
                End If
            End If

            'PRESERVEMEMORY (CLEAN UP STUFF WE DONT CARE ABOUT)
            'Null the stuff in the CURRENTRECORD that has figured into all needed client history calcs
            'And WE ARE NEVER GOING TO DISPLAY AGAIN
            'NULL SMARTDATA, NULL SMARTTHRESHOLDS, NULL SMARTATTRIBUTE.DESCRIPTIONLONG

            If oMachine.colDriveInfoHistory.Count > 0 Then
                ' Only the item about to stop being the latest is trimmed. UpdateSMART reads only
                ' the latest item, and UpdateChart reads only IDs, descriptions and RawWord values
                ' from older ones, which are kept.
                Dim oCurrentHistoryItem As HistoryItem = oMachine.colDriveInfoHistory.Item(oMachine.colDriveInfoHistory.Count) 'get current record

                For Each oPhysicalDiskItem As DriveInformation.PhysicalDisk In oCurrentHistoryItem.DriveInfo.PhysicalDiskItems
                    oPhysicalDiskItem.SMARTData = Nothing
                    oPhysicalDiskItem.SMARTThreasholds = Nothing

                    'clear the longdescriptions
                    For Each oSMARTAttribute As DriveInformation.SMARTAttribute In oPhysicalDiskItem.SMART
                        oSMARTAttribute.DescriptionLong = Nothing
                    Next

                Next
            End If

            'COMPUTE ALARMS
            Utility.ProcessCustomAlarmSettings(colCustomMachineAlarms, aHistoryItem)

            'ADD THIS TO COLLECTION AS MOST RECENT RECORD
            oMachine.colDriveInfoHistory.Add(aHistoryItem)

            Try
                ' Read and cleared by timerUpdateMachines_Tick for the selected machine, which
                ' then repaints the attribute view.
                oMachine.LastestItemNeedsPainting = True
            Catch ex As Exception
            End Try

            ' Basis of LastHistoryAddedMinutesAgo and the no-contact alarm in
            ' CalcAlarmsForAllMachines.
            oMachine.TimestampLastHistoryAdded = Now

            oMachine.HasSMARTAdvisory = aHistoryItem.HasSMARTAdvisory
            oMachine.HasSMARTPreFailure = aHistoryItem.HasSMARTPreFailure
            ' Replacing the fingerprint on each item also drops any "NOCONTACT|" suffix added
            ' earlier, so the no-contact alarm resets when data arrives again.
            oMachine.AlarmFingerprint = aHistoryItem.AlarmFingerprint


            Try
                'PRUNE IF HISTORY IS TOO LONG 
                Do While oMachine.colDriveInfoHistory.Count > My.Settings.NumberOfSamplesToKeep
                    ' Removes from the front, which is the oldest item. With 48 samples kept and
                    ' 49 stored, one pass removes one item.
                    oMachine.colDriveInfoHistory.Remove(1)
                Loop
            Catch ex As Exception
            End Try

ExitNow:
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' For each machine: derives whole minutes since the last item and the no-contact state, notes
    ''' whether the fingerprint changed since the last pass, and queues the machine for a notice if
    ''' it is in any alarm or its state changed. Machines with IgnoreAlarms are never queued.
    ''' </summary>
    Private Sub CalcAlarmsForAllMachines()
        For Each oMachine As Machine In colMachines
            'Heartbeat info
            oMachine.LastHistoryAddedMinutesAgo = Int((Now - oMachine.TimestampLastHistoryAdded).TotalMinutes)
            If My.Settings.AlarmOnNoContact Then
                ' With NoContactAlarmMinutes at 30, a machine last heard from 31 minutes ago goes
                ' into alarm, and its fingerprint gains "NOCONTACT|" once, on that transition
                ' only.
                If oMachine.LastHistoryAddedMinutesAgo >= My.Settings.NoContactAlarmMinutes Then
                    If Not oMachine.HasNoContactAlarm Then
                        oMachine.AlarmFingerprint += "NOCONTACT|"
                    End If
                    oMachine.HasNoContactAlarm = True
                Else
                    oMachine.HasNoContactAlarm = False
                End If
            Else
                oMachine.HasNoContactAlarm = False
            End If

            ' A changed fingerprint, from a new item or from the no-contact suffix, marks the
            ' machine so that it is queued even when no alarm flag is set.
            If oMachine.AlarmFingerprint <> oMachine.LastAlarmFingerprint Then
                oMachine.LastAlarmFingerprint = oMachine.AlarmFingerprint
                oMachine.AlarmStateChanged = True
            End If

            If oMachine.HasNoContactAlarm Or _
               oMachine.AlarmStateChanged Or _
               oMachine.HasSMARTAdvisory Or _
               oMachine.HasSMARTPreFailure Then
                ' The queue key includes the fingerprint, so the same machine can be queued again
                ' as soon as its alarm state differs.
                If Not colAlarmMachines.Contains(oMachine.MachineName + "-" + oMachine.AlarmFingerprint) Then
                    If Not oMachine.IgnoreAlarms Then
                        colAlarmMachines.Add(oMachine, oMachine.MachineName + "-" + oMachine.AlarmFingerprint)
                        ' timerProcessAlarms is armed only here, once there is something to
                        ' announce.
                        timerProcessAlarms.Enabled = True
                    End If
                End If
            End If

        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the machine list from scratch, skipping hidden machines, and sets the window and
    ''' tray icon from the visible machines whose alarms are not ignored. When UpdateChildren is
    ''' True, the attribute view is redrawn later through timerUpdateSMART.
    ''' </summary>
    Private Sub UpdateMachines(ByVal UpdateChildren As Boolean)

        Me.ListViewMachines.Items.Clear()

        Dim bHasSMARTAdvisory As Boolean
        Dim bHasSMARTPreFailure As Boolean
        Dim bHasNoContactAlarm As Boolean
        For Each oMachine As Machine In colMachines
            If Not oMachine.Hidden Then

                Dim itmFront As New ListViewItem
                itmFront.Text = oMachine.MachineName
                Dim sStatus As String = ""
                itmFront.ImageIndex = 1
                sStatus = "OK"
                ' Later checks override earlier ones, so the precedence is Pre-Failure, then
                ' Advisory, then Not Updating, then OK.
                If oMachine.HasNoContactAlarm Then
                    itmFront.BackColor = Color.LemonChiffon
                    itmFront.ImageIndex = 3
                    sStatus = "Not Updating"
                End If
                If oMachine.HasSMARTAdvisory Then
                    itmFront.BackColor = Color.LemonChiffon
                    itmFront.ImageIndex = 3
                    sStatus = "Advisory"
                End If
                If oMachine.HasSMARTPreFailure Then
                    itmFront.BackColor = Color.LightCoral
                    itmFront.ImageIndex = 4
                    sStatus = "Pre-Failure"
                End If

                ' This only changes the text; the colour and image still show the alarm state.
                If oMachine.IgnoreAlarms Then
                    sStatus = "Ignore Alarms"
                End If

                ' Keeps the user's selection across the rebuild.
                If SelectedMachineName = oMachine.MachineName Then
                    itmFront.Selected = True
                End If

                itmFront.SubItems.Add(sStatus)

                Dim nTime As Long = 0
                nTime = oMachine.LastHistoryAddedMinutesAgo
                Dim sTime As String
                ' 0 shows "< 1 minute ago", 1 shows "1 minute ago", and 7 shows "7 minutes ago".
                If nTime = 0 Then
                    sTime = "< 1 minute ago"
                ElseIf nTime = 1 Then
                    sTime = "" + nTime.ToString + " minute ago"
                Else
                    sTime = "" + nTime.ToString + " minutes ago"
                End If

                itmFront.SubItems.Add(sTime)


                Me.ListViewMachines.Items.Add(itmFront)

                If Not oMachine.IgnoreAlarms Then
                    If My.Settings.AlarmOnNoContact Then
                        ' Recomputed from the settings rather than from HasNoContactAlarm, so the
                        ' icon follows the current setting even between CalcAlarmsForAllMachines
                        ' passes.
                        If oMachine.LastHistoryAddedMinutesAgo >= My.Settings.NoContactAlarmMinutes Then
                            bHasNoContactAlarm = True
                        End If
                    End If
                    If oMachine.HasSMARTAdvisory Then
                        bHasSMARTAdvisory = True
                    End If
                    If oMachine.HasSMARTPreFailure Then
                        bHasSMARTPreFailure = True
                    End If
                End If
            End If
        Next

        Dim bForwardQueueOverflow As Boolean
        If bHasSMARTAdvisory Or bForwardQueueOverflow Or bHasNoContactAlarm Then
            SetIcon(3)
        End If

        ' Runs after the warning case, so any pre-failure machine makes the error icon win.
        If bHasSMARTPreFailure Then
            SetIcon(4)
        End If

        If Not bHasSMARTAdvisory And Not bHasSMARTPreFailure And Not bForwardQueueOverflow And Not bHasNoContactAlarm Then
            SetIcon(1)
        End If


        If UpdateChildren Then
            'UPDATE THE SMART
            Me.timerUpdateSMART.Enabled = False
            Me.timerUpdateSMART.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' Fills ListView1 from the selected machine's latest item: first a group for the machine
    ''' attributes, then one group per physical disk in ascending disk number. Each item's Tag holds
    ''' the text shown by ItemDetailsToolStripMenuItem_Click, and the item matching
    ''' SelectedSmartAttributeID is reselected. Errors, such as a machine with no history, leave the
    ''' list partly built, and UpdateChart still runs at the end.
    ''' </summary>
    Private Sub UpdateSMART()
        Try
            If SelectedMachineName = "" Then Exit Sub

            Me.ListView1.OwnerDraw = True

            Dim oMachine As Machine = colMachines(SelectedMachineName)
            ' Item(0) throws when the machine has no history yet; the outer Catch handles that.
            Dim oCurrentHistoryItem As HistoryItem = oMachine.colDriveInfoHistory.Item(oMachine.colDriveInfoHistory.Count)

            ListView1.Groups.Clear()
            ListView1.Items.Clear()

            'DISPLAY THE MACHINE ATTRIBUTES
            Dim oMachineInfo As MachineInformation = oCurrentHistoryItem.MachineInfo
            If oMachineInfo IsNot Nothing Then
                ListView1.Groups.Add("Machine" + oMachine.MachineName, "Machine " + oCurrentHistoryItem.MachineName + " (" + oCurrentHistoryItem.MachineInfo.OS.OSVersionBestInterpreted + ")")
                For Each oMachineAttribute As MachineInformation.MachineAttribute In oMachineInfo.Attributes
                    Dim itmAttribute As New ListViewItem
                    ' Machine attributes use the bare ID as their text; UpdateChart compares
                    ' SelectedSmartAttributeID with the same form.
                    itmAttribute.Text = "" + oMachineAttribute.ID.ToString
                    itmAttribute.Name = oMachineAttribute.UniqueID

                    If oMachineAttribute.Failure Then
                        If oMachineAttribute.FailureTypeAdvisory Then
                            itmAttribute.BackColor = Color.LemonChiffon
                            itmAttribute.ImageIndex = 3
                        End If
                    Else
                        If oMachineAttribute.CriticalAttribute Then
                            itmAttribute.ImageIndex = 1
                        Else
                            itmAttribute.ImageIndex = 2
                        End If
                    End If
                    itmAttribute.Tag = oMachineAttribute.DescriptionLong

                    itmAttribute.ToolTipText = "Left click to chart, right click for attribute information"

                    itmAttribute.SubItems.Add(oMachineAttribute.Description)
                    itmAttribute.SubItems.Add(oMachineAttribute.Status)

                    ' Percent signs are shown only when both numbers are at most 100: Value 87
                    ' with Threshold 90 shows "87%" and "90%", while Value 250 shows plain
                    ' numbers. Parentheses around the threshold mark a custom alarm setting.
                    ' Machine attributes have no Worst value, so that column is left blank.
                    If oMachineAttribute.Value <= 100 And oMachineAttribute.Threshold <= 100 Then
                        itmAttribute.SubItems.Add(oMachineAttribute.Value.ToString + "%")
                        itmAttribute.SubItems.Add("")
                        If oMachineAttribute.CustomAlarmSetting Then
                            itmAttribute.SubItems.Add("(" + oMachineAttribute.Threshold.ToString + "%)")
                        Else
                            itmAttribute.SubItems.Add(oMachineAttribute.Threshold.ToString + "%")
                        End If
                    Else
                        itmAttribute.SubItems.Add(oMachineAttribute.Value.ToString)
                        itmAttribute.SubItems.Add("")
                        If oMachineAttribute.CustomAlarmSetting Then
                            itmAttribute.SubItems.Add("(" + oMachineAttribute.Threshold.ToString + ")")
                        Else
                            itmAttribute.SubItems.Add(oMachineAttribute.Threshold.ToString)
                        End If
                    End If

                    itmAttribute.SubItems.Add(oMachineAttribute.RawWord1.ToString)
                    itmAttribute.SubItems.Add(oMachineAttribute.RawWord2.ToString)
                    itmAttribute.SubItems.Add(oMachineAttribute.RawWord3.ToString)
                    ' Machine attributes have no combined Raw value; the blank keeps the columns
                    ' aligned with the drive rows.
                    itmAttribute.SubItems.Add("")

                    itmAttribute.Group = ListView1.Groups("Machine" + oMachine.MachineName)

                    If "" + oMachineAttribute.ID.ToString = Me.SelectedSmartAttributeID Then
                        itmAttribute.Selected = True
                    End If

                    ListView1.Items.Add(itmAttribute)

                    If "" + oMachineAttribute.ID.ToString = Me.SelectedSmartAttributeID Then
                        itmAttribute.EnsureVisible()
                    End If

                Next
            End If

            Dim sDriveLetters As String = ""
            Dim sPhysicalDriveNumber As String = ""
            Dim sTooltip As String = ""

            Dim nCount As Long = 0
            ' Scans disk numbers 0 to 25 and, on each pass, looks for the disk with that number.
            ' Groups therefore appear in number order whatever order PhysicalDiskItems has, and a
            ' disk numbered above 25 is not listed.
            Do
                For Each oPhysicalDrive As DriveInformation.PhysicalDisk In oCurrentHistoryItem.DriveInfo.PhysicalDiskItems
                    If nCount = oPhysicalDrive.DiskNumber Then
                        If Not oPhysicalDrive Is Nothing Then
                            sPhysicalDriveNumber = oPhysicalDrive.DiskNumber
                            ' Pads to two digits, so disk 3 gives "03" and item text "03-" plus
                            ' IDText, while 12 stays "12".
                            Do Until sPhysicalDriveNumber.Length >= 2
                                sPhysicalDriveNumber = "0" + sPhysicalDriveNumber
                            Loop

                            ' Group title such as "Physical Drive 0 (model Serial Number xyz)";
                            ' the serial number part is left out when it is blank.
                            sDriveLetters = "" + "Physical Drive " + oPhysicalDrive.DiskNumber.ToString + " (" + oPhysicalDrive.HardwareName
                            If oPhysicalDrive.HardwareSerialNumber.Trim <> "" Then
                                sDriveLetters = sDriveLetters + " Serial Number " + oPhysicalDrive.HardwareSerialNumber
                            End If
                            sDriveLetters = sDriveLetters + ")"

                            ListView1.Groups.Add("PhysicalDisk" + oPhysicalDrive.DiskNumber.ToString, sDriveLetters)

                            'DISPLAY THE ATTRIBUTES FOR THIS PHYSICAL DISK
                            For Each oSMARTAttribute As DriveInformation.SMARTAttribute In oPhysicalDrive.SMART

                                Dim itmAttribute As New ListViewItem
                                itmAttribute.Text = "" + sPhysicalDriveNumber + "-" + oSMARTAttribute.IDText
                                itmAttribute.Name = oSMARTAttribute.UniqueID

                                ' When both failure types are set, the pre-failure colour and
                                ' image are applied last and win.
                                If oSMARTAttribute.Failure Then
                                    If oSMARTAttribute.FailureTypeAdvisory Then
                                        itmAttribute.BackColor = Color.LemonChiffon
                                        itmAttribute.ImageIndex = 3
                                    End If
                                    If oSMARTAttribute.FailureTypePreFailure Then
                                        itmAttribute.BackColor = Color.LightCoral
                                        itmAttribute.ImageIndex = 4
                                    End If
                                Else
                                    If oSMARTAttribute.CriticalAttribute Or oSMARTAttribute.FlagErrorRate Then
                                        itmAttribute.ImageIndex = 1
                                    Else
                                        itmAttribute.ImageIndex = 2
                                    End If
                                End If

                                sTooltip = ""
                                sTooltip += oSMARTAttribute.Description + vbCrLf + vbCrLf + oSMARTAttribute.DescriptionLong
                                If oSMARTAttribute.Better = "+" Then
                                    sTooltip += vbCrLf + vbCrLf + "A higher Raw value is better. "
                                ElseIf oSMARTAttribute.Better = "-" Then
                                    sTooltip += vbCrLf + vbCrLf + "A lower Raw value is better. "
                                Else

                                End If
                                sTooltip += "The meaning of the individual Raw values vary by manufacturer." + vbCrLf + vbCrLf

                                ' Counts the set flags so the sentence can join them as an English
                                ' list. With three flags, the first is followed by ", " (1 done, 1
                                ' is not 3-1), the second by " and " (2 done, 2 = 3-1), and the
                                ' third by nothing, which gives "count attribute, error rate
                                ' attribute and performance attribute".
                                Dim nCountFlags As Long = 0
                                Dim nCountAfterFlags As Long = 0
                                If oSMARTAttribute.FlagCount Then
                                    nCountFlags += 1
                                End If
                                If oSMARTAttribute.FlagErrorRate Then
                                    nCountFlags += 1
                                End If
                                If oSMARTAttribute.FlagPerformance Then
                                    nCountFlags += 1
                                End If
                                If oSMARTAttribute.CriticalAttribute Then
                                    nCountFlags += 1
                                End If

                                If nCountFlags > 0 Then
                                    sTooltip += "This attribute is a "
                                    If oSMARTAttribute.FlagCount Then
                                        sTooltip += "count attribute"
                                        nCountAfterFlags += 1
                                        If nCountFlags > nCountAfterFlags Then
                                            If nCountAfterFlags = nCountFlags - 1 Then
                                                sTooltip += " and "
                                            Else
                                                sTooltip += ", "
                                            End If
                                        End If
                                    End If
                                    If oSMARTAttribute.FlagErrorRate Then
                                        sTooltip += "error rate attribute"
                                        nCountAfterFlags += 1
                                        If nCountFlags > nCountAfterFlags Then
                                            If nCountAfterFlags = nCountFlags - 1 Then
                                                sTooltip += " and "
                                            Else
                                                sTooltip += ", "
                                            End If
                                        End If
                                    End If
                                    If oSMARTAttribute.FlagPerformance Then
                                        sTooltip += "performance attribute"
                                        nCountAfterFlags += 1
                                        If nCountFlags > nCountAfterFlags Then
                                            If nCountAfterFlags = nCountFlags - 1 Then
                                                sTooltip += " and "
                                            Else
                                                sTooltip += ", "
                                            End If
                                        End If
                                    End If
                                    If oSMARTAttribute.CriticalAttribute Then
                                        sTooltip += "potential indicator of imminent electromechanical failure when in alarm"
                                        nCountAfterFlags += 1
                                        If nCountFlags > nCountAfterFlags Then
                                            If nCountAfterFlags = nCountFlags - 1 Then
                                                sTooltip += " and "
                                            Else
                                                sTooltip += ", "
                                            End If
                                        End If
                                    End If
                                    sTooltip += ". " + vbCrLf + vbCrLf
                                End If

                                sTooltip += "As with all other attributes, this attribute will be in alarm if its Value is less than or equal to its Threshold. An alarm is either Advisory or Pre-Failure, an Advisory indicates that the drive has exceeded its design life, while a Pre-Failure is defined as drive failure within 24 hours."

                                ' Used as the details text when the user right-clicks and picks
                                ' the item details menu entry.
                                itmAttribute.Tag = sTooltip

                                itmAttribute.ToolTipText = "Left click to chart, right click for attribute information"

                                itmAttribute.SubItems.Add(oSMARTAttribute.Description)
                                itmAttribute.SubItems.Add(oSMARTAttribute.Status)

                                ' Drive attributes get percent signs only when Value, Worst and
                                ' Threshold are all at most 100.
                                If oSMARTAttribute.Value <= 100 And oSMARTAttribute.Worst <= 100 And oSMARTAttribute.Threshold <= 100 Then
                                    itmAttribute.SubItems.Add(oSMARTAttribute.Value.ToString + "%")
                                    itmAttribute.SubItems.Add(oSMARTAttribute.Worst.ToString + "%")
                                    itmAttribute.SubItems.Add(oSMARTAttribute.Threshold.ToString + "%")
                                Else
                                    itmAttribute.SubItems.Add(oSMARTAttribute.Value.ToString)
                                    itmAttribute.SubItems.Add(oSMARTAttribute.Worst.ToString)
                                    itmAttribute.SubItems.Add(oSMARTAttribute.Threshold.ToString)
                                End If

                                itmAttribute.SubItems.Add(oSMARTAttribute.RawWord1.ToString)
                                itmAttribute.SubItems.Add(oSMARTAttribute.RawWord2.ToString)
                                itmAttribute.SubItems.Add(oSMARTAttribute.RawWord3.ToString)
                                itmAttribute.SubItems.Add(oSMARTAttribute.Raw.ToString)

                                itmAttribute.Group = ListView1.Groups("PhysicalDisk" + oPhysicalDrive.DiskNumber.ToString)

                                ' Selected before the item is added, but EnsureVisible further
                                ' down needs the item to be in the list already.
                                If "" + sPhysicalDriveNumber + "-" + oSMARTAttribute.IDText = Me.SelectedSmartAttributeID Then
                                    itmAttribute.Selected = True
                                End If


                                ListView1.Items.Add(itmAttribute)

                                If "" + sPhysicalDriveNumber + "-" + oSMARTAttribute.IDText = Me.SelectedSmartAttributeID Then
                                    itmAttribute.EnsureVisible()
                                End If

                            Next 'Get an SMART item
                        End If
                    End If
                Next 'Physical Drive

                nCount += 1
            Loop Until nCount > 25

            ' With nothing selected, the chart falls back to the machine attribute whose ID text
            ' is "CPU".
            If Me.SelectedSmartAttributeID = "" Then Me.SelectedSmartAttributeID = "CPU"
            Me.ListView1.OwnerDraw = False
            Me.ListView1.Refresh()

        Catch ex As Exception
        End Try

        ' Outside the Try, so the chart is refreshed even when building the list failed.
        UpdateChart()

    End Sub
    ''' <summary>
    ''' Builds the chart XML from every stored item of the selected machine. In each item, the first
    ''' attribute whose ID matches SelectedSmartAttributeID adds one category labelled with the
    ''' item's short time, plus one point to each of three Raw Word series. The chart caption and
    ''' the series headers are written at the first match. A blank string is assigned when no
    ''' machine or attribute is selected.
    ''' </summary>
    Private Sub UpdateChart()

        If SelectedMachineName = "" Then
            Chart1.DataXML = " "
            Exit Sub
        End If

        If SelectedSmartAttributeID = "" Then
            Chart1.DataXML = " "
            Exit Sub
        End If

        Dim oMachine As Machine = colMachines(SelectedMachineName)
        Dim sChartXML As String = ""

        Dim sChartCategories As String = ""
        Dim sChartDataset1 As String = ""
        Dim sChartDataset2 As String = ""
        Dim sChartDataset3 As String = ""

        Dim sPhysicalDriveNumber As String = ""

        If SelectedSmartAttributeID = "" Then Exit Sub
        Dim bAddedCharttitleTag As Boolean

        'FIND SMART ATTRIBUTE
        For Each oHistoryItem As HistoryItem In oMachine.colDriveInfoHistory
            'DISPLAY THE ATTRIBUTES FOR THIS MACHINE, NONE WHEN THE ITEM CAME WITHOUT MACHINE INFORMATION
            For Each oMachineAttribute As MachineInformation.MachineAttribute In If(oHistoryItem.MachineInfo IsNot Nothing, oHistoryItem.MachineInfo.Attributes, New List(Of MachineInformation.MachineAttribute))
                If Me.SelectedSmartAttributeID = "" + oMachineAttribute.ID.ToString Then

                    'ITERATE BY SET OF ITEMS
                    If Not bAddedCharttitleTag Then
                        'ADD CHART TITLES
                        Dim sChartTitle As String = "Machine " + oHistoryItem.MachineName + " Attribute " + oMachineAttribute.ID.ToString + " " + oMachineAttribute.Description
                        ' Apostrophes are removed because the caption is written inside
                        ' single-quoted XML attributes.
                        sChartTitle = sChartTitle.Replace("'", "")
                        sChartXML += "<chart caption='" + sChartTitle + "' labelDisplay='Rotate' slantLabels='1' labelStep='<labelstep>' showValues='0' canvasPadding='10' anchorAlpha='70'>"

                        'ADD SETS
                        If oMachine.colDriveInfoHistory.Count > 30 Then
                            sChartXML = sChartXML.Replace("<labelstep>", "4")
                        ElseIf oMachine.colDriveInfoHistory.Count > 15 Then
                            sChartXML = sChartXML.Replace("<labelstep>", "2")
                        Else
                            sChartXML = sChartXML.Replace("<labelstep>", "1")
                        End If
                        sChartCategories += "<categories>"
                        sChartDataset1 += "<dataset seriesName='Raw Word 1'>"
                        sChartDataset2 += "<dataset seriesName='Raw Word 2'>"
                        sChartDataset3 += "<dataset seriesName='Raw Word 3'>"
                        bAddedCharttitleTag = True
                    End If

                    ' Short time strings carry no date, so items from different days can show the
                    ' same label.
                    sChartCategories += "<category label='" + oHistoryItem.Timestamp.ToShortTimeString + "' />"
                    sChartDataset1 += "<set value='" + oMachineAttribute.RawWord1.ToString + "' />"
                    sChartDataset2 += "<set value='" + oMachineAttribute.RawWord2.ToString + "' />"
                    sChartDataset3 += "<set value='" + oMachineAttribute.RawWord3.ToString + "' />"
                    ' Leaves only the attribute loop, so each matching item adds exactly one
                    ' point.
                    Exit For
                End If
            Next

            For Each oPhysicalDrive As DriveInformation.PhysicalDisk In oHistoryItem.DriveInfo.PhysicalDiskItems
                ' Padded the same way as in UpdateSMART so that the built ID matches the list
                ' item's text.
                sPhysicalDriveNumber = "" + oPhysicalDrive.DiskNumber.ToString
                Do Until sPhysicalDriveNumber.Length >= 2
                    sPhysicalDriveNumber = "0" + sPhysicalDriveNumber
                Loop
                'DISPLAY THE ATTRIBUTES FOR THIS PHYSICAL DISK
                For Each oSMARTAttribute As DriveInformation.SMARTAttribute In oPhysicalDrive.SMART
                    If Me.SelectedSmartAttributeID = "" + sPhysicalDriveNumber + "-" + oSMARTAttribute.IDText Then
                        'ITERATE BY SET OF ITEMS
                        If Not bAddedCharttitleTag Then
                            'ADD CHART TITLES
                            Dim sChartTitle As String = "Machine " + oHistoryItem.MachineName + " Physical Drive " + oPhysicalDrive.DiskNumber.ToString + " Attribute " + oSMARTAttribute.ID.ToString + " " + oSMARTAttribute.Description
                            sChartTitle = sChartTitle.Replace("'", "")
                            sChartXML += "<chart caption='" + sChartTitle + "' labelDisplay='Rotate' slantLabels='1' labelStep='<labelstep>' showValues='0' canvasPadding='10' anchorAlpha='70'>"

                            'ADD SETS
                            If oMachine.colDriveInfoHistory.Count > 30 Then
                                sChartXML = sChartXML.Replace("<labelstep>", "4")
                            ElseIf oMachine.colDriveInfoHistory.Count > 15 Then
                                sChartXML = sChartXML.Replace("<labelstep>", "2")
                            Else
                                sChartXML = sChartXML.Replace("<labelstep>", "1")
                            End If
                            sChartCategories += "<categories>"
                            sChartDataset1 += "<dataset seriesName='Raw Word 1'>"
                            sChartDataset2 += "<dataset seriesName='Raw Word 2'>"
                            sChartDataset3 += "<dataset seriesName='Raw Word 3'>"
                            bAddedCharttitleTag = True
                        End If

                        sChartCategories += "<category label='" + oHistoryItem.Timestamp.ToShortTimeString + "' />"

                        sChartDataset1 += "<set value='" + oSMARTAttribute.RawWord1.ToString + "' />"
                        sChartDataset2 += "<set value='" + oSMARTAttribute.RawWord2.ToString + "' />"
                        sChartDataset3 += "<set value='" + oSMARTAttribute.RawWord3.ToString + "' />"
                        ' The ID includes the disk number, so at most one disk per item can match,
                        ' and leaving its attribute loop early is enough.
                        Exit For
                    End If
                Next
            Next
        Next


        sChartCategories += "</categories>"
        sChartDataset1 += "</dataset>"
        sChartDataset2 += "</dataset>"
        sChartDataset3 += "</dataset>"

        sChartXML += sChartCategories
        sChartXML += sChartDataset1
        sChartXML += sChartDataset2
        sChartXML += sChartDataset3

        sChartXML += "</chart>"

        Chart1.DataXML = sChartXML

    End Sub
    Private Sub ListView1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.MouseEnter
        Me.Cursor = Cursors.Help
    End Sub
    Private Sub ListView1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.MouseLeave
        Me.Cursor = Cursors.Arrow
    End Sub
    ''' <summary>
    ''' One-shot: disabling the timer before calling Init makes Init run once, after the form has
    ''' loaded.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Me.Timer1.Enabled = False
        Init()
    End Sub
    ''' <summary>
    ''' Any click selects the attribute under the pointer and redraws the chart. A right click also
    ''' opens the context menu, storing the item's text in its Tag so that the menu handlers can
    ''' find the item again; custom alarms are offered only for items whose Name, the attribute's
    ''' UniqueID, is not blank.
    ''' </summary>
    Private Sub ListView1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseClick
        Dim oLVI As ListViewItem = ListView1.GetItemAt(e.X, e.Y)
        If oLVI IsNot Nothing Then
            SelectedSmartAttributeID = "" + oLVI.Text
            UpdateChart()

            If e.Button = Windows.Forms.MouseButtons.Right Then
                If "" + oLVI.Name <> "" Then
                    CustomAlarmDetailsToolStripMenuItem.Enabled = True
                Else
                    CustomAlarmDetailsToolStripMenuItem.Enabled = False
                End If

                ContextMenuStripSMART.Tag = oLVI.Text
                ContextMenuStripSMART.Show(ListView1, e.X, e.Y)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Before editing, fetches the current custom alarms from the service into My.Settings, so the
    ''' dialog starts from the service's copy; if the service does not answer, the local copy is
    ''' used. After the dialog closes, the edited collection is saved locally and sent back to the
    ''' service. Only the first list item whose text matches the menu Tag is handled.
    ''' </summary>
    Private Sub CustomAlarmDetailsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CustomAlarmDetailsToolStripMenuItem.Click
        Try
            Dim oLVI As ListViewItem

            For Each oLVI In ListView1.Items
                If oLVI.Text = ContextMenuStripSMART.Tag Then

                    Dim dictCommands As New Dictionary(Of String, Object)
                    dictCommands.Add("GETCUSTOMMACHINEALARMS", Nothing)
                    Dim dictResponse As Dictionary(Of String, Object) = SendCommandsToServiceByMachineName(Environment.MachineName, dictCommands)
                    If dictResponse IsNot Nothing Then
                        For Each kvp As KeyValuePair(Of String, Object) In dictResponse
                            Dim sCmd As String = kvp.Key.ToUpper
                            Select Case sCmd
                                Case "CUSTOMMACHINEALARMS"
                                    ' The dictionary value is an Object and is converted
                                    ' late-bound to the string setting.
                                    My.Settings.CustomMachineAlarms = kvp.Value
                            End Select
                        Next
                    End If

                    colCustomMachineAlarms = Utility.DeSerializeCustomAlarmSettings(My.Settings.CustomMachineAlarms)

                    Dim frm As New frmCustomAlarmSetting
                    frm.Icon = Me.Icon
                    frm.Text = Me.Text
                    frm.MachineName() = SelectedMachineName
                    frm.AlarmUniqueID = oLVI.Name
                    frm.colCustomMachineAlarms = colCustomMachineAlarms
                    frm.ShowDialog()
                    ' Takes the dialog's collection back, so later calls to AddHistoryItem
                    ' evaluate the edited alarms.
                    colCustomMachineAlarms = frm.colCustomMachineAlarms

                    My.Settings.CustomMachineAlarms = Utility.SerializeCustomAlarmSettings(colCustomMachineAlarms)
                    My.Settings.Save()

                    dictCommands = New Dictionary(Of String, Object)
                    dictCommands.Add("CUSTOMMACHINEALARMS", My.Settings.CustomMachineAlarms)
                    SendCommandsToServiceByMachineName(Environment.MachineName, dictCommands)
                    Exit For
                End If
            Next

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Shows the Tag text built in UpdateSMART for the first item whose text matches the menu Tag.
    ''' </summary>
    Private Sub ItemDetailsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ItemDetailsToolStripMenuItem.Click
        Dim oLVI As ListViewItem

        For Each oLVI In ListView1.Items
            If oLVI.Text = ContextMenuStripSMART.Tag Then
                GenericDialog.Dialogs.PrivateMsgBox(Me, Me.Icon, _
                                                    "Details for attribute " + oLVI.Text, _
                                                    CStr(oLVI.Tag), _
                                                    "OK", "", "", 1, True, -1, False)
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Plays the alarm sound once per tick, five times in all, then stops the timer. The static
    ''' counter goes back to 0, so the next alarm plays five times again.
    ''' </summary>
    Private Sub timerAlarmSound_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerAlarmSound.Tick
        Static nTicks As Long = 0
        My.Computer.Audio.Play(My.Resources.Resource1.alarm, AudioPlayMode.Background)
        nTicks += 1
        If nTicks >= 5 Then
            nTicks = 0
            timerAlarmSound.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' While minimized, the form is reachable only from the tray; the taskbar button comes back
    ''' when the window is restored.
    ''' </summary>
    Private Sub frmSpiffSMARTMonitorMain_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        If WindowState = FormWindowState.Minimized Then
            NotifyIcon1.Visible = True
            ShowInTaskbar = False
            'Mono recreates the window for ShowInTaskbar and drops its minimized mark (_NET_WM_STATE_HIDDEN), so that
            'WindowState reads Normal while it is iconic: have the window manager restore it and minimize it again
            If WindowState = FormWindowState.Normal Then
                Activate()
                WindowState = FormWindowState.Minimized
            End If
        Else
            NotifyIcon1.Visible = False
            ShowInTaskbar = True
        End If
    End Sub
    Private Sub NotifyIcon1_BalloonTipClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NotifyIcon1.BalloonTipClicked
        WindowState = FormWindowState.Normal
        'Mono: read WindowState back, as in RestoreToolStripMenuItem_Click
        Dim eWindowState As FormWindowState = WindowState
    End Sub
    Private Sub RestoreToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreToolStripMenuItem.Click
        WindowState = FormWindowState.Normal
        'Mono takes the new WindowState at once and so raises no SizeChanged when the window manager restores the
        'window, unless WindowState is read back first: it reads Minimized again until the window is restored
        Dim eWindowState As FormWindowState = WindowState
    End Sub
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        ' Closing raises FormClosing, which ends the whole process.
        Me.Close()
    End Sub
    Private Sub ExitToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem1.Click
        Me.Close()
    End Sub
    Private Sub NotifyIcon1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotifyIcon1.DoubleClick
        WindowState = FormWindowState.Normal
        'Mono: read WindowState back, as in RestoreToolStripMenuItem_Click
        Dim eWindowState As FormWindowState = WindowState
    End Sub
    ''' <summary>
    ''' Loads the service's settings into My.Settings, ignoring any key not handled below, and shows
    ''' the settings dialog. It then sends every setting back to the service. The forwarding address
    ''' is sent empty unless the Item Forwarding feature is active. Finally it trims the local
    ''' machine's history to the possibly smaller sample count and redraws.
    ''' </summary>
    Private Sub PreferencesToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreferencesToolStripMenuItem1.Click

        Status("Getting service settings")

        Dim dictCommands As New Dictionary(Of String, Object)
        dictCommands.Add("GETSETTINGS", Nothing)
        ' Returns Nothing when the service does not answer; the dialog then opens with the locally
        ' stored settings.
        Dim dictResponse As Dictionary(Of String, Object) = SendCommandsToServiceByMachineName(Environment.MachineName, dictCommands)
        If dictResponse IsNot Nothing Then
            For Each kvp As KeyValuePair(Of String, Object) In dictResponse
                Dim sCmd As String = kvp.Key.ToUpper
                Select Case sCmd
                    Case "CHECKEVERYMINUTES"
                        My.Settings.CheckEveryMinutes = kvp.Value
                        My.Settings.Save()
                    Case "ENTERPRISEADDRESS"
                        My.Settings.EnterpriseAddress = kvp.Value
                        My.Settings.Save()
                    Case "FORWARDALL"
                        My.Settings.ForwardAll = kvp.Value
                        My.Settings.Save()
                    Case "FORWARDADVISORY"
                        My.Settings.ForwardAdvisory = kvp.Value
                        My.Settings.Save()
                    Case "FORWARDPREFAILURE"
                        My.Settings.ForwardPreFailure = kvp.Value
                        My.Settings.Save()
                    Case "FORWARDINGENTERPRISEADDRESS"
                        My.Settings.ForwardingEnterpriseAddress = kvp.Value
                        My.Settings.Save()
                    Case "NUMBEROFSAMPLESTOKEEP"
                        My.Settings.NumberOfSamplesToKeep = kvp.Value
                        My.Settings.Save()
                    Case "ALARMONNOCONTACT"
                        My.Settings.AlarmOnNoContact = kvp.Value
                        My.Settings.Save()
                    Case "NOCONTACTALARMMINUTES"
                        My.Settings.NoContactAlarmMinutes = kvp.Value
                        My.Settings.Save()
                    Case "ONALARMSENDEMAIL"
                        My.Settings.OnAlarmSendEmail = kvp.Value
                        My.Settings.Save()
                    Case "EMAILADDRESS"
                        My.Settings.EmailAddress = kvp.Value
                        My.Settings.Save()
                    Case "EMAILSERVER"
                        My.Settings.EmailServer = kvp.Value
                        My.Settings.Save()

                    Case "PING"
                        My.Settings.Ping = kvp.Value
                        My.Settings.Save()
                    Case "WEB"
                        My.Settings.Web = kvp.Value
                        My.Settings.Save()
                    Case "PROCESS"
                        My.Settings.Process = kvp.Value
                        My.Settings.Save()
                End Select
            Next
        Else
            Status("Service returned no settings")
        End If

        Status("Received service settings")

        Dim frm As New frmSettings
        frm.Icon = Me.Icon
        frm.AppName = AppName
        frm.Text = AppName + " Settings"
        ' Tells the dialog whether the forwarding options apply; the same check below decides
        ' whether the address is sent.
        frm.bForwardingEnabled = oFeatures.FeatureActive("5E265D29-4D40-4411-BC6A-D4743550ED1D")
        frm.ShowDialog()

        Status("Setting service settings")

        dictCommands = New Dictionary(Of String, Object)
        dictCommands.Add("CHECKEVERYMINUTES", My.Settings.CheckEveryMinutes)
        dictCommands.Add("ENTERPRISEADDRESS", My.Settings.EnterpriseAddress)
        dictCommands.Add("FORWARDALL", My.Settings.ForwardAll)
        dictCommands.Add("FORWARDADVISORY", My.Settings.ForwardAdvisory)
        dictCommands.Add("FORWARDPREFAILURE", My.Settings.ForwardPreFailure)
        If oFeatures.FeatureActive("5E265D29-4D40-4411-BC6A-D4743550ED1D") Then
            dictCommands.Add("FORWARDINGENTERPRISEADDRESS", My.Settings.ForwardingEnterpriseAddress)
        Else

            dictCommands.Add("FORWARDINGENTERPRISEADDRESS", "")
        End If

        dictCommands.Add("NUMBEROFSAMPLESTOKEEP", My.Settings.NumberOfSamplesToKeep)
        dictCommands.Add("ALARMONNOCONTACT", My.Settings.AlarmOnNoContact)
        dictCommands.Add("NOCONTACTALARMMINUTES", My.Settings.NoContactAlarmMinutes)
        dictCommands.Add("ONALARMSENDEMAIL", My.Settings.OnAlarmSendEmail)
        dictCommands.Add("EMAILADDRESS", My.Settings.EmailAddress)
        dictCommands.Add("EMAILSERVER", My.Settings.EmailServer)
        dictCommands.Add("PING", My.Settings.Ping)
        dictCommands.Add("WEB", My.Settings.Web)
        dictCommands.Add("PROCESS", My.Settings.Process)
        SendCommandsToServiceByMachineName(Environment.MachineName, dictCommands)

        Me.Focus()

        Try
            'Post process the history items changes
            Dim oLocalMachine As Machine = colMachines(Environment.MachineName)
            Do While oLocalMachine.colDriveInfoHistory.Count > My.Settings.NumberOfSamplesToKeep
                oLocalMachine.colDriveInfoHistory.Remove(1)
            Loop


            Me.UpdateMachines(True)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' One-shot, re-armed by CalcAlarmsForAllMachines. Announces every queued machine with the
    ''' optional sound and balloon, then removes it, which frees its key so the same name and
    ''' fingerprint can be queued again on a later pass.
    ''' </summary>
    Private Sub timerProcessAlarms_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerProcessAlarms.Tick
        timerProcessAlarms.Enabled = False

        Do While colAlarmMachines.Count > 0
            Dim oMachine As Machine = colAlarmMachines(1)

            If oMachine.AlarmStateChanged Then
                oMachine.AlarmStateChanged = False
            End If

            If My.Settings.OnAlarmPlaySound Then
                timerAlarmSound.Enabled = True
            End If

            If My.Settings.OnAlarmShowMessage Then
                'TOOLTIP STUFF
                NotifyIcon1.BalloonTipIcon = ToolTipIcon.Error
                NotifyIcon1.BalloonTipText = "Spiff SMART Alarm"
                NotifyIcon1.BalloonTipTitle = Me.Text
                ' The balloon stays for up to 15000 ms, and clicking it restores the window
                ' through NotifyIcon1_BalloonTipClicked.
                NotifyIcon1.ShowBalloonTip(15000)
            End If

            colAlarmMachines.Remove(1)

        Loop
    End Sub
    ''' <summary>
    ''' Selecting a machine clears the attribute selection and rebuilds its attribute view at once.
    ''' A right click also opens the machine menu, with Reboot, Clear and Hide disabled for the
    ''' local machine and the Ignore Alarms tick reflecting the machine's current flag.
    ''' </summary>
    Private Sub ListViewMachines_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListViewMachines.MouseClick
        Try
            Dim oLVI As ListViewItem = ListViewMachines.GetItemAt(e.X, e.Y)
            If oLVI IsNot Nothing Then
                SelectedMachineName = oLVI.Text
                SelectedSmartAttributeID = ""
                UpdateSMART()
                If e.Button = Windows.Forms.MouseButtons.Right Then
                    ContextMenuStripMachine.Tag = oLVI.Text
                    Try
                        Dim oMachine As Machine = colMachines(ContextMenuStripMachine.Tag)
                        Me.IgnoreAlarmsToolStripMenuItem.Checked = oMachine.IgnoreAlarms
                        Me.RebootToolStripMenuItem.Enabled = (ContextMenuStripMachine.Tag <> Environment.MachineName)
                        Me.ClearToolStripMenuItem.Enabled = (ContextMenuStripMachine.Tag <> Environment.MachineName)
                        Me.HideToolStripMenuItem.Enabled = (ContextMenuStripMachine.Tag <> Environment.MachineName)
                        ContextMenuStripMachine.Show(ListViewMachines, e.X, e.Y)
                    Catch ex As Exception
                        Exit Sub
                    End Try
                End If
            Else
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Drains the queue oldest-first. The static flag stops a nested tick from draining while a
    ''' pass is still running. Each item is removed after AddHistoryItem returns, whether it was
    ''' stored or rejected; if anything throws, the pass stops and the rest waits for the next tick.
    ''' </summary>
    Private Sub timerInboundHistoryItems_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerInboundHistoryItems.Tick
        Static bSemaphore As Boolean
        If bSemaphore Then Exit Sub
        bSemaphore = True
        Try
            Do While colInboundHistoryItems.Count > 0
                Dim oHistoryItem As HistoryItem = colInboundHistoryItems(1)
                AddHistoryItem(oHistoryItem)
                colInboundHistoryItems.Remove(1)
            Loop
        Catch ex As Exception
        End Try
        bSemaphore = False
    End Sub
    Private Sub UninstallServiceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UninstallServiceToolStripMenuItem.Click
        UninstallService(False)
    End Sub
    ''' <summary>
    ''' Disabled while it works and re-enabled at the end, so passes never overlap. The interval is
    ''' set back to 10 seconds on every pass, so the 100 ms set by the menu actions and the 5
    ''' seconds from Init each apply to a single tick only.
    ''' </summary>
    Private Sub timerUpdateMachines_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerUpdateMachines.Tick

        Me.timerUpdateMachines.Enabled = False

        Try


            If timerUpdateMachines.Interval < 10000 Then

                'restart machine updates (sync with service)
                'timer will update the machine update timer interval
                Dim bRestartMachineUpdates As Boolean = True

            End If
            timerUpdateMachines.Interval = 10000

            Dim bLocalMachineHasNewItem As Boolean

            Try
                CalcAlarmsForAllMachines()

                If Not Me.SelectedMachineName = "" Then
                    If colMachines.Contains(SelectedMachineName) Then
                        Try
                            Dim oMachine As Machine = colMachines.Item(SelectedMachineName)
                            ' The flag set by AddHistoryItem is consumed here, so the attribute
                            ' view of the selected machine is rebuilt only when a new item has
                            ' arrived for it.
                            If oMachine.LastestItemNeedsPainting Then
                                bLocalMachineHasNewItem = True
                                Try
                                    oMachine.LastestItemNeedsPainting = False
                                Catch ex As Exception
                                End Try
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                End If
                UpdateMachines(bLocalMachineHasNewItem)

            Catch ex2 As Exception
            End Try


        Catch ex As Exception
        End Try

        timerUpdateMachines.Enabled = True
    End Sub
    ''' <summary>
    ''' Flips the machine's flag locally and sends the matching IGNOREALARMSON or IGNOREALARMSOFF
    ''' command to the service; the 100 ms interval makes the list show the change almost at once.
    ''' </summary>
    Private Sub IgnoreAlarmsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IgnoreAlarmsToolStripMenuItem.Click

        Try
            Dim oMachine As Machine = colMachines.Item(ContextMenuStripMachine.Tag)
            oMachine.IgnoreAlarms = Not oMachine.IgnoreAlarms
            If oMachine.IgnoreAlarms = True Then
                Dim dictCommands As New Dictionary(Of String, Object)
                dictCommands.Add("IGNOREALARMSON", ContextMenuStripMachine.Tag)
                SendCommandsToServiceByMachineName(Environment.MachineName, dictCommands)
            Else
                Dim dictCommands As New Dictionary(Of String, Object)
                dictCommands.Add("IGNOREALARMSOFF", ContextMenuStripMachine.Tag)
                SendCommandsToServiceByMachineName(Environment.MachineName, dictCommands)
            End If
            timerUpdateMachines.Interval = 100
        Catch ex As Exception
        End Try

    End Sub
    Private Sub ClearToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearToolStripMenuItem.Click
        Try
            If "YES" <> GenericDialog.Dialogs.PrivateMsgBox(Me, Me.Icon, Me.AppName, _
                      "This will remove a machine from the list of machines, if the machine sends updates in the future it will be added automatically. Are you sure you want to remove the machine?", _
                      "No", "Yes", "", 1, False, -1, False).ToUpper Then Exit Sub
            ' Removes the machine locally and from the service. If it sends again, AddHistoryItem
            ' adds it back, subject to the client cap.
            colMachines.Remove(ContextMenuStripMachine.Tag)
            Dim dictCommands As New Dictionary(Of String, Object)
            dictCommands.Add("REMOVEMACHINE", ContextMenuStripMachine.Tag)
            SendCommandsToServiceByMachineName(Environment.MachineName, dictCommands)
            timerUpdateMachines.Interval = 100
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Hiding also turns on ignored alarms, and both commands go to the service in one request. The
    ''' selection moves to the local machine, which cannot be hidden because the menu disables Hide
    ''' for it.
    ''' </summary>
    Private Sub HideToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HideToolStripMenuItem.Click
        Dim oMachine As Machine
        Try
            oMachine = colMachines.Item(ContextMenuStripMachine.Tag)
            oMachine.IgnoreAlarms = True
            Dim dictCommands As New Dictionary(Of String, Object)
            dictCommands.Add("IGNOREALARMSON", ContextMenuStripMachine.Tag)
            dictCommands.Add("HIDEON", ContextMenuStripMachine.Tag)
            SendCommandsToServiceByMachineName(Environment.MachineName, dictCommands)
            oMachine.Hidden = True
            SelectedMachineName = Environment.MachineName
            timerUpdateMachines.Interval = 100
        Catch ex As Exception
        End Try
    End Sub
    Private Sub ShowHiddenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowHiddenToolStripMenuItem.Click
        Dim dictCommands As Dictionary(Of String, Object)

        Try
            dictCommands = New Dictionary(Of String, Object)
            ' Every local Hidden flag is cleared below, while IgnoreAlarms set by Hide stays on.
            dictCommands.Add("HIDEOFFALL", ContextMenuStripMachine.Tag)
            SendCommandsToServiceByMachineName(Environment.MachineName, dictCommands)

            For Each oMachine As Machine In colMachines
                If oMachine.Hidden Then
                    oMachine.Hidden = False
                End If
            Next
            timerUpdateMachines.Interval = 100
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Opens a new connection for each call to port 24857 on the named machine. It writes the
    ''' command dictionary with BinaryFormatter and reads a single serialized dictionary back on the
    ''' same stream, through SpiffSMARTMonitorLib.DeserializationBinder. It returns Nothing when the
    ''' commands are Nothing, or when connecting, sending, receiving or the 30-second timeouts fail,
    ''' so callers must handle a Nothing reply.
    ''' </summary>
    Private Function SendCommandsToServiceByMachineName(ByVal sMachine As String, ByVal dictCommands As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Dim dictResponse As Dictionary(Of String, Object) = Nothing
        Dim oClient As TcpClient = Nothing
        Try
            If dictCommands Is Nothing Then Return dictResponse

            oClient = New TcpClient
            oClient.ReceiveTimeout = 30000
            oClient.SendTimeout = 30000
            Dim oEndPointClient As New IPEndPoint(SpiffSMARTMonitorLib.Utility.GetIPAddressByMachineName(sMachine, SpiffSMARTMonitorLib.Utility.IPAddressPreference.IPv4ElseIPv6), 24857)
            oClient.Connect(oEndPointClient)
            If oClient.Connected Then
                Dim nwStream As NetworkStream = oClient.GetStream()
                If nwStream.CanWrite Then

                    'SERIALIZE THE COMMANDS COLLECTION
                    Dim format As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
                    format.Serialize(nwStream, dictCommands)

                    nwStream.Flush()

                    Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
                    bf.Binder = New SpiffSMARTMonitorLib.DeserializationBinder
                    ' Deserialize reads exactly one object graph, so no length prefix is needed
                    ' and the reply ends the exchange.
                    dictResponse = bf.Deserialize(nwStream)

                    nwStream.Close()
                    oClient.Close()
                End If
            End If
        Catch ex As Exception
            If oClient IsNot Nothing Then oClient.Close()
            Status("Data collection service did not answer")
        End Try
        Return dictResponse
    End Function
    Private Sub RebootToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RebootToolStripMenuItem.Click
        Try
            Dim dictCommands As New Dictionary(Of String, Object)
            ' Sent to the selected machine's own service, with the local machine name as the
            ' value.
            dictCommands.Add("REBOOT", Environment.MachineName)
            SendCommandsToServiceByMachineName(ContextMenuStripMachine.Tag, dictCommands)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub timerUpdateForwardQueueDisplay_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerUpdateForwardQueueDisplay.Tick

        Dim dictCommands As Dictionary(Of String, Object)
        Dim dictResponse As Dictionary(Of String, Object)

        Try

            dictCommands = New Dictionary(Of String, Object)
            dictCommands.Add("GETFORWARDQUEUEDEPTH", Environment.MachineName)
            dictResponse = SendCommandsToServiceByMachineName(Environment.MachineName, dictCommands)
            ' A Nothing reply makes this loop throw, and the Catch then shows the depth as
            ' unknown.
            For Each kvp As KeyValuePair(Of String, Object) In dictResponse
                Dim sCmd As String = kvp.Key.ToUpper
                Select Case sCmd
                    Case "FORWARDQUEUEDEPTH"
                        Me.ToolStripStatusLabel1.Text = "Forwarding Queue: " & kvp.Value
                        Me.StatusStrip1.Refresh()
                End Select
            Next
        Catch ex As Exception
            Me.ToolStripStatusLabel1.Text = "Forwarding Queue: unknown"
            Me.StatusStrip1.Refresh()
        End Try

    End Sub
    ''' <summary>
    ''' One-shot: UpdateMachines restarts it, which coalesces repeated requests into a single
    ''' rebuild.
    ''' </summary>
    Private Sub timerUpdateSMART_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerUpdateSMART.Tick
        timerUpdateSMART.Enabled = False
        UpdateSMART()
    End Sub
    ''' <summary>
    ''' Asks the service for every stored machine status. Each key starting with MACHINESTATUS holds
    ''' a MachineStatus; a missing machine entry is created, and its IgnoreAlarms and Hidden flags
    ''' are copied. A Nothing reply throws in the loop and is swallowed, which leaves colMachines
    ''' unchanged.
    ''' </summary>
    Private Sub SyncMachineStatusWithService()

        Dim dictCommands As Dictionary(Of String, Object)
        Dim dictResponse As Dictionary(Of String, Object)

        Try
            Status("Requesting machine status from service...")

            dictCommands = New Dictionary(Of String, Object)
            dictCommands.Add("GETMACHINECOLLECTIONSTATUS", Environment.MachineName)
            dictResponse = SendCommandsToServiceByMachineName(Environment.MachineName, dictCommands)
            For Each kvp As KeyValuePair(Of String, Object) In dictResponse
                If kvp.Key.StartsWith("MACHINESTATUS") Then
                    Dim oStatus As SpiffSMARTMonitorLib.MachineStatus = kvp.Value
                    Try
                        If Not colMachines.Contains(oStatus.MachineName) Then
                            Try
                                Dim oMachine As New Machine
                                oMachine.MachineName = oStatus.MachineName
                                colMachines.Add(oMachine, oStatus.MachineName)
                            Catch ex As Exception
                            End Try
                        End If
                        If colMachines.Contains(oStatus.MachineName) Then
                            Status("Updating status for " + oStatus.MachineName)

                            Dim oMachine As Machine = colMachines.Item(oStatus.MachineName)
                            oMachine.IgnoreAlarms = oStatus.IgnoreAlarms
                            oMachine.Hidden = oStatus.Hidden
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Next

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Lists the route of the machine's latest item: the first receiver entry is the machine that
    ''' created it, and each later entry is a machine it was routed through, each with its
    ''' application version.
    ''' </summary>
    Private Sub ShowRouteAndVersionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowRouteAndVersionToolStripMenuItem.Click
        Try

            Dim oMachine As Machine = colMachines.Item(ContextMenuStripMachine.Tag)

            Dim oHistoryItem As HistoryItem = oMachine.colDriveInfoHistory.Item(oMachine.colDriveInfoHistory.Count)

            Dim sMessage As String = ""
            Dim lCount As Long

            For lCount = 1 To oHistoryItem.colReceivers.Count

                Dim oRouteItem As HistoryItemRouteItem = oHistoryItem.colReceivers.Item(lCount)

                If sMessage = "" Then
                    sMessage = "Route and version information for most recent item from machine " + oMachine.MachineName + vbCrLf + vbCrLf _
                    + "Item created at machine " + oRouteItem.MachineName + " version " + oRouteItem.AppVersion + vbCrLf
                Else
                    sMessage = sMessage + "Routed to machine " + oRouteItem.MachineName + " version " + oRouteItem.AppVersion + vbCrLf
                End If

            Next

            If Not sMessage = "" Then
                GenericDialog.Dialogs.PrivateMsgBox(Me, _
                    Me.Icon, _
                    Me.AppName, _
                    sMessage, _
                    "OK", "", "", 1, _
                    True, -1, False)
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Armed by Status; clears the message once the interval passes without a newer one.
    ''' </summary>
    Private Sub timerStatusClear_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerStatusClear.Tick
        timerStatusClear.Enabled = False
        ToolStripStatusLabel2.Text = ""
        StatusStrip1.Refresh()
    End Sub
    Private Sub FeaturesOnDemandToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FeaturesOnDemandToolStripMenuItem.Click
        oFeatures.ShowFeaturesDialog()
    End Sub

    ''' <summary>
    ''' Recomputes the client cap as the counter sum plus 5, for example 3 + 5 = 8, and sends it to
    ''' the service only when it changed. If the features library reports that this instance may not
    ''' run, the timer stops, the service is uninstalled without a prompt, a message is shown and
    ''' the form closes.
    ''' </summary>
    Private Sub Timer2_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles Timer2.Elapsed
        Try

            'SET UP A PLACE TO STORE THE SUM
            Dim lSumOfFeatureCounters As Long = 0

            lSumOfFeatureCounters = oFeatures.CounterSum("D7189D2E-764F-4C5E-8D4D-2C9A5B98CA1C")

            'GET THE SUM INCLUDE OUR DEFAULT
            lSumOfFeatureCounters += 5

            If lSumOfFeatureCounters <> lAllowedNumberOfClients Then
                lAllowedNumberOfClients = lSumOfFeatureCounters
                Dim dictCommands As New Dictionary(Of String, Object)
                dictCommands.Add("LICENSEDNUMBEROFCLIENTS", lAllowedNumberOfClients)
                SendCommandsToServiceByMachineName(Environment.MachineName, dictCommands)
            End If

            If oFeatures.InstanceGUIDAllowedToRun = False Then
                Timer2.Enabled = False
                Me.UninstallService(True)
                GenericDialog.Dialogs.PrivateMsgBox(Me, Me.Icon, AppName, "This instance of this application is not allowed to run due to fraud.", "OK", "", "", 1, False, -1, False)
                Me.Close()
            End If

        Catch ex As Exception

        End Try
    End Sub
End Class
