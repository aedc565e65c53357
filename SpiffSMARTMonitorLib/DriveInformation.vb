''' <summary>
''' Holds the drives of one reading: each physical disk with its number, hardware name, serial
''' number, raw SMART buffers and its list of parsed SMART attributes. Each SMARTAttribute is built
''' from its disk and the numbers of one attribute. Its constructor forms a UniqueID from the disk's
''' identity and the attribute ID. It then looks the ID up in the private AttributeTable to fill
''' Better, CriticalAttribute and the descriptions. The flag properties decode bits of Flags, and
''' PreFailureFlag decides whether the base class reports an alarm as "Pre-Failure" or "Advisory".
''' </summary>
<Serializable()> _
Public Class DriveInformation
    Public PhysicalDiskItems As New List(Of PhysicalDisk)

    <Serializable()> _
    Public Class PhysicalDisk
        Public DiskNumber As Integer
        Public HardwareName As String
        Public HardwareSerialNumber As String
        ''' <summary>
        ''' The caller fills this list. Attribute constructors read the disk only to form UniqueID
        ''' and keep no reference back to it.
        ''' </summary>
        Public SMART As New List(Of SMARTAttribute)
        Public SMARTData() As Byte
        Public SMARTThreasholds() As Byte

        Public Sub New(ByVal nDiskNumber As Integer, ByVal sHardwareName As String, ByVal sHardwareSerialNumber As String)
            DiskNumber = nDiskNumber
            HardwareName = sHardwareName
            HardwareSerialNumber = sHardwareSerialNumber
        End Sub
    End Class

    <Serializable()> _
    Public Class SMARTAttribute
        Inherits AttributeValue
        Public ID As Integer
        'The attribute's status flags: bit 0 pre-failure, bit 2 performance, bit 3 error rate, bit 4 count
        Public Flags As Integer
        Public Worst As Integer
        '"+" when a higher raw value is better, "-" when a lower one is, else ""
        Public Better As String

        ''' <summary>
        ''' HardwareName and HardwareSerialNumber of oPhysicalDisk must not be Nothing, since Trim
        ''' on them would throw.
        ''' </summary>
        Public Sub New(ByVal oPhysicalDisk As PhysicalDisk, ByVal nID As Integer, ByVal nFlags As Integer, ByVal nValue As Integer, ByVal nWorst As Integer, ByVal nThreshold As Integer, ByVal nRaw As Long)
            ID = nID
            Flags = nFlags
            Value = nValue
            Worst = nWorst
            Threshold = nThreshold
            Raw = nRaw
            ' Example: name " WDC WD10 ", serial " ABC123 " and ID 5 give "PhysicalDisk-WDC
            ' WD10-ABC123-005". Custom alarm settings and the alarm fingerprint match attributes
            ' by this exact string, so changing its format stops saved custom thresholds from
            ' applying.
            UniqueID = "PhysicalDisk-" + oPhysicalDisk.HardwareName.Trim + "-" + oPhysicalDisk.HardwareSerialNumber.Trim + "-" + IDText

            ' These are the values for an ID missing from the table. There are five entries, so
            ' the indexes 1 to 4 below always exist.
            Dim sFields() As String = {"", "", "0", "Unknown attribute", "This attribute is not known to " + GetType(SMARTAttribute).Namespace + "."}
            ' Every table line is scanned, and a later match would overwrite an earlier one. The
            ' "|" after the ID keeps ID 1 from matching the lines "10|" or "184|".
            For Each sLine As String In AttributeTable.Split(vbLf)
                ' None of the descriptions contains "|", so a table line splits into exactly five
                ' fields. For example, "5|-|1|Reallocated Sectors Count|…" gives Better "-" and
                ' marks the attribute critical.
                If sLine.StartsWith(nID.ToString + "|") Then sFields = sLine.Split("|")
            Next
            Better = sFields(1)
            ' Only the text "1" marks an attribute critical. A "0" or any other text does not.
            CriticalAttribute = (sFields(2) = "1")
            Description = sFields(3)
            DescriptionLong = sFields(4)
        End Sub

        Public ReadOnly Property IDText() As String
            Get
                ' Pads the ID to three digits so UniqueIDs have a fixed form: 5 gives "005", 194
                ' gives "194". An ID above 999 would be longer.
                Return ID.ToString("000")
            End Get
        End Property

        Protected Overrides ReadOnly Property PreFailureFlag() As Boolean
            Get
                ' Each flag property tests one bit. For example, Flags 51 (binary 110011) gives
                ' pre-failure True, performance False (51 And 4 = 0), error rate False (51 And 8 =
                ' 0) and count True (51 And 16 = 16).
                Return (Flags And 1) <> 0
            End Get
        End Property

        Public ReadOnly Property FlagPerformance() As Boolean
            Get
                Return (Flags And 4) <> 0
            End Get
        End Property

        Public ReadOnly Property FlagErrorRate() As Boolean
            Get
                Return (Flags And 8) <> 0
            End Get
        End Property

        Public ReadOnly Property FlagCount() As Boolean
            Get
                Return (Flags And 16) <> 0
            End Get
        End Property
    End Class

    'ID|Better|Critical|Description|DescriptionLong of the standard SMART attributes
    Private Const AttributeTable As String = _
        "1|-|0|Raw Read Error Rate|Rate of hardware errors while reading data from the disk surface." + vbLf + _
        "2|+|0|Throughput Performance|Overall throughput performance of the drive." + vbLf + _
        "3|-|0|Spin-Up Time|Average time the spindle takes to reach its operating speed." + vbLf + _
        "4||0|Start/Stop Count|Number of spindle start and stop cycles." + vbLf + _
        "5|-|1|Reallocated Sectors Count|Number of bad sectors found and remapped to the spare area." + vbLf + _
        "7|-|0|Seek Error Rate|Rate of seek errors of the heads." + vbLf + _
        "8|+|0|Seek Time Performance|Average performance of the heads' seek operations." + vbLf + _
        "9||0|Power-On Hours|Number of hours the drive has been powered on." + vbLf + _
        "10|-|1|Spin Retry Count|Number of retries to spin up after a first attempt failed." + vbLf + _
        "11|-|0|Recalibration Retries|Number of recalibrations retried after a first attempt failed." + vbLf + _
        "12||0|Power Cycle Count|Number of full power on and off cycles." + vbLf + _
        "184|-|1|End-to-End Error|Number of parity errors in the data path between the host and the media." + vbLf + _
        "187|-|1|Reported Uncorrectable Errors|Number of errors that the drive's error correction could not recover." + vbLf + _
        "188|-|1|Command Timeout|Number of operations aborted because of a timeout." + vbLf + _
        "189|-|0|High Fly Writes|Number of writes made with the head flying outside its normal range." + vbLf + _
        "190|-|0|Airflow Temperature|Temperature of the air flowing through the drive." + vbLf + _
        "191|-|0|G-Sense Error Rate|Number of errors caused by shock or vibration." + vbLf + _
        "192|-|0|Power-Off Retract Count|Number of emergency head retracts on power loss." + vbLf + _
        "193|-|0|Load/Unload Cycle Count|Number of cycles into the head landing zone." + vbLf + _
        "194|-|0|Temperature|Internal temperature of the drive." + vbLf + _
        "195||0|Hardware ECC Recovered|Number of errors corrected by the drive's error correction." + vbLf + _
        "196|-|1|Reallocation Event Count|Number of remap operations, successful or not." + vbLf + _
        "197|-|1|Current Pending Sector Count|Number of unstable sectors waiting to be remapped." + vbLf + _
        "198|-|1|Offline Uncorrectable Sector Count|Number of sectors that could not be read or written in offline scans." + vbLf + _
        "199|-|0|UltraDMA CRC Error Count|Number of transfer errors on the interface cable." + vbLf + _
        "200|-|0|Write Error Rate|Number of errors while writing a sector." + vbLf + _
        "201|-|1|Soft Read Error Rate|Number of off-track read errors." + vbLf + _
        "220|-|0|Disk Shift|Distance the disks have shifted relative to the spindle." + vbLf + _
        "240||0|Head Flying Hours|Time spent positioning the heads." + vbLf + _
        "241||0|Total LBAs Written|Total number of logical blocks written." + vbLf + _
        "242||0|Total LBAs Read|Total number of logical blocks read."
End Class
