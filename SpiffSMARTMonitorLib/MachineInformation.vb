''' <summary>
''' Holds the machine side of a reading: an OS description and machine attributes. Their UniqueID is
''' "Machine-" plus their ID, which custom alarm settings match, and their alarms are always
''' advisories.
''' </summary>
<Serializable()> _
Public Class MachineInformation
    Public OS As New OperatingSystemInformation
    Public Attributes As New List(Of MachineAttribute)

    <Serializable()> _
    Public Class OperatingSystemInformation
        Public OSVersionBestInterpreted As String = ""
    End Class

    'A reading of the machine itself, such as CPU; in alarm it is an advisory
    <Serializable()> _
    Public Class MachineAttribute
        Inherits AttributeValue
        Public ID As String
        ''' <summary>
        ''' Utility.ProcessCustomAlarmSettings sets this True after it replaces Threshold with a
        ''' user's custom value.
        ''' </summary>
        Public CustomAlarmSetting As Boolean

        Public Sub New(ByVal sID As String, ByVal sDescription As String, ByVal nValue As Integer, ByVal nThreshold As Integer, ByVal nRaw As Long)
            ID = sID
            UniqueID = "Machine-" + sID
            Description = sDescription
            DescriptionLong = sDescription
            Value = nValue
            Threshold = nThreshold
            Raw = nRaw
        End Sub

        Protected Overrides ReadOnly Property PreFailureFlag() As Boolean
            Get
                Return False
            End Get
        End Property
    End Class
End Class
