''' <summary>
''' Form for choosing capture settings for the video input device at sHardware_Index: frame size,
''' frame rate, compressor, and a driver property page to open. On load, Ini_Combo opens a capture
''' on that device, fills the lists and preselects the device's current values. The Load handler
''' then replaces those selections with the saved shared settings. OK writes the choices back into
''' those settings and closes the form. Clicking a listed page opens that page for the same capture.
''' </summary>
Public Class FrmCam_Proparty


    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        SetProparty()
    End Sub
    Public Sub SetProparty()

        ' Index 0 is the "Without Compressor" entry, so a stored index is one more than the
        ' compressor's position in Dispositivos.VideoCompressors.
        sVideo_Compressore = Me.cmbCompress.SelectedIndex
        ' Frame rate and size are stored as the displayed text, suffix included, for example "25
        ' fps (PAL)" or "640x480".
        sFrame_Rate = Me.cmbFPS.Text
        sImage_Size = Me.cmbTam.Text
        sCam_Deriver = Me.lboxDriver.SelectedIndex

        Call Me.Close()

    End Sub

    Private Sub FrmCam_Proparty_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Ini_Combo must run first, because it fills the items that the saved indexes below select
        ' from. An index past the end of a list throws an exception.
        Call Ini_Combo()

        cmbFPS.Text = sFrame_Rate
        cmbTam.Text = sImage_Size
        cmbCompress.SelectedIndex = sVideo_Compressore
        lboxDriver.SelectedIndex = sCam_Deriver
    End Sub

    Private Sub lboxDriver_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lboxDriver.MouseDown
        ' List positions match PropertyPages because Ini_Combo adds the pages in that order. A
        ' press where no entry is selected shows nothing.
        If lboxDriver.SelectedIndex < 0 Then Exit Sub
        ' The page opens with the active form as its owner.
        CaptureInformation.CaptureInfo.PropertyPages.Item(lboxDriver.SelectedIndex).Show(Form.ActiveForm)

    End Sub
    Sub Ini_Combo()
        Dim filter As DirectX.Capture.Filter
        Dim I As Integer
        Dim cap As DirectX.Capture.PropertyPage

        ' Each load builds a new Capture for the chosen device and stores it in the shared
        ' CaptureInformation, replacing the previous one.
        CaptureInformation.Camera = Dispositivos.VideoInputDevices(sHardware_Index)

        CaptureInformation.CaptureInfo = New DirectX.Capture.Capture(CaptureInformation.Camera, Nothing)

        Dim tam As System.Drawing.Size
        Dim fps As Integer

        tam = CaptureInformation.CaptureInfo.FrameSize
        ' The rate is scaled to an integer so it can be compared exactly. For example, 25.0
        ' becomes 25000 and selects "25 fps (PAL)". A rate such as 29.97 becomes 29970, matches no
        ' entry and leaves the text unchanged.
        fps = CaptureInformation.CaptureInfo.FrameRate * 1000


        '====================================================================================
        'Preenche as opções de Tamanho da Imagem
        '====================================================================================
        cmbTam.Items.Clear()
        cmbTam.Items.Add("160x120")
        cmbTam.Items.Add("176x144")
        cmbTam.Items.Add("320x240")
        cmbTam.Items.Add("352x288")
        cmbTam.Items.Add("640x480")
        cmbTam.Items.Add("720x576")
        ' Only an exact width and height match selects an entry. Any other device size leaves the
        ' combo text as it was.
        If tam.Equals(New System.Drawing.Size(160, 120)) Then
            cmbTam.Text = "160x120"
        End If
        If tam.Equals(New System.Drawing.Size(176, 144)) Then
            cmbTam.Text = "176x144"
        End If
        If tam.Equals(New System.Drawing.Size(320, 240)) Then
            cmbTam.Text = "320x240"
        End If
        If tam.Equals(New System.Drawing.Size(352, 288)) Then
            cmbTam.Text = "352x288"
        End If
        If tam.Equals(New System.Drawing.Size(640, 480)) Then
            cmbTam.Text = "640x480"
        End If
        If tam.Equals(New System.Drawing.Size(720, 576)) Then
            cmbTam.Text = "720x576"
        End If

        '====================================================================================
        'Preenche as opções de FPS por segundo
        '====================================================================================
        cmbFPS.Items.Clear()
        cmbFPS.Items.Add("5 fps")
        cmbFPS.Items.Add("10 fps")
        cmbFPS.Items.Add("15 fps")
        cmbFPS.Items.Add("20 fps")
        cmbFPS.Items.Add("25 fps (PAL)")
        cmbFPS.Items.Add("30 fps")
        cmbFPS.Items.Add("60 fps")

        If fps = 5000 Then
            cmbFPS.Text = "5 fps"
        End If
        If fps = 10000 Then
            cmbFPS.Text = "10 fps"
        End If
        If fps = 15000 Then
            cmbFPS.Text = "15 fps"
        End If
        If fps = 20000 Then
            cmbFPS.Text = "20 fps"
        End If
        If fps = 25000 Then
            cmbFPS.Text = "25 fps (PAL)"
        End If
        If fps = 30000 Then
            cmbFPS.Text = "30 fps"
        End If
        If fps = 60000 Then
            cmbFPS.Text = "60 fps"
        End If
        '====================================================================================
        'Preenche as opções compressores
        '====================================================================================

        cmbCompress.Items.Clear()

        ' This placeholder takes position 0 and pushes every compressor down by one.
        cmbCompress.Items.Add("Without Compressor")
        If CaptureInformation.CaptureInfo.VideoCompressor Is Nothing Then
            cmbCompress.Text = "Without Compressor"
        End If
        For I = 0 To Dispositivos.VideoCompressors.Count - 1
            filter = Dispositivos.VideoCompressors(I)
            cmbCompress.Items.Add(filter.Name)
            ' The test compares object references, so an entry is preselected only if the capture
            ' holds that same filter instance.
            If (CaptureInformation.CaptureInfo.VideoCompressor Is filter) Then
                cmbCompress.Text = filter.Name
            End If
        Next

        '=========================================================================================
        'Preenche o Combo de Properties da Camera
        '=========================================================================================
        For I = 0 To CaptureInformation.CaptureInfo.PropertyPages.Count - 1
            cap = CaptureInformation.CaptureInfo.PropertyPages(I)
            ' Entries are added in PropertyPages order, which lets the MouseDown handler use a
            ' list index directly as a page index.
            lboxDriver.Items.Add(cap.Name + "...")

        Next

    End Sub

End Class
