' Runs a camera preview on a form, grabs single frames into a photo box, lets the user crop a
' frame by dragging, and saves it as a PNG. Start builds a DirectX.Capture Capture object for the
' device chosen by sHardware_Index and routes grabbed frames to RefreshImage, which puts them in
' PicPhoto; Stop tears that object down again. The three PicPhoto mouse handlers share the crop
' fields: down fixes the corner, move updates the size and draws the outline, and up cuts the
' bitmap. Save and clear both work in sFolder_Path_Temp, whose value is fixed during load from the
' stored photo path settings.
Imports DirectX.Capture
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D

Public Class FrmVideo

#Region " Declaration "
    Private blnPause As Boolean
    Dim sFile_Path As String = ""
    ''' <summary>
    ''' Default folder for saved and cleared images; FrmVideo_Load replaces it with the stored photo
    ''' path plus a backslash when that option is on and the path is not empty, so settings saved
    ''' later take effect only on the next load.
    ''' </summary>
    Dim sFolder_Path_Temp As String = Application.StartupPath & "\CCTV Temp Image\"

    Dim bln_Use_Photo_Save_Path As Boolean

    ''' <summary>
    ''' Crop selection in PicPhoto client pixels: cropX and cropY are the corner where the left
    ''' button went down, and width and height are the offset to the pointer, negative when dragged
    ''' left or up.
    ''' </summary>
    Dim cropX, cropY, cropWidth, cropHeight As Integer
    Dim oCropX As Integer
    Dim oCropY As Integer
    ''' <summary>
    ''' Holds the last crop result, which stays on display in PicPhoto.
    ''' </summary>
    Dim cropBitmap As Bitmap
    Dim tmppoint As Point
    ''' <summary>
    ''' Pen for the selection outline, rebuilt from cropPenColor and cropPenSize on each left press.
    ''' </summary>
    Public cropPen As Pen
    Public cropPenSize As Integer = 1
    Public cropDashStyle As DashStyle = DashStyle.Solid
    Public cropPenColor As Color = Color.Yellow
#End Region

    ''' <summary>
    ''' Handler for FrameCaptureComplete once Ini_Main subscribes it; it shows the frame carried by
    ''' the passed PictureBox in PicPhoto by assigning the same Image object.
    ''' </summary>
    Sub RefreshImage(ByVal Frame As System.Windows.Forms.PictureBox)
        Try
            PicPhoto.Image = Frame.Image
            PicPhoto.Refresh()
        Catch ex As Exception
            ModErrorHand.ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                  System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                   ex.Message, ex.Source, BtMsgType.BtError, True)
        End Try
    End Sub

#Region " Video Medel Event "
    Private Sub btnCapture_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCapture_Photo.Click
        Try
            ' Asks the running capture object for one frame; the frame is shown when
            ' FrameCaptureComplete reaches RefreshImage, not through a return value here.
            CaptureInformation.CaptureInfo.CaptureFrame()
        Catch ex As Exception
            ModErrorHand.ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                  System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                   ex.Message, ex.Source, BtMsgType.BtError, True)
        End Try
    End Sub
    Private Sub cmdStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Try
            ' The buttons are flipped before Ini_Main runs, so if it fails (it logs its own
            ' errors) Stop stays enabled and Start disabled.
            btnStop.Enabled = True
            btnStart.Enabled = False

            Ini_Main()

        Catch ex As Exception
        End Try
    End Sub
    Private Sub cmdStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStop.Click
        Try
            btnStop.Enabled = False
            btnStart.Enabled = True

            ' Teardown order: the capture is stopped first, then the camera reference and property
            ' window are released, and the preview target is cleared before the capture object is
            ' disposed; an exception at any step skips the remaining ones without a message.
            CaptureInformation.CaptureInfo.Stop()
            CaptureInformation.Camera = Nothing
            CaptureInformation.ConfWindow.Dispose()
            CaptureInformation.ConfWindow = Nothing
            CaptureInformation.CaptureInfo.PreviewWindow = Nothing
            CaptureInformation.CaptureInfo.Dispose()
            ' Detaches RefreshImage from the capture object being torn down, so it no longer
            ' receives its frames; Ini_Main attaches to each new object it creates.
            RemoveHandler CaptureInformation.CaptureInfo.FrameCaptureComplete, AddressOf RefreshImage
        Catch ex As Exception
        End Try
    End Sub
    Private Sub btnDevice_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDevice.Click
        Try
            Dim ConfiMedia As New FrmCam_Had
            ConfiMedia.ShowDialog(Me)
            ' Runs only after the modal device dialog closes, so any choice made there is stored
            ' before this form closes.
            Save_Setting_In_File(0)
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
#End Region

    Private Sub FrmVideo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Save_Setting_In_File(1)
            Dim Epir_date As Date = "30/12/2020"

            ' When today is past the fixed expiry value, a message is shown and End stops the
            ' whole program, not just this form.
            If Epir_date < Now.Date Then
                MsgBox("its free for use, this Version is Expire, for new version please contact on : support@example-vendor.example ")
                End
            End If

            txt_Path.Text = GetSetting(Application.ProductName, Application.ProductName, "CCTV_File_Path", "")
            ' The check box and the flag read the same stored value, written as a CheckState
            ' number by btnSave_Photo_Click, so "1" converts to True and the default 0 to False.
            chk_Use_Photo_Save_Path.Checked = CBool(GetSetting(Application.ProductName, Application.ProductName, "Use_Photo_Save_Path", 0))
            '------------------------------------------------
            bln_Use_Photo_Save_Path = CBool(GetSetting(Application.ProductName, Application.ProductName, "Use_Photo_Save_Path", 0))
            '------------------------------------------------
            If bln_Use_Photo_Save_Path And txt_Path.Text <> "" Then
                sFolder_Path_Temp = txt_Path.Text & "\"
            End If
            btnStop.Enabled = False
            btnStart.Enabled = True
            lbl1.Text = "Provide By : Example Vendor"
            lbl2.Text = "Developed By : Sample Developer" & vbNewLine & "Email : support@example-vendor.example" & vbNewLine & "Mob : 00 00000 00000" & vbNewLine & "Web : www.example-vendor.example"
            Me.Text = Me.Text & "   [ Provide By:- Example Vendor]"
            Me.Text = Me.Text & "   [ Mail Id:- support@example-vendor.example]"
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Ini_Main()
        Try
            CaptureInformation.Camera = Nothing
            CaptureInformation.CaptureInfo = Nothing
            ' The device is looked up by the shared sHardware_Index, so after
            ' btnClear_OLD_Device_Data resets it to 0 the next start opens the first listed input
            ' device.
            CaptureInformation.Camera = Dispositivos.VideoInputDevices(sHardware_Index)
            CaptureInformation.CaptureInfo = New Capture(CaptureInformation.Camera, Nothing)
            '-----------------------------------------------------------------------------------------
            CaptureInformation.CaptureInfo.PreviewWindow = Me.PicVideoBoard
            ' Each start adds one subscription on the new capture object; cmdStop_Click removes
            ' it.
            AddHandler CaptureInformation.CaptureInfo.FrameCaptureComplete, AddressOf Me.RefreshImage
            CaptureInformation.Counter = 1
            CaptureInformation.CounterFrames = 1
            CaptureInformation.ConfWindow = Nothing
            CaptureInformation.ConfWindow = New FrmCam_Proparty
            CaptureInformation.ConfWindow.Refresh()
            CaptureInformation.PathVideo = ""
            ' ConfParamCam runs before PrepareCam, which receives the PathVideo value emptied just
            ' above.
            ConfParamCam()
            PrepareCam(CaptureInformation.PathVideo)

            'Check camera is connected
            CaptureInformation.CaptureInfo.CaptureFrame()

        Catch ex As Exception
            ModErrorHand.ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                  System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                   ex.Message, ex.Source, BtMsgType.BtError, True)
        End Try
    End Sub

#Region " Proparty setting in loading "
    ''' <summary>
    ''' Makes a fresh property window each time, replacing the shared ConfWindow reference, and
    ''' shows it without blocking this form.
    ''' </summary>
    Private Sub btnProparty_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            CaptureInformation.ConfWindow = Nothing
            CaptureInformation.ConfWindow = New FrmCam_Proparty
            CaptureInformation.ConfWindow.Refresh()
            CaptureInformation.ConfWindow.Show()
        Catch ex As Exception
            ModErrorHand.ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, _
                      System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                       ex.Message, ex.Source, BtMsgType.BtError, True)
        End Try
    End Sub
#End Region

#Region " Picture Photo Event "
    Private Sub PreviewPictureBox_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PicPhoto.MouseDown
        Try
            If e.Button = MouseButtons.Left Then
                ' Only the left button starts a selection; cropHeight keeps its old value, but
                ' cropWidth 0 alone makes MouseUp skip cropping after a plain click.
                cropX = e.X
                cropY = e.Y
                cropWidth = 0
                cropPen = New Pen(cropPenColor, cropPenSize)
                cropPen.DashStyle = DashStyle.DashDotDot
                Me.Cursor = Cursors.Cross
            End If
            PicPhoto.Refresh()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub PreviewPictureBox_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PicPhoto.MouseMove
        Try
            ' With no image there is nothing to crop, so no outline is drawn.
            If PicPhoto.Image Is Nothing Then
                Return
            End If

            If e.Button = MouseButtons.Left Then
                ' Refresh repaints the box first, wiping the outline from the previous move so
                ' only the current rectangle shows; the outline is drawn on the control's surface,
                ' not into the image.
                PicPhoto.Refresh()
                cropWidth = e.X - cropX
                cropHeight = e.Y - cropY
                Using grPhoto As Graphics = PicPhoto.CreateGraphics
                    grPhoto.DrawRectangle(cropPen, cropX, cropY, cropWidth, cropHeight)
                End Using
            End If

        Catch ex As Exception
            If Err.Number = 5 Then Return
        End Try
    End Sub

    Private Sub PreviewPictureBox_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PicPhoto.MouseUp
        Try
            Me.Cursor = Cursors.Default
            Try
                ' A plain click, or a drag to the left or upward, leaves the width or height below
                ' 1, and the image is left as it is.
                If cropWidth < 1 Or cropHeight < 1 Then
                    Return 'end if the user did not select an area
                End If
                Dim CropRect As New Rectangle(cropX, cropY, cropWidth, cropHeight)
                ' The frame is first scaled to the box's client size so mouse coordinates address
                ' the matching pixels of originalimage; a 640x480 frame in a 320x240 box becomes
                ' 320x240 before cutting.
                Dim originalimage As New Bitmap(PicPhoto.Image, PicPhoto.Width, PicPhoto.Height)
                cropBitmap = New Bitmap(cropWidth, cropHeight)
                Dim grCraph As Graphics = Graphics.FromImage(cropBitmap)
                grCraph.InterpolationMode = InterpolationMode.HighQualityBicubic
                grCraph.PixelOffsetMode = PixelOffsetMode.HighQuality
                grCraph.CompositingQuality = CompositingQuality.HighQuality
                ' Copies only CropRect from the scaled frame to the top-left of cropBitmap; a drag
                ' from (50,40) to (150,100) gives width 100 and height 60, so a 100x60 bitmap of
                ' that region.
                grCraph.DrawImage(originalimage, 0, 0, CropRect, GraphicsUnit.Pixel)
                grCraph.Dispose()
                originalimage.Dispose()
                ' The crop replaces the displayed photo, so a further drag crops the already
                ' cropped image and a later save writes this result.
                PicPhoto.Image = cropBitmap
                PicPhoto.Refresh()
            Catch ex As Exception
                ModErrorHand.ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                      System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                       ex.Message, ex.Source, BtMsgType.BtError, True)
            End Try
        Catch ex As Exception

        End Try
    End Sub
#End Region

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
        Me.Dispose()
    End Sub

#Region " Save Photo in Floder "
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            ' The folder is created before the image check, so it can exist even when nothing is
            ' saved.
            If Not System.IO.Directory.Exists(sFolder_Path_Temp) Then
                System.IO.Directory.CreateDirectory(sFolder_Path_Temp)
            End If
            Dim sFileName As String = ""
            sFile_Path = ""
            Dim arr(9) As String

            ' The name is day-month-year_hour-minute.Png built from unpadded numbers, so hour 9
            ' and minute 7 end the name with "_9-7.Png"; two saves in the same minute share one
            ' name, and the earlier file is deleted and overwritten below.
            arr(0) = Now.Date.Day
            arr(1) = "-"
            arr(2) = Now.Date.Month
            arr(3) = "-"
            arr(4) = Now.Date.Year
            arr(5) = "_"
            arr(6) = Now.TimeOfDay.Hours
            arr(7) = "-"
            arr(8) = Now.TimeOfDay.Minutes
            arr(9) = ".Png"
            sFileName = arr(0) & arr(1) & arr(2) & arr(3) & arr(4) & arr(5) & arr(6) & arr(7) & arr(8) & arr(9)

            sFile_Path = sFolder_Path_Temp & sFileName


            Dim img As Image = PicPhoto.Image
            If img Is Nothing Then
                MsgBox(" Please Select Image")
                Exit Sub
            End If
            If System.IO.File.Exists(sFile_Path) Then System.IO.File.Delete(sFile_Path)
            img.Save(sFile_Path, ImageFormat.Png)
            MsgBox(" Image Save : " & sFileName)
            ' After a successful save the photo is cleared and the window minimised.
            PicPhoto.Image = Nothing
            Me.WindowState = FormWindowState.Minimized

        Catch ex As Exception
            ModErrorHand.ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                 System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                  ex.Message, ex.Source, BtMsgType.BtError, True)
        End Try
    End Sub
#End Region

    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClear.Click
        Try
            PicPhoto.Image = Nothing
            ' Deletes each file directly inside sFolder_Path_Temp, which is the user's chosen
            ' folder when the stored photo path option was on at load; subfolders are not touched.
            If System.IO.Directory.Exists(sFolder_Path_Temp) Then
                Dim Temp_Files() As String = System.IO.Directory.GetFiles(sFolder_Path_Temp)
                For Each str_file As String In Temp_Files
                    If System.IO.File.Exists(str_file) Then
                        System.IO.File.Delete(str_file)
                    End If
                Next
            End If
        Catch ex As Exception
            ModErrorHand.ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, _
                                 System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), _
                                  ex.Message, ex.Source, BtMsgType.BtError, True)
        End Try
    End Sub

    Private Sub btnCCTV_Browse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCCTV_Browse.Click
        Try
            Dim FBD As FolderBrowserDialog = New FolderBrowserDialog
            ' The dialog result is not checked, so closing it with Cancel still copies
            ' SelectedPath into the box.
            FBD.ShowDialog()
            txt_Path.Text = FBD.SelectedPath
            FBD = Nothing
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnSave_Photo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave_Photo.Click
        ' Stores the values only; sFolder_Path_Temp keeps its current value until the form loads
        ' again.
        SaveSetting(Application.ProductName, Application.ProductName, "CCTV_File_Path", txt_Path.Text)
        SaveSetting(Application.ProductName, Application.ProductName, "Use_Photo_Save_Path", chk_Use_Photo_Save_Path.CheckState)
        MsgBox("Photo Setting Save")
    End Sub

    Private Sub btnClear_OLD_Device_Data_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear_OLD_Device_Data.Click
        ' Resets the shared device values, including the index Ini_Main uses to pick the camera,
        ' then calls Save_Setting_In_File(0) straight away, as btnDevice_Click does after the
        ' device dialog.
        sFrame_Rate = ""
        sImage_Size = ""
        sVideo_Compressore = -1
        sCam_Deriver = -1
        sHardware_Index = 0
        Save_Setting_In_File(0)
    End Sub
End Class
