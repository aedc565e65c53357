'One reading of a machine: its drives and machine attributes, as made by the service of that machine
<Serializable()> _
Public Class HistoryItem
    Public MachineName As String
    Public Timestamp As Date
    Public DriveInfo As New DriveInformation
    Public MachineInfo As New MachineInformation
    'HistoryItemRouteItem, 1-based: the machine that made the item, then each machine that routed it
    Public colReceivers As New Collection

    Public ReadOnly Property HasSMARTAdvisory() As Boolean
        Get
            Return AttributesInAlarm("Advisory") <> ""
        End Get
    End Property

    Public ReadOnly Property HasSMARTPreFailure() As Boolean
        Get
            Return AttributesInAlarm("Pre-Failure") <> ""
        End Get
    End Property

    Public ReadOnly Property AlarmFingerprint() As String
        Get
            Return AttributesInAlarm("")
        End Get
    End Property

    'The UniqueID of each attribute in alarm with the status given (any status for ""), each followed by "|"
    Private Function AttributesInAlarm(ByVal sStatus As String) As String
        Dim colAttributes As New List(Of AttributeValue)
        If MachineInfo IsNot Nothing Then colAttributes.AddRange(MachineInfo.Attributes)
        If DriveInfo IsNot Nothing Then
            For Each oPhysicalDisk As DriveInformation.PhysicalDisk In DriveInfo.PhysicalDiskItems
                colAttributes.AddRange(oPhysicalDisk.SMART)
            Next
        End If

        Dim sAlarms As String = ""
        For Each oAttribute As AttributeValue In colAttributes
            If oAttribute.Failure And (sStatus = "" Or oAttribute.Status = sStatus) Then
                sAlarms += oAttribute.UniqueID + "|"
            End If
        Next
        Return sAlarms
    End Function
End Class

<Serializable()> _
Public Class HistoryItemRouteItem
    Public MachineName As String
    Public AppVersion As String

    Public Sub New(ByVal sMachineName As String, ByVal sAppVersion As String)
        MachineName = sMachineName
        AppVersion = sAppVersion
    End Sub
End Class

<Serializable()> _
Public Class MachineStatus
    Public MachineName As String
    Public IgnoreAlarms As Boolean
    Public Hidden As Boolean
End Class

'What a SMART attribute and a machine attribute share: in alarm when its Value is less than or equal to its Threshold
<Serializable()> _
Public MustInherit Class AttributeValue
    Public UniqueID As String
    Public Description As String
    Public DescriptionLong As String
    Public CriticalAttribute As Boolean
    Public Value As Integer
    Public Threshold As Integer
    'The six raw bytes as one number
    Public Raw As Long

    Protected MustOverride ReadOnly Property PreFailureFlag() As Boolean

    Public ReadOnly Property Failure() As Boolean
        Get
            Return Value <= Threshold
        End Get
    End Property

    Public ReadOnly Property FailureTypeAdvisory() As Boolean
        Get
            Return Failure And Not PreFailureFlag
        End Get
    End Property

    Public ReadOnly Property FailureTypePreFailure() As Boolean
        Get
            Return Failure And PreFailureFlag
        End Get
    End Property

    Public ReadOnly Property Status() As String
        Get
            If FailureTypePreFailure Then Return "Pre-Failure"
            If FailureTypeAdvisory Then Return "Advisory"
            Return "OK"
        End Get
    End Property

    Public ReadOnly Property RawWord1() As Integer
        Get
            Return CInt(Raw And &HFFFF)
        End Get
    End Property

    Public ReadOnly Property RawWord2() As Integer
        Get
            Return CInt((Raw >> 16) And &HFFFF)
        End Get
    End Property

    Public ReadOnly Property RawWord3() As Integer
        Get
            Return CInt((Raw >> 32) And &HFFFF)
        End Get
    End Property
End Class
