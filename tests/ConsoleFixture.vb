Imports System.Reflection
Imports System.Threading
Imports SpiffSMARTMonitorLib
Imports SpiffSMARTMonitorService

<CollectionDefinition("Console")> _
Public Class ConsoleCollection
    Implements ICollectionFixture(Of ConsoleFixture)
End Class

'This machine's service stand-in, a second machine's forwarding to it, and the console started as the program starts, with -MIN
Public Class ConsoleFixture
    Implements IDisposable

    Public Const SecondMachine As String = "127.0.0.2"
    Public Form As CyleVex.frmSpiffSMARTMonitorMain
    Public ReadOnly ServiceOutput As New IO.StringWriter
    Public ReadOnly StartQuestion As String
    Public ReadOnly StartInTray As Boolean

    Public Sub New()
        CyleVex.My.MySettings.Default.Reset()
        Console.SetOut(IO.TextWriter.Synchronized(ServiceOutput))
        Dim sReadings As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "readings.txt")
        Call New SMARTMonitorService(sReadings, Environment.MachineName, "").Start()
        Call New SMARTMonitorService(sReadings, SecondMachine, Environment.MachineName).Start()

        'the main form that the program creates on its own thread (Mono drops it from OpenForms when it recreates its window)
        Dim thrdConsole As New Thread(Sub()
                                          AddHandler Application.Idle, Sub() Form = CyleVex.My.MyProject.Forms.frmSpiffSMARTMonitorMain
                                          GetType(CyleVex.frmSpiffSMARTMonitorMain).Assembly.EntryPoint.Invoke(Nothing, New Object() {New String() {"-MIN"}})
                                      End Sub)
        thrdConsole.SetApartmentState(ApartmentState.STA)
        thrdConsole.IsBackground = True
        thrdConsole.Start()
        Do While Form Is Nothing OrElse Not Form.IsHandleCreated
            Thread.Sleep(100)
        Loop
        StartQuestion = Answer("PLEASE READ", "OK")
        Assert.True(Eventually(Function() Machine(SecondMachine) IsNot Nothing And Machine(Environment.MachineName) IsNot Nothing))
        StartInTray = OnUI(Function() Form.NotifyIcon1.Visible And Not Form.ShowInTaskbar And Form.WindowState = FormWindowState.Minimized)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        'a dialog left open would hold the console's thread when the test run unloads
        OnUI(Sub() Application.OpenForms.Cast(Of Form).Where(Function(o) o IsNot Form).ToList.ForEach(Sub(o) o.Close()))
        'the listener is the one thread of the console that would keep the test run alive
        CType(Field("thrdListenerLocal"), Thread).Abort()
        CType(Field("tcpListenerLocal"), Net.Sockets.TcpListener).Stop()
    End Sub

    Public Function OnUI(Of T)(ByVal fFunction As Func(Of T)) As T
        Return Form.Invoke(fFunction)
    End Function

    Public Sub OnUI(ByVal aAction As Action)
        Form.Invoke(aAction)
    End Sub

    'True once the condition holds on the console's thread, False after 30 s
    Public Function Eventually(ByVal fCondition As Func(Of Boolean)) As Boolean
        Dim tmEnd As Date = Now.AddSeconds(30)
        Do
            Try
                If OnUI(fCondition) Then Return True
            Catch ex As InvalidOperationException
                'Mono recreates the window for ShowInTaskbar, and takes no Invoke until it has its new handle
            End Try
            If Now > tmEnd Then Return False
            Thread.Sleep(100)
        Loop
    End Function

    Public Function Field(ByVal sName As String) As Object
        Return GetType(CyleVex.frmSpiffSMARTMonitorMain).GetField(sName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form)
    End Function

    Public Function CallPrivate(ByVal sName As String, ByVal ParamArray oArgs() As Object) As Object
        Return OnUI(Function() GetType(CyleVex.frmSpiffSMARTMonitorMain).GetMethod(sName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form, oArgs))
    End Function

    Public Function Machine(ByVal sName As String) As CyleVex.Machine
        Dim colMachines As Collection = Field("colMachines")
        Return If(colMachines.Contains(sName), colMachines(sName), Nothing)
    End Function

    'What the service of the machine tells its console
    Public Sub Push(ByVal oItem As HistoryItem)
        SMARTMonitorService.Send(Environment.MachineName, SMARTMonitorService.ConsolePort, oItem)
    End Sub

    Public Function Service(ByVal sCommand As String) As Dictionary(Of String, Object)
        Dim dictCommands As New Dictionary(Of String, Object)
        dictCommands.Add(sCommand, Nothing)
        Return SMARTMonitorService.Send(Environment.MachineName, SMARTMonitorService.ServicePort, dictCommands)
    End Function

    Public Function ServiceStatus(ByVal sMachineName As String) As MachineStatus
        Return Service("GETMACHINECOLLECTIONSTATUS").Values.Cast(Of MachineStatus).First(Function(o) o.MachineName = sMachineName)
    End Function

    Public Function Row(ByVal oListView As ListView, ByVal sText As String) As ListViewItem
        Return OnUI(Function() oListView.Items.Cast(Of ListViewItem).FirstOrDefault(Function(o) o.Text = sText))
    End Function

    'A click on a row of the machine list or of the attributes, as the mouse gives it
    Public Sub Click(ByVal oListView As ListView, ByVal sText As String, ByVal eButton As MouseButtons)
        OnUI(Sub() Form.timerUpdateMachines.Interval = 100)
        Assert.True(Eventually(Function() Row(oListView, sText) IsNot Nothing), sText)
        OnUI(Sub()
                 Dim oBounds As Rectangle = Row(oListView, sText).Bounds
                 Dim e As New MouseEventArgs(eButton, 1, oBounds.X + 5, oBounds.Y + oBounds.Height \ 2, 0)
                 CallPrivate(oListView.Name + "_MouseClick", oListView, e)
                 Form.ContextMenuStripMachine.Close()
                 Form.ContextMenuStripSMART.Close()
             End Sub)
    End Sub

    'What the last menu item started left unhandled
    Public ClickError As Exception

    'Starts a menu item that opens a dialog, without waiting for it
    Public Sub Start(ByVal oItem As ToolStripItem)
        ClickError = Nothing
        Form.BeginInvoke(New MethodInvoker(Sub()
                                               Try
                                                   oItem.PerformClick()
                                               Catch ex As Exception
                                                   ClickError = ex
                                               End Try
                                           End Sub))
    End Sub

    Public Function Dialog(Of T As Form)() As T
        Dim frmFound As T = Nothing
        Assert.True(Eventually(Function()
                                   frmFound = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(o) o IsNot Form)
                                   Return frmFound IsNot Nothing
                               End Function))
        Return frmFound
    End Function

    'Waits for a dialog that shows sText, clicks its button sButton and returns all it showed
    Public Function Answer(ByVal sText As String, ByVal sButton As String) As String
        Dim sShown As String = ""
        Dim sAllShown As String = ""
        Assert.True(Eventually(Function()
                                   sAllShown = ""
                                   For Each frm As Form In Application.OpenForms.Cast(Of Form).ToArray
                                       sShown = AllText(frm)
                                       sAllShown += vbLf + "[" + sShown + "]"
                                       If frm IsNot Form And sShown.Contains(sText) Then
                                           AllControls(frm).OfType(Of Button).First(Function(o) o.Text.Replace("&", "") = sButton).PerformClick()
                                           Return True
                                       End If
                                   Next
                                   Return False
                               End Function), sText + " not in:" + sAllShown)
        Return sShown
    End Function

    Private Function AllControls(ByVal ctlParent As Control) As IEnumerable(Of Control)
        Return ctlParent.Controls.Cast(Of Control).SelectMany(Function(o) {o}.Concat(AllControls(o)))
    End Function

    Private Function AllText(ByVal frm As Form) As String
        Dim sText As String = frm.Text
        For Each ctl As Control In AllControls(frm)
            sText += vbLf + ctl.Text
            If TypeOf ctl Is ListView Then
                For Each oRow As ListViewItem In CType(ctl, ListView).Items
                    sText += vbLf + String.Join(" ", oRow.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(o) o.Text))
                Next
            End If
        Next
        Return sText
    End Function
End Class
