Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports SpiffSMARTMonitorLib

''' <summary>
''' Each test builds its items in memory with NewItem and checks them through HistoryItem, Utility
''' and the serialization binder, so no service or console needs to run.
''' </summary>
Public Class LibraryTests

    'An item of one machine with a CPU attribute and one disk, as the service makes it
    Friend Shared Function NewItem(ByVal sMachineName As String, ByVal nCPUValue As Integer, ByVal nReallocatedValue As Integer) As HistoryItem
        Dim oItem As New HistoryItem
        oItem.MachineName = sMachineName
        oItem.Timestamp = Now
        oItem.MachineInfo.OS.OSVersionBestInterpreted = "Test OS"
        oItem.MachineInfo.Attributes.Add(New MachineInformation.MachineAttribute("CPU", "Processor idle time", nCPUValue, 5, nCPUValue))
        Dim oDisk As New DriveInformation.PhysicalDisk(0, "TESTDISK", "SN1")
        oDisk.SMART.Add(New DriveInformation.SMARTAttribute(oDisk, 5, 27, nReallocatedValue, 100, 36, &H300020001L))
        oDisk.SMART.Add(New DriveInformation.SMARTAttribute(oDisk, 194, 34, 36, 45, 0, 36))
        oItem.DriveInfo.PhysicalDiskItems.Add(oDisk)
        oItem.colReceivers.Add(New HistoryItemRouteItem(sMachineName, "1.0"))
        Return oItem
    End Function

    <Fact()> _
    Public Sub AlarmRulesGiveOKAdvisoryAndPreFailure()
        ' Reallocated value 100 is above threshold 36, and CPU value 85 is above 5, so nothing is
        ' in alarm.
        Dim oItem As HistoryItem = NewItem("M", 85, 100)
        Dim oReallocated As DriveInformation.SMARTAttribute = oItem.DriveInfo.PhysicalDiskItems(0).SMART(0)
        Assert.Equal("OK", oReallocated.Status)
        Assert.False(oItem.HasSMARTAdvisory Or oItem.HasSMARTPreFailure)
        ' With no attribute in alarm the fingerprint is empty.
        Assert.Equal("", oItem.AlarmFingerprint)
        Assert.Equal("Reallocated Sectors Count", oReallocated.Description)
        Assert.True(oReallocated.CriticalAttribute And oReallocated.FlagErrorRate And oReallocated.FlagCount And Not oReallocated.FlagPerformance)
        Assert.Equal({1, 2, 3}, {oReallocated.RawWord1, oReallocated.RawWord2, oReallocated.RawWord3})

        'value equal to the threshold: pre-failure, its flags having bit 0
        oReallocated.Value = 36
        ' A value equal to the threshold counts as in alarm.
        Assert.Equal("Pre-Failure", oReallocated.Status)
        Assert.True(oItem.HasSMARTPreFailure)
        Assert.False(oItem.HasSMARTAdvisory)

        'a machine attribute, and a SMART attribute without bit 0, in alarm: advisory
        Dim oTemperature As DriveInformation.SMARTAttribute = oItem.DriveInfo.PhysicalDiskItems(0).SMART(1)
        oTemperature.Threshold = 40
        oItem.MachineInfo.Attributes(0).Value = 5
        Assert.Equal("Advisory", oTemperature.Status)
        Assert.Equal("Advisory", oItem.MachineInfo.Attributes(0).Status)
        Assert.True(oItem.HasSMARTAdvisory)
        ' The fingerprint puts machine attributes first, prefixed "Machine-", then SMART unique
        ' IDs. Each ID ends with "|".
        Assert.Equal("Machine-CPU|" + oReallocated.UniqueID + "|" + oTemperature.UniqueID + "|", oItem.AlarmFingerprint)

        ' ID 250 has no description of its own.
        Assert.Equal("Unknown attribute", New DriveInformation.SMARTAttribute(oItem.DriveInfo.PhysicalDiskItems(0), 250, 0, 1, 1, 0, 0).Description)
    End Sub

    <Fact()> _
    Public Sub CustomAlarmPutsTheAttributeOfItsMachineInAlarm()
        Dim oItem As HistoryItem = NewItem("M", 85, 100)
        Dim colAlarms As New Collection
        ' A setting for another machine leaves the CPU threshold at its default of 5.
        colAlarms.Add(New CustomAlarmSetting("OTHER", "Machine-CPU", 90))
        Utility.ProcessCustomAlarmSettings(colAlarms, oItem)
        Assert.Equal(5, oItem.MachineInfo.Attributes(0).Threshold)

        ' Lowercase "m" still matches machine "M". Threshold 90 puts CPU value 85 in alarm, and
        ' threshold 100 puts reallocated value 100 at pre-failure.
        colAlarms.Add(New CustomAlarmSetting("m", "Machine-CPU", 90))
        colAlarms.Add(New CustomAlarmSetting("m", oItem.DriveInfo.PhysicalDiskItems(0).SMART(0).UniqueID, 100))
        Utility.ProcessCustomAlarmSettings(colAlarms, oItem)
        Assert.Equal(90, oItem.MachineInfo.Attributes(0).Threshold)
        Assert.True(oItem.MachineInfo.Attributes(0).CustomAlarmSetting)
        Assert.True(oItem.HasSMARTAdvisory And oItem.HasSMARTPreFailure)
        ' The disk ID has the form PhysicalDisk-model-serial, then the attribute number padded to
        ' three digits.
        Assert.StartsWith("Machine-CPU|PhysicalDisk-TESTDISK-SN1-005|", oItem.AlarmFingerprint)

        'an item without machine information still takes its disks' custom alarms
        Dim oNoMachineInfo As HistoryItem = NewItem("M", 85, 100)
        oNoMachineInfo.MachineInfo = Nothing
        Utility.ProcessCustomAlarmSettings(colAlarms, oNoMachineInfo)
        Assert.True(oNoMachineInfo.HasSMARTPreFailure)
    End Sub

    <Fact()> _
    Public Sub CustomAlarmSettingsRoundTrip()
        Dim colAlarms As New Collection
        Dim oSetting As New CustomAlarmSetting("M", "Machine-CPU", 90)
        colAlarms.Add(oSetting, oSetting.Key)
        Dim colRead As Collection = Utility.DeSerializeCustomAlarmSettings(Utility.SerializeCustomAlarmSettings(colAlarms))
        Assert.Equal(1, colRead.Count)
        Assert.Equal(90, CType(colRead(oSetting.Key), CustomAlarmSetting).Threshold)

        ' An empty string, Nothing, or text whose threshold is not a number each give an empty
        ' collection rather than an exception.
        Assert.Equal(0, Utility.DeSerializeCustomAlarmSettings("").Count)
        Assert.Equal(0, Utility.DeSerializeCustomAlarmSettings(Nothing).Count)
        Assert.Equal(0, Utility.DeSerializeCustomAlarmSettings("M|Machine-CPU|ninety").Count)
    End Sub

    <Fact()> _
    Public Sub HistoryItemCrossesTheWireFromAnotherLibraryVersion()
        Dim oStream As New MemoryStream
        Dim bf As New BinaryFormatter
        ' Reallocated value 36 equals threshold 36, so the item is sent in pre-failure.
        bf.Serialize(oStream, NewItem("M", 85, 36))
        'as an older library would have named itself
        Dim oLatin1 As System.Text.Encoding = System.Text.Encoding.GetEncoding(28591)
        Dim sWire As String = oLatin1.GetString(oStream.ToArray)
        Dim sThisVersion As String = GetType(HistoryItem).Assembly.GetName.Version.ToString
        Dim oOlder As New MemoryStream(oLatin1.GetBytes(sWire.Replace("Version=" + sThisVersion, "Version=0.9.0.0")))
        ' The binder resolves the older assembly version to this library's types.
        bf.Binder = New DeserializationBinder
        Dim oItem As HistoryItem = bf.Deserialize(oOlder)
        Assert.Equal("M", oItem.MachineName)
        Assert.True(oItem.HasSMARTPreFailure)
        Assert.Equal("1.0", CType(oItem.colReceivers(1), HistoryItemRouteItem).AppVersion)

        'a type that the console and the service do not send each other is refused
        Dim dictCommands As New Dictionary(Of String, Object)
        ' A dictionary holding a Version is not a type the binder accepts, so it must throw.
        dictCommands.Add("VERSION", New Version(1, 0))
        Dim oOther As New MemoryStream
        bf.Serialize(oOther, dictCommands)
        ' The stream is rewound because Serialize left it at its end.
        oOther.Position = 0
        Assert.Throws(Of Runtime.Serialization.SerializationException)(Function() bf.Deserialize(oOther))
    End Sub

    <Fact()> _
    Public Sub ThisMachineResolvesToAnAddress()
        Dim oAddress As Net.IPAddress = Utility.GetIPAddressByMachineName(Environment.MachineName, Utility.IPAddressPreference.IPv4ElseIPv6)
        Assert.Equal(Net.Sockets.AddressFamily.InterNetwork, oAddress.AddressFamily)
        ' The reserved ".invalid" name never resolves, and the lookup returns Nothing instead of
        ' throwing.
        Assert.Null(Utility.GetIPAddressByMachineName("no-such-machine.invalid", Utility.IPAddressPreference.IPv4ElseIPv6))
    End Sub
End Class
