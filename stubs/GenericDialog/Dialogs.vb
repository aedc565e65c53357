'Stand-in for the outside GenericDialog library, which can't be had here: a plain modal message box.
Public Class Dialogs

    'Shows text with one button for each non-empty button text and returns the text of the button clicked,
    '"" when the dialog is closed otherwise or when nTimeoutSeconds (above 0) runs out.
    'bTopMost keeps it above other windows; nStyle and bWide change nothing here.
    Public Shared Function PrivateMsgBox(ByVal oOwner As Object, ByVal oIcon As Icon, ByVal sTitle As String, ByVal sText As String, _
                                         ByVal sButton1 As String, ByVal sButton2 As String, ByVal sButton3 As String, _
                                         ByVal nStyle As Long, ByVal bWide As Boolean, ByVal nTimeoutSeconds As Long, ByVal bTopMost As Boolean) As String
        Dim ctlOwner As Control = TryCast(oOwner, Control)
        If ctlOwner IsNot Nothing AndAlso ctlOwner.InvokeRequired Then
            Return ctlOwner.Invoke(New Func(Of String)(Function() PrivateMsgBox(oOwner, oIcon, sTitle, sText, sButton1, sButton2, sButton3, nStyle, bWide, nTimeoutSeconds, bTopMost)))
        End If

        Dim sResult As String = ""
        Dim frm As New Form
        frm.Text = sTitle
        frm.Icon = oIcon
        frm.ShowIcon = oIcon IsNot Nothing
        frm.TopMost = bTopMost
        frm.FormBorderStyle = FormBorderStyle.FixedDialog
        frm.MinimizeBox = False
        frm.MaximizeBox = False
        frm.StartPosition = FormStartPosition.CenterParent
        frm.ClientSize = New Size(460, 260)

        Dim pnlButtons As New FlowLayoutPanel
        pnlButtons.Dock = DockStyle.Bottom
        pnlButtons.FlowDirection = FlowDirection.RightToLeft
        pnlButtons.Height = 36
        For Each sButton As String In New String() {sButton3, sButton2, sButton1}
            If sButton <> "" Then
                Dim btn As New Button
                btn.Text = sButton
                AddHandler btn.Click, Sub()
                                          sResult = btn.Text
                                          frm.Close()
                                      End Sub
                pnlButtons.Controls.Add(btn)
            End If
        Next

        Dim txtText As New TextBox
        txtText.Multiline = True
        txtText.ReadOnly = True
        txtText.TabStop = False
        txtText.ScrollBars = ScrollBars.Vertical
        txtText.Dock = DockStyle.Fill
        txtText.Text = sText.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
        frm.Controls.Add(txtText)
        frm.Controls.Add(pnlButtons)

        Dim tmrTimeout As New Timer
        If nTimeoutSeconds > 0 Then
            tmrTimeout.Interval = nTimeoutSeconds * 1000
            AddHandler tmrTimeout.Tick, Sub() frm.Close()
            tmrTimeout.Start()
        End If

        'A message must be seen: Mono hides a dialog whose owner is minimized
        Dim frmOwner As Form = TryCast(oOwner, Form)
        If frmOwner IsNot Nothing AndAlso frmOwner.WindowState = FormWindowState.Minimized Then frmOwner = Nothing
        frm.ShowDialog(frmOwner)
        tmrTimeout.Dispose()
        frm.Dispose()
        Return sResult
    End Function
End Class
