' Runs a TCP service on ServicePort that takes one BinaryFormatter message per connection through
' DeserializationBinder: a HistoryItem from another machine gets this machine's route entry and,
' if Keep accepts it, is pushed to the local console on ConsolePort; any other message is read as
' a command dictionary and answered. A timer round every CHECKEVERYMINUTES minutes reads the
' readings file into an item, keeps and pushes it, queues it for ENTERPRISEADDRESS per the FORWARD
' settings, then Forward retries the whole queue. Items, statuses, settings and the queue are
' shared across threads under _Lock; Forward sends from a copy outside it.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading
Imports SpiffSMARTMonitorLib

'Stand-in for SpiffSMARTMonitorService, the data collection service: a Windows service on each machine that reads
'the drives' SMART data through WMI, keeps the items, forwards them between machines and carries out the console's
'commands. It is not in this project and can't be had. This stand-in does that work for the console's commands;
'only the drives are replaced by a readings file, and it never reboots the host.
Public Class SMARTMonitorService

    Public Const ConsolePort As Integer = 24856
    Public Const ServicePort As Integer = 24857

    Public ReadOnly MachineName As String
    Private ReadOnly _ReadingsPath As String
    Private ReadOnly _AppVersion As String = GetType(SMARTMonitorService).Assembly.GetName().Version.ToString
    Private ReadOnly _Lock As New Object
    Private ReadOnly _Settings As New Dictionary(Of String, Object)
    Private ReadOnly _Items As New Dictionary(Of String, List(Of HistoryItem))(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _Status As New Dictionary(Of String, MachineStatus)(StringComparer.OrdinalIgnoreCase)
    'Items that could not be delivered yet, each with the machine it goes to
    Private ReadOnly _ForwardQueue As New List(Of KeyValuePair(Of String, HistoryItem))
    Private _CustomMachineAlarms As String = ""
    Private _LicensedNumberOfClients As Long = 5
    Private _Listener As TcpListener
    Private _RoundTimer As Timer

    Public Shared Sub Main(ByVal args() As String)
        If args.Length = 0 Then
            Console.WriteLine("Usage: SpiffSMARTMonitorService.exe READINGS [MACHINE [ENTERPRISE]]")
            Exit Sub
        End If
        Dim oService As New SMARTMonitorService(args(0), If(args.Length > 1, args(1), Environment.MachineName), If(args.Length > 2, args(2), ""))
        oService.Start()
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Public Sub New(ByVal sReadingsPath As String, ByVal sMachineName As String, ByVal sEnterpriseAddress As String)
        _ReadingsPath = sReadingsPath
        MachineName = sMachineName
        _Settings.Add("CHECKEVERYMINUTES", 10)
        _Settings.Add("ENTERPRISEADDRESS", sEnterpriseAddress)
        _Settings.Add("FORWARDALL", True)
        _Settings.Add("FORWARDADVISORY", True)
        _Settings.Add("FORWARDPREFAILURE", True)
        _Settings.Add("FORWARDINGENTERPRISEADDRESS", "")
        _Settings.Add("NUMBEROFSAMPLESTOKEEP", 100)
        _Settings.Add("ALARMONNOCONTACT", True)
        _Settings.Add("NOCONTACTALARMMINUTES", 60)
        _Settings.Add("ONALARMSENDEMAIL", False)
        For Each sKey As String In New String() {"EMAILADDRESS", "EMAILSERVER", "PING", "WEB", "PROCESS"}
            _Settings.Add(sKey, "")
        Next
    End Sub

    'Listens on the service port of the machine's address and starts the rounds
    Public Sub Start()
        _Listener = New TcpListener(Utility.GetIPAddressByMachineName(MachineName, Utility.IPAddressPreference.IPv4ElseIPv6), ServicePort)
        _Listener.Start()
        Dim thrdListener As New Thread(AddressOf Listen)
        thrdListener.IsBackground = True
        thrdListener.Start()
        Console.WriteLine(MachineName + ": listening on " + _Listener.LocalEndpoint.ToString)
        _RoundTimer = New Timer(AddressOf Round, Nothing, 0, RoundInterval())
    End Sub

    Private Function RoundInterval() As Integer
        Return CInt(_Settings("CHECKEVERYMINUTES")) * 60000
    End Function

    Private Sub Listen()
        Do
            ThreadPool.QueueUserWorkItem(AddressOf Serve, _Listener.AcceptTcpClient())
        Loop
    End Sub

    'One message a connection: an item from another machine's service, or commands to answer
    Private Sub Serve(ByVal oState As Object)
        Try
            Using oClient As TcpClient = oState
                Dim oStream As NetworkStream = oClient.GetStream()
                Dim bf As New BinaryFormatter
                bf.Binder = New DeserializationBinder
                Dim oMessage As Object = bf.Deserialize(oStream)
                If TypeOf oMessage Is HistoryItem Then
                    Receive(oMessage)
                Else
                    bf.Serialize(oStream, ProcessCommands(oMessage))
                End If
            End Using
        Catch ex As Exception
            Console.WriteLine(MachineName + ": " + ex.Message)
        End Try
    End Sub

    'Reads the drives (the readings file) into an item, keeps it, pushes it to the console and forwards it
    Private Sub Round(ByVal oState As Object)
        Try
            Dim oItem As HistoryItem = ReadReadings()
            oItem.colReceivers.Add(New HistoryItemRouteItem(MachineName, _AppVersion))
            Keep(oItem)
            Push(oItem)
            Dim sEnterpriseAddress As String = _Settings("ENTERPRISEADDRESS")
            If sEnterpriseAddress <> "" And (_Settings("FORWARDALL") Or _
                                            (_Settings("FORWARDADVISORY") And oItem.HasSMARTAdvisory) Or _
                                            (_Settings("FORWARDPREFAILURE") And oItem.HasSMARTPreFailure)) Then
                SyncLock _Lock
                    _ForwardQueue.Add(New KeyValuePair(Of String, HistoryItem)(sEnterpriseAddress, oItem))
                End SyncLock
            End If
            Forward()
        Catch ex As Exception
            Console.WriteLine(MachineName + ": " + ex.Message)
        End Try
    End Sub

    Private Function ReadReadings() As HistoryItem
        Dim oItem As New HistoryItem
        oItem.MachineName = MachineName
        oItem.Timestamp = Now
        For Each sLine As String In File.ReadAllLines(_ReadingsPath)
            Dim sFields() As String = sLine.Split("#"c)(0).Split(","c)
            For n As Integer = 0 To sFields.Length - 1
                sFields(n) = sFields(n).Trim
            Next
            Select Case sFields(0).ToUpper
                Case "OS"
                    oItem.MachineInfo.OS.OSVersionBestInterpreted = sFields(1)
                Case "MACHINE"
                    oItem.MachineInfo.Attributes.Add(New MachineInformation.MachineAttribute(sFields(1), sFields(2), sFields(3), sFields(4), sFields(5)))
                Case "DISK"
                    oItem.DriveInfo.PhysicalDiskItems.Add(New DriveInformation.PhysicalDisk(sFields(1), sFields(2), sFields(3)))
                Case "SMART"
                    Dim oDisk As DriveInformation.PhysicalDisk = oItem.DriveInfo.PhysicalDiskItems.Find(Function(d) d.DiskNumber = CInt(sFields(1)))
                    oDisk.SMART.Add(New DriveInformation.SMARTAttribute(oDisk, sFields(2), sFields(3), sFields(4), sFields(5), sFields(6), sFields(7)))
            End Select
        Next
        Return oItem
    End Function

    'An item that another machine's service forwarded to this one
    Private Sub Receive(ByVal oItem As HistoryItem)
        oItem.colReceivers.Add(New HistoryItemRouteItem(MachineName, _AppVersion))
        If Not Keep(oItem) Then Exit Sub
        Push(oItem)
        If _Settings("FORWARDINGENTERPRISEADDRESS") <> "" Then
            SyncLock _Lock
                _ForwardQueue.Add(New KeyValuePair(Of String, HistoryItem)(_Settings("FORWARDINGENTERPRISEADDRESS"), oItem))
            End SyncLock
            Forward()
        End If
    End Sub

    'Stores the item, at most NumberOfSamplesToKeep a machine and LicensedNumberOfClients machines
    Private Function Keep(ByVal oItem As HistoryItem) As Boolean
        SyncLock _Lock
            If Not _Items.ContainsKey(oItem.MachineName) Then
                If _Items.Count >= _LicensedNumberOfClients Then Return False
                _Items.Add(oItem.MachineName, New List(Of HistoryItem))
                Dim oStatus As New MachineStatus
                oStatus.MachineName = oItem.MachineName
                _Status.Add(oItem.MachineName, oStatus)
            End If
            Dim colHistory As List(Of HistoryItem) = _Items(oItem.MachineName)
            colHistory.Add(oItem)
            Do While colHistory.Count > _Settings("NUMBEROFSAMPLESTOKEEP")
                colHistory.RemoveAt(0)
            Loop
        End SyncLock
        Return True
    End Function

    'To the console of this machine; no console, no harm
    Private Sub Push(ByVal oItem As HistoryItem)
        Try
            Send(MachineName, ConsolePort, oItem)
        Catch ex As Exception
        End Try
    End Sub

    'Tries each queued item again; what can't be delivered stays queued
    Private Sub Forward()
        Dim colQueued As List(Of KeyValuePair(Of String, HistoryItem))
        SyncLock _Lock
            colQueued = New List(Of KeyValuePair(Of String, HistoryItem))(_ForwardQueue)
        End SyncLock
        For Each kvp As KeyValuePair(Of String, HistoryItem) In colQueued
            Try
                Send(kvp.Key, ServicePort, kvp.Value)
                SyncLock _Lock
                    _ForwardQueue.Remove(kvp)
                End SyncLock
            Catch ex As Exception
            End Try
        Next
    End Sub

    'Sends one message on its own connection and returns the answer, or Nothing once the other side has closed
    Public Shared Function Send(ByVal sMachineName As String, ByVal nPort As Integer, ByVal oMessage As Object) As Object
        Dim oAddress As IPAddress = Utility.GetIPAddressByMachineName(sMachineName, Utility.IPAddressPreference.IPv4ElseIPv6)
        Using oClient As New TcpClient(oAddress.AddressFamily)
            oClient.ReceiveTimeout = 30000
            oClient.Connect(oAddress, nPort)
            Dim oStream As NetworkStream = oClient.GetStream()
            Dim bf As New BinaryFormatter
            bf.Binder = New DeserializationBinder
            bf.Serialize(oStream, oMessage)
            oClient.Client.Shutdown(SocketShutdown.Send)
            If TypeOf oMessage Is HistoryItem Then
                oStream.Read(New Byte(0) {}, 0, 1)
                Return Nothing
            End If
            Return bf.Deserialize(oStream)
        End Using
    End Function

    Private Function ProcessCommands(ByVal dictCommands As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Dim dictReturn As New Dictionary(Of String, Object)
        SyncLock _Lock
            For Each kvp As KeyValuePair(Of String, Object) In dictCommands
                Dim sCommand As String = kvp.Key.ToUpper
                Select Case sCommand
                    Case "GETMACHINECOLLECTIONSTATUS"
                        For Each oStatus As MachineStatus In _Status.Values
                            dictReturn.Add("MACHINESTATUS" + dictReturn.Count.ToString, oStatus)
                        Next
                    Case "GETMACHINECOLLECTION"
                        Dim colAll As New List(Of HistoryItem)
                        For Each colHistory As List(Of HistoryItem) In _Items.Values
                            colAll.AddRange(colHistory)
                        Next
                        ThreadPool.QueueUserWorkItem(Sub() colAll.ForEach(AddressOf Push))
                    Case "LICENSEDNUMBEROFCLIENTS"
                        _LicensedNumberOfClients = kvp.Value
                    Case "IGNOREALARMSON", "IGNOREALARMSOFF", "HIDEON"
                        If _Status.ContainsKey(kvp.Value) Then
                            If sCommand = "HIDEON" Then
                                _Status(kvp.Value).Hidden = True
                            Else
                                _Status(kvp.Value).IgnoreAlarms = (sCommand = "IGNOREALARMSON")
                            End If
                        End If
                    Case "HIDEOFFALL"
                        For Each oStatus As MachineStatus In _Status.Values
                            oStatus.Hidden = False
                        Next
                    Case "REMOVEMACHINE"
                        _Items.Remove(kvp.Value)
                        _Status.Remove(kvp.Value)
                    Case "REBOOT"
                        ThreadPool.QueueUserWorkItem(AddressOf AskToReboot, kvp.Value)
                    Case "GETFORWARDQUEUEDEPTH"
                        dictReturn.Add("FORWARDQUEUEDEPTH", _ForwardQueue.Count)
                    Case "GETCUSTOMMACHINEALARMS"
                        dictReturn.Add("CUSTOMMACHINEALARMS", _CustomMachineAlarms)
                    Case "CUSTOMMACHINEALARMS"
                        _CustomMachineAlarms = kvp.Value
                    Case "GETSETTINGS"
                        For Each kvpSetting As KeyValuePair(Of String, Object) In _Settings
                            dictReturn.Add(kvpSetting.Key, kvpSetting.Value)
                        Next
                    Case Else
                        If _Settings.ContainsKey(sCommand) Then _Settings(sCommand) = kvp.Value
                        If sCommand = "CHECKEVERYMINUTES" Then _RoundTimer.Change(RoundInterval, RoundInterval)
                End Select
            Next
        End SyncLock
        Return dictReturn
    End Function

    'Asks the console that asked for the reboot; only its Yes "reboots" this stand-in
    Private Sub AskToReboot(ByVal oConsoleMachineName As Object)
        Try
            Dim dictQuestion As New Dictionary(Of String, Object)
            dictQuestion.Add("DOYOUWANTMETOREBOOT", MachineName)
            Dim dictAnswer As Dictionary(Of String, Object) = Send(oConsoleMachineName, ConsolePort, dictQuestion)
            If dictAnswer.ContainsKey("YES") Then
                Console.WriteLine(MachineName + ": rebooting (stand-in: the host is not rebooted)")
            Else
                Console.WriteLine(MachineName + ": reboot cancelled")
            End If
        Catch ex As Exception
            Console.WriteLine(MachineName + ": " + ex.Message)
        End Try
    End Sub
End Class
