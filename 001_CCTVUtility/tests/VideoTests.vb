Imports System.Reflection
Imports CCTV_Utility

''' <summary>
''' FrmVideo's buttons, pressed on the stand-in camera. FrmVideo_Load ends the program because this
''' version has expired, so every test shows FrmVideo with that Load handler taken off and works
''' behind the check.
''' </summary>
Public Class VideoTests
    ' Under the test host, Application.StartupPath is the SDK's test host folder, so the photo
    ' folder is put beside the tests, in the same form of path as the program's.
    Private Shared ReadOnly sTemp_Folder As String = CurDir() & "\CCTV Temp Image\"

    Private Shared Function ShowVideo() As FrmVideo
        Dim oVideo As New FrmVideo
        Dim oLoad As MethodInfo = GetType(FrmVideo).GetMethod("FrmVideo_Load", BindingFlags.NonPublic Or BindingFlags.Instance)
        GetType(Form).GetEvent("Load").RemoveEventHandler(oVideo, [Delegate].CreateDelegate(GetType(EventHandler), oVideo, oLoad))
        GetType(FrmVideo).GetField("sFolder_Path_Temp", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(oVideo, sTemp_Folder)
        oVideo.Show()
        Application.DoEvents()
        Return oVideo
    End Function

    ''' <summary>Shows FrmVideo and presses Start with these camera settings.</summary>
    Private Shared Function StartVideo(Optional ByVal sSize As String = "640x480", Optional ByVal iCompressor As Integer = 0) As FrmVideo
        sImage_Size = sSize
        sFrame_Rate = "30 fps"
        sVideo_Compressore = iCompressor
        sHardware_Index = 0
        Return PressStart(ShowVideo())
    End Function

    ''' <summary>Start shows no message: a failing start shows its error.</summary>
    Private Shared Function PressStart(ByVal oVideo As FrmVideo) As FrmVideo
        Using oAns As New DialogAnswerer
            oVideo.btnStart.PerformClick()
            Assert.Empty(oAns.Seen)
        End Using
        Return oVideo
    End Function

    Private Shared Sub Mouse(ByVal oPic As PictureBox, ByVal sEvent As String, ByVal oButton As MouseButtons, ByVal x As Integer, ByVal y As Integer)
        GetType(Control).GetMethod(sEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oPic, {New MouseEventArgs(oButton, 1, x, y, 0)})
    End Sub

    Private Shared Sub Drag(ByVal oPic As PictureBox, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Mouse(oPic, "OnMouseDown", MouseButtons.Left, x1, y1)
        Mouse(oPic, "OnMouseMove", MouseButtons.Left, x2, y2)
        Mouse(oPic, "OnMouseUp", MouseButtons.Left, x2, y2)
    End Sub

    ''' <summary>
    ''' Opens the device dialog from the Setting tab, picks the device and, in the property form,
    ''' shows the property page, then chooses size, rate and compressor (an index of its combo).
    ''' </summary>
    Private Shared Function ChooseDevice(ByVal sSize As String, ByVal sRate As String, ByVal iCompress As Integer) As DialogAnswerer
        Dim oVideo As FrmVideo = ShowVideo()
        oVideo.TabControl1.SelectedTab = oVideo.TabPage2
        Dim oAns As New DialogAnswerer
        ' The next dialog opens inside this one's button, so each is pressed after the answer.
        oAns.OnForm = Sub(oForm)
                          If TypeOf oForm Is FrmCam_Had Then
                              Dim oHad As FrmCam_Had = oForm
                              oHad.lboxDevice.SelectedIndex = 0
                              oHad.BeginInvoke(Sub() oHad.btnOK.PerformClick())
                          ElseIf TypeOf oForm Is FrmCam_Proparty Then
                              Dim oProp As FrmCam_Proparty = oForm
                              oProp.BeginInvoke(Sub()
                                                    oProp.lboxDriver.SelectedIndex = 0
                                                    GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oProp.lboxDriver, {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
                                                    oProp.cmbTam.Text = sSize
                                                    oProp.cmbFPS.Text = sRate
                                                    oProp.cmbCompress.SelectedIndex = If(iCompress < 0, oProp.cmbCompress.Items.Count - 1, iCompress)
                                                    oProp.btnOK.PerformClick()
                                                End Sub)
                          Else
                              oForm.Close()
                          End If
                      End Sub
        Using oAns
            oVideo.btnDevice.PerformClick()
        End Using
        Assert.True(oVideo.IsDisposed)
        Return oAns
    End Function

    ''' <summary>The next start reads the written settings back, then Start applies them.</summary>
    Private Shared Function StartAgain() As FrmVideo
        sImage_Size = "720x576" : sFrame_Rate = "5 fps" : sVideo_Compressore = 1 : sHardware_Index = 7
        Save_Setting_In_File(1)
        Return PressStart(ShowVideo())
    End Function

    <Fact>
    Public Sub StartShowsLiveVideoAndStopEndsIt()
        Using oVideo As FrmVideo = StartVideo()
            Assert.NotNull(oVideo.PicVideoBoard.BackgroundImage)
            Assert.Equal(New Size(640, 480), oVideo.PicPhoto.Image.Size)
            Assert.True(oVideo.btnStop.Enabled)
            oVideo.btnStop.PerformClick()
            Assert.True(oVideo.btnStart.Enabled)
            Assert.Null(CaptureInformation.CaptureInfo.PreviewWindow)
            ' A stopped capture hands no frame to the photo box.
            oVideo.PicPhoto.Image = Nothing
            oVideo.btnCapture_Photo.PerformClick()
            Assert.Null(oVideo.PicPhoto.Image)
        End Using
    End Sub

    <Fact>
    Public Sub PhotoBringsAFrameToThePhotoBox()
        Using oVideo As FrmVideo = StartVideo("320x240")
            oVideo.PicPhoto.Image = Nothing
            oVideo.btnCapture_Photo.PerformClick()
            Assert.Equal(New Size(320, 240), oVideo.PicPhoto.Image.Size)
            Assert.True(oVideo.ClientRectangle.Contains(oVideo.PicPhoto.Bounds))
        End Using
    End Sub

    <Fact>
    Public Sub DraggingOnThePhotoCropsIt()
        Using oVideo As FrmVideo = StartVideo()
            Drag(oVideo.PicPhoto, 100, 100, 200, 150)
            Assert.Equal(New Size(100, 50), oVideo.PicPhoto.Image.Size)
        End Using
    End Sub

    ''' <summary>A drag to the left or upward, and a plain click after a crop, leave the photo as it
    ''' is and show nothing.</summary>
    <Fact>
    Public Sub CropNeedsADragToTheRightAndDown()
        Using oVideo As FrmVideo = StartVideo(), oAns As New DialogAnswerer
            Dim oPhoto As Image = oVideo.PicPhoto.Image
            Drag(oVideo.PicPhoto, 200, 100, 100, 150)
            Assert.Same(oPhoto, oVideo.PicPhoto.Image)
            Drag(oVideo.PicPhoto, 100, 150, 200, 100)
            Assert.Same(oPhoto, oVideo.PicPhoto.Image)
            Drag(oVideo.PicPhoto, 100, 100, 200, 150)
            oPhoto = oVideo.PicPhoto.Image
            Mouse(oVideo.PicPhoto, "OnMouseDown", MouseButtons.Left, 20, 20)
            Mouse(oVideo.PicPhoto, "OnMouseUp", MouseButtons.Left, 20, 20)
            Assert.Same(oPhoto, oVideo.PicPhoto.Image)
            Assert.Empty(oAns.Seen)
        End Using
    End Sub

    ''' <summary>The photo is saved as PNG; a second Save in the same minute, with the photo
    ''' cleared, asks for one and keeps the saved file.</summary>
    <Fact>
    Public Sub SaveWritesThePhotoToTheTempFolder()
        Using oVideo As FrmVideo = StartVideo(), oAns As New DialogAnswerer
            oVideo.btnSave.PerformClick()
            Dim sFile As String = oAns.Seen.Single().Replace(" Image Save : ", "")
            Using oSaved As Image = Image.FromFile(sTemp_Folder & sFile)
                Assert.Equal(New Size(640, 480), oSaved.Size)
                Assert.Equal(Imaging.ImageFormat.Png, oSaved.RawFormat)
            End Using
            Assert.Null(oVideo.PicPhoto.Image)
            oVideo.btnSave.PerformClick()
            Assert.Equal(" Please Select Image", oAns.Seen.Last())
            Assert.True(File.Exists(sTemp_Folder & sFile))
        End Using
    End Sub

    ''' <summary>With no photo, Save asks for one.</summary>
    <Fact>
    Public Sub SaveWithoutPhotoAsksForOne()
        Using oVideo As FrmVideo = ShowVideo(), oAns As New DialogAnswerer
            oVideo.btnSave.PerformClick()
            Assert.Equal({" Please Select Image"}, oAns.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub ClearEmptiesPhotoAndFolder()
        Using oVideo As FrmVideo = StartVideo()
            Directory.CreateDirectory(sTemp_Folder)
            File.WriteAllText(Path.Combine(sTemp_Folder, "old.Png"), "old")
            Assert.NotEmpty(Directory.GetFiles(sTemp_Folder))
            Assert.True(oVideo.pnlFooter.ClientRectangle.Contains(oVideo.btnClear.Bounds))
            oVideo.btnClear.PerformClick()
            Assert.Null(oVideo.PicPhoto.Image)
            Assert.Empty(Directory.GetFiles(sTemp_Folder))
        End Using
    End Sub

    ''' <summary>Browse fills the path from the folder dialog; a cancelled dialog empties it.</summary>
    <Fact>
    Public Sub BrowsedPhotoPathIsSaved()
        ' Mono's folder dialog finds a folder below one of its tree's first nodes, such as home.
        Dim sFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Using oVideo As FrmVideo = ShowVideo()
            oVideo.TabControl1.SelectedTab = oVideo.TabPage2
            Using oAns As New DialogAnswerer
                oAns.OnForm = Sub(oForm)
                                  Dim oTree As Control = Controls(oForm).First(Function(c) TypeOf c Is TreeView)
                                  oTree.GetType().GetProperty("SelectedPath").SetValue(oTree, sFolder)
                                  Controls(oForm).OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                              End Sub
                oVideo.btnCCTV_Browse.PerformClick()
            End Using
            Assert.Equal(sFolder, oVideo.txt_Path.Text)
            oVideo.chk_Use_Photo_Save_Path.Checked = True
            ' The settings are kept under the program's product name, which the next start reads.
            Using oAns As New DialogAnswerer
                oVideo.btnSave_Photo.PerformClick()
                Assert.True(oAns.Showed("Photo Setting Save"))
            End Using
            Assert.Equal(sFolder, GetSetting("CCTVUtility", "CCTVUtility", "CCTV_File_Path", ""))
            Assert.True(CBool(GetSetting("CCTVUtility", "CCTVUtility", "Use_Photo_Save_Path", 0)))
            Using oAns As New DialogAnswerer
                oVideo.btnCCTV_Browse.PerformClick()
            End Using
            Assert.Equal("", oVideo.txt_Path.Text)
        End Using
    End Sub

    Private Shared Function Controls(ByVal oParent As Control) As IEnumerable(Of Control)
        Return oParent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(Controls(c)))
    End Function

    <Fact>
    Public Sub ClearOldDeviceSettingWritesEmptySettings()
        sFrame_Rate = "15 fps" : sImage_Size = "320x240" : sVideo_Compressore = 2 : sCam_Deriver = 0 : sHardware_Index = 1
        Using oVideo As FrmVideo = ShowVideo()
            oVideo.TabControl1.SelectedTab = oVideo.TabPage2
            oVideo.btnClear_OLD_Device_Data.PerformClick()
        End Using
        Dim oSett As New UsrRegister.clsApplicationSetting
        Assert.Equal("", oSett.INIRead("", "WB_CCTV", "CCTV_Frame_Rate", "x"))
        Assert.Equal("", oSett.INIRead("", "WB_CCTV", "CCTV_Image_Size", "x"))
        Assert.Equal("-1", oSett.INIRead("", "WB_CCTV", "CCTV_Video_Compressore", "x"))
        Assert.Equal("-1", oSett.INIRead("", "WB_CCTV", "CCTV_Cam_Deriver", "x"))
        Assert.Equal("0", oSett.INIRead("", "WB_CCTV", "CCTV_Hardware_Index", "x"))
    End Sub

    <Fact>
    Public Sub DeviceDialogChoicesAreWrittenAndAppliedByTheNextStart()
        Dim oAns As DialogAnswerer = ChooseDevice("320x240", "15 fps", -1)
        Assert.True(oAns.Showed("Stand-in Camera: "))
        Dim oSett As New UsrRegister.clsApplicationSetting
        Assert.Equal("320x240", oSett.INIRead("", "WB_CCTV", "CCTV_Image_Size", ""))
        Assert.Equal("15 fps", oSett.INIRead("", "WB_CCTV", "CCTV_Frame_Rate", ""))
        Assert.Equal("0", oSett.INIRead("", "WB_CCTV", "CCTV_Hardware_Index", ""))
        Using oVideo As FrmVideo = StartAgain()
            Assert.Equal(New Size(320, 240), oVideo.PicPhoto.Image.Size)
            Assert.Equal(15.0, CaptureInformation.CaptureInfo.FrameRate)
            Assert.Same(Dispositivos.VideoCompressors.Last(), CaptureInformation.CaptureInfo.VideoCompressor)
        End Using
    End Sub

    ''' <summary>A press on the driver list where no entry is selected shows no page.</summary>
    <Fact>
    Public Sub DriverListPressWithoutSelectionShowsNothing()
        sHardware_Index = 0 : sCam_Deriver = -1 : sVideo_Compressore = -1
        Using oProp As New FrmCam_Proparty, oAns As New DialogAnswerer
            oProp.Show()
            GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oProp.lboxDriver, {New MouseEventArgs(MouseButtons.Left, 1, 5, 60, 0)})
            Assert.Equal(-1, oProp.lboxDriver.SelectedIndex)
            Assert.Empty(oAns.Seen)
        End Using
    End Sub

    ''' <summary>The property form's first choice, "Without Compressor", starts with none.</summary>
    <Fact>
    Public Sub WithoutCompressorStartsWithNone()
        ChooseDevice("640x480", "30 fps", 0)
        Using oVideo As FrmVideo = StartAgain()
            Assert.NotNull(oVideo.PicPhoto.Image)
            Assert.Null(CaptureInformation.CaptureInfo.VideoCompressor)
        End Using
    End Sub
End Class
