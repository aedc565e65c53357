Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.Serialization
Imports System.Text.RegularExpressions

Public Class Utility

    Public Enum IPAddressPreference
        IPv4ElseIPv6Any
        IPv4ElseIPv6
    End Enum

    'The machine's IPv4 address, else (IPv4ElseIPv6Any) the IPv6 wildcard where this machine has IPv6, else its IPv6 address, else Nothing
    Public Shared Function GetIPAddressByMachineName(ByVal sMachineName As String, ByVal ePreference As IPAddressPreference) As IPAddress
        Dim oAddresses() As IPAddress = {}
        Try
            oAddresses = Dns.GetHostAddresses(sMachineName)
        Catch ex As Exception
        End Try

        For Each oAddress As IPAddress In oAddresses
            If oAddress.AddressFamily = AddressFamily.InterNetwork Then Return oAddress
        Next
        If ePreference = IPAddressPreference.IPv4ElseIPv6Any Then
            If Socket.OSSupportsIPv6 Then Return IPAddress.IPv6Any
            Return Nothing
        End If
        For Each oAddress As IPAddress In oAddresses
            If oAddress.AddressFamily = AddressFamily.InterNetworkV6 Then Return oAddress
        Next
        Return Nothing
    End Function

    'One custom alarm a line: machine name|attribute UniqueID|threshold
    Public Shared Function SerializeCustomAlarmSettings(ByVal colCustomMachineAlarms As Collection) As String
        Dim sSettings As String = ""
        For Each oSetting As CustomAlarmSetting In colCustomMachineAlarms
            sSettings += oSetting.MachineName + "|" + oSetting.UniqueID + "|" + oSetting.Threshold.ToString + vbLf
        Next
        Return sSettings
    End Function

    Public Shared Function DeSerializeCustomAlarmSettings(ByVal sSettings As String) As Collection
        Dim colCustomMachineAlarms As New Collection
        Try
            For Each sLine As String In ("" + sSettings).Split(New Char() {vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim sFields() As String = sLine.Split("|")
                Dim oSetting As New CustomAlarmSetting(sFields(0), sFields(1), Integer.Parse(sFields(2)))
                colCustomMachineAlarms.Add(oSetting, oSetting.Key)
            Next
        Catch ex As Exception
            Return New Collection
        End Try
        Return colCustomMachineAlarms
    End Function

    'Gives each attribute of the item's machine that has a custom alarm that alarm's threshold
    Public Shared Sub ProcessCustomAlarmSettings(ByVal colCustomMachineAlarms As Collection, ByVal oHistoryItem As HistoryItem)
        For Each oSetting As CustomAlarmSetting In colCustomMachineAlarms
            If String.Compare(oSetting.MachineName, oHistoryItem.MachineName, True) <> 0 Then Continue For

            'an item may come without machine information
            If oHistoryItem.MachineInfo IsNot Nothing Then
                For Each oMachineAttribute As MachineInformation.MachineAttribute In oHistoryItem.MachineInfo.Attributes
                    If oMachineAttribute.UniqueID = oSetting.UniqueID Then
                        oMachineAttribute.Threshold = oSetting.Threshold
                        oMachineAttribute.CustomAlarmSetting = True
                    End If
                Next
            End If
            For Each oPhysicalDisk As DriveInformation.PhysicalDisk In oHistoryItem.DriveInfo.PhysicalDiskItems
                For Each oSMARTAttribute As DriveInformation.SMARTAttribute In oPhysicalDisk.SMART
                    If oSMARTAttribute.UniqueID = oSetting.UniqueID Then oSMARTAttribute.Threshold = oSetting.Threshold
                Next
            Next
        Next
    End Sub
End Class

'A threshold that the user set for one attribute of one machine
<Serializable()> _
Public Class CustomAlarmSetting
    Public MachineName As String
    Public UniqueID As String
    Public Threshold As Integer

    Public Sub New(ByVal sMachineName As String, ByVal sUniqueID As String, ByVal nThreshold As Integer)
        MachineName = sMachineName
        UniqueID = sUniqueID
        Threshold = nThreshold
    End Sub

    'Its key in a collection of custom alarms
    Public ReadOnly Property Key() As String
        Get
            Return MachineName.ToUpper + "|" + UniqueID
        End Get
    End Property
End Class

'Binds the type names that arrive to this library's types, whatever version of the library sent them, and refuses
'every type that the console and the service do not send each other
Public Class DeserializationBinder
    Inherits SerializationBinder

    Private Shared ReadOnly reLibrary As New Regex("SpiffSMARTMonitorLib, Version=[^,\]]*, Culture=[^,\]]*, PublicKeyToken=[^,\]]*")
    'What holds this library's items and the commands on the wire, besides this library's own types
    Private Shared ReadOnly sFrameworkCollections() As String = {"System.Collections.Generic.List`1", "System.Collections.Generic.Dictionary`2", "System.Collections.Generic.KeyValuePair`2", "System.Collections.Generic.GenericEqualityComparer`1"}
    Private Shared ReadOnly oFrameworkValues() As Type = {GetType(Object), GetType(String), GetType(Date), GetType(Decimal), GetType(Collection)}

    Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
        Dim sThisAssembly As String = GetType(DeserializationBinder).Assembly.FullName
        Dim oType As Type = Type.GetType(reLibrary.Replace(typeName, sThisAssembly) + ", " + reLibrary.Replace(assemblyName, sThisAssembly))
        If oType Is Nothing OrElse Not IsSentOnTheWire(oType) Then Throw New SerializationException("Not a type of this wire: " + typeName)
        Return oType
    End Function

    Private Shared Function IsSentOnTheWire(ByVal oType As Type) As Boolean
        If oType.IsArray Then Return IsSentOnTheWire(oType.GetElementType)
        If oType.IsGenericType Then
            Return oType.Assembly Is GetType(Object).Assembly AndAlso Array.IndexOf(sFrameworkCollections, oType.GetGenericTypeDefinition.FullName) >= 0 AndAlso _
                   Array.TrueForAll(oType.GetGenericArguments, AddressOf IsSentOnTheWire)
        End If
        Return oType.Assembly Is GetType(DeserializationBinder).Assembly OrElse oType.IsPrimitive OrElse Array.IndexOf(oFrameworkValues, oType) >= 0
    End Function
End Class
