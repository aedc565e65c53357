'A machine in the console's list, with the items it sent
Public Class Machine
    Public MachineName As String
    'HistoryItem, oldest first, 1-based: Item(Count) is the newest
    Public colDriveInfoHistory As New Collection
    Public IgnoreAlarms As Boolean
    Public Hidden As Boolean
    Public LastestItemNeedsPainting As Boolean
    Public TimestampLastHistoryAdded As DateTime
    Public LastHistoryAddedMinutesAgo As Long
    Public HasSMARTAdvisory As Boolean
    Public HasSMARTPreFailure As Boolean
    Public HasNoContactAlarm As Boolean
    Public AlarmFingerprint As String = ""
    Public LastAlarmFingerprint As String = ""
    Public AlarmStateChanged As Boolean
End Class
