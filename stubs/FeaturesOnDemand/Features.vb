'Stand-in for the outside FeaturesOnDemand licensing library, which can't be had here.
'It answers unpaid: no activation key is accepted, so no feature is active and every counter sums to 0.
'A feature line is UniqueGUID|FeatureGUID|...|Counter|Name|Status|...; only "Activated" lines count,
'and nothing here makes one: only a caller's own AddFeatureIfNotExist could.
Public Class Features

    Private _AppName As String
    Private colFeatures As New List(Of String())

    'Whether this installation may run; the licensing service never revokes it here
    Public Property InstanceGUIDAllowedToRun() As Boolean = True

    'oSettings, bOption and sOption change nothing here
    Public Sub New(ByVal oSettings As Object, ByVal sAppName As String, ByVal bOption As Boolean, ByVal sOption As String)
        _AppName = sAppName
    End Sub

    Public Sub AddFeatureIfNotExist(ByVal sFeatureLine As String)
        Dim sFields() As String = sFeatureLine.Split("|")
        For Each sFeature() As String In colFeatures
            If sFeature(1) = sFields(1) Then Exit Sub
        Next
        colFeatures.Add(sFields)
    End Sub

    Public Function FeatureActive(ByVal sFeatureGUID As String) As Boolean
        For Each sFeature() As String In colFeatures
            If sFeature(1) = sFeatureGUID And sFeature(5) = "Activated" Then Return True
        Next
        Return False
    End Function

    Public Function CounterSum(ByVal sFeatureGUID As String) As Long
        Dim nSum As Long = 0
        For Each sFeature() As String In colFeatures
            If sFeature(1) = sFeatureGUID And sFeature(5) = "Activated" Then nSum += CLng(sFeature(3))
        Next
        Return nSum
    End Function

    'Lists the features with their status; every activation key is refused
    Public Sub ShowFeaturesDialog()
        Dim frm As New Form
        frm.Text = _AppName + " Features On Demand"
        frm.ClientSize = New Size(420, 240)
        frm.StartPosition = FormStartPosition.CenterParent

        Dim lvFeatures As New ListView
        lvFeatures.View = View.Details
        lvFeatures.Dock = DockStyle.Fill
        lvFeatures.Columns.Add("Feature", 200)
        lvFeatures.Columns.Add("Status", 180)
        For Each sFeature() As String In colFeatures
            lvFeatures.Items.Add(New ListViewItem(New String() {sFeature(4), sFeature(5)}))
        Next

        Dim pnlKey As New FlowLayoutPanel
        pnlKey.Dock = DockStyle.Bottom
        pnlKey.Height = 60
        Dim txtKey As New TextBox
        txtKey.Width = 300
        Dim btnActivate As New Button
        btnActivate.Text = "Activate"
        Dim lblResult As New Label
        lblResult.AutoSize = True
        AddHandler btnActivate.Click, Sub() lblResult.Text = "The activation key """ + txtKey.Text + """ was refused."
        Dim btnClose As New Button
        btnClose.Text = "Close"
        btnClose.DialogResult = DialogResult.Cancel
        frm.CancelButton = btnClose
        pnlKey.Controls.AddRange(New Control() {txtKey, btnActivate, btnClose, lblResult})

        frm.Controls.Add(lvFeatures)
        frm.Controls.Add(pnlKey)
        frm.ShowDialog()
        frm.Dispose()
    End Sub
End Class
