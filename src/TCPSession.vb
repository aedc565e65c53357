Imports SpiffSMARTMonitorLib
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Public Class TCPSession


#Region " Private Variables "

    ''' <summary>
    ''' The socket and the stream both come from the same TcpClient, and ProcessRequest closes both
    ''' and sets them to Nothing, so an instance handles just one request.
    ''' </summary>
    Private _clientSocket As System.Net.Sockets.Socket
    Private _Stream As IO.Stream

    'Just in case we need this
    Private _colInboundHistoryItems As Collection
    Private _AppName As String


    ''' <summary>
    ''' Typed as Object, so the .icon read in ProcessCommand is late-bound and resolved at run time.
    ''' </summary>
    Private _frmParent As Object

#End Region

    ''' <summary>
    ''' The collection is the caller's own instance, so history items added here are visible to
    ''' whoever passed it in.
    ''' </summary>
    Public Sub New(ByVal colInboundHistoryItems As Collection, ByVal tcpClient As System.Net.Sockets.TcpClient, ByVal AppName As String, ByVal frmParent As Object)
        _colInboundHistoryItems = colInboundHistoryItems
        _clientSocket = tcpClient.Client
        _Stream = tcpClient.GetStream()
        _AppName = AppName
        _frmParent = frmParent
    End Sub

#Region "Private Functions"


    ''' <summary>
    ''' Reads exactly one serialized object from the stream and branches on its runtime type name;
    ''' only the dictionary branch writes a reply.
    ''' </summary>
    Public Sub ProcessRequest()
        Try
            Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            Dim objCommand As Object = Nothing
            bf.Binder = New DeserializationBinder()
            objCommand = bf.Deserialize(_Stream)
            ' For example, a Dictionary(Of String, Object) has type Name "Dictionary`2", which
            ' becomes "DICTIONARY`2" and matches the second branch; any other type is read and
            ' then dropped.
            Dim sHeader As String = objCommand.GetType.Name.ToUpper()

            If sHeader.StartsWith("HISTORYITEM") Then
                Dim oHistoryItem As HistoryItem
                oHistoryItem = CType(objCommand, HistoryItem)
                _colInboundHistoryItems.Add(oHistoryItem)

            ElseIf sHeader.StartsWith("DICTIONARY") Then
                Dim dictCommand As Dictionary(Of String, Object)
                dictCommand = CType(objCommand, Dictionary(Of String, Object))

                'Something just called us
                Dim dictResponse As Dictionary(Of String, Object)
                ' The reply goes back over the same stream, so it has to be written before the
                ' close below.
                dictResponse = ProcessCommand(dictCommand)

                Dim bfOut As New BinaryFormatter
                bfOut.Serialize(_Stream, dictResponse)
                ' Flush pushes the serialized reply out before the stream is closed.
                _Stream.Flush()
            End If
        Catch ex As Exception

        End Try

        ' Runs after both success and failure because the first Try swallows every exception, so a
        ' failed request just ends with the connection closed and no reply.
        Try
            'closed whether the request succeeded or failed
            _Stream.Close()
            _clientSocket.Close()
            _Stream = Nothing
            _clientSocket = Nothing
        Catch ex As Exception

        End Try

        Finalize()
    End Sub

    ''' <summary>
    ''' Keys are matched after upper-casing and unknown keys are ignored; a Nothing or empty command
    ''' yields an empty reply.
    ''' </summary>
    Private Function ProcessCommand(ByVal dictCommand As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Dim dictReturn As New Dictionary(Of String, Object)

        Try
            If dictCommand IsNot Nothing Then
                For Each kvp As KeyValuePair(Of String, Object) In dictCommand
                    Select Case kvp.Key.ToUpper

                        Case "DOYOUWANTMETOREBOOT"
                            Dim sResponse As String = GenericDialog.Dialogs.PrivateMsgBox(_frmParent, _frmParent.icon, _
                                                     _AppName, _
                                                     "Are you sure you want to reboot " & kvp.Value.ToString & "?" & vbCrLf & vbCrLf & _
                                                     "This dialog will automatically cancel in 15 seconds.", _
                                                     "No", _
                                                     "Yes", _
                                                     "", _
                                                     4, _
                                                     False, _
                                                     15, _
                                                     True)

                            ' Only a "Yes" answer adds an entry; any other answer leaves the reply
                            ' without a "YES" key.
                            If "YES" = sResponse.ToUpper Then
                                ' If two keys differing only in case both ask to reboot, a second
                                ' Add of "YES" throws, and the catch returns the reply built so
                                ' far.
                                dictReturn.Add("YES", Nothing)
                            End If
                    End Select
                Next
            End If
        Catch ex As Exception

        End Try

        Return dictReturn
    End Function


#End Region

End Class
