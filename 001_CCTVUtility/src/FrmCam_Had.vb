''' <summary>
''' Picks the video input device (sHardware_Index), then opens FrmCam_Proparty for its capture
''' properties. The caller saves the settings.
''' </summary>
Public Class FrmCam_Had

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If lboxDevice.SelectedIndex < 0 Then Exit Sub
        sHardware_Index = lboxDevice.SelectedIndex
        Dim oProparty As New FrmCam_Proparty
        oProparty.ShowDialog(Me)
        Me.Close()
    End Sub

    Private Sub FrmCam_Had_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lboxDevice.Items.Clear()
        For Each oDevice As DirectX.Capture.Filter In Dispositivos.VideoInputDevices
            lboxDevice.Items.Add(oDevice.Name)
        Next
        ' The stored index is selected when it still names a device.
        If sHardware_Index < lboxDevice.Items.Count Then lboxDevice.SelectedIndex = sHardware_Index
    End Sub
End Class
