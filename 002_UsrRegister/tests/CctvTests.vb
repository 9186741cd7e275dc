Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports UsrRegister

''' <summary>
''' The DVR and IP camera jobs of ModCCTV and clsCCTV on the SDK stand-in (stubs/native). A TCP
''' listener on 127.0.0.1 stands for the device, and the INI settings point every camera at it.
''' </summary>
Public Class CctvTests
    Implements IDisposable

    ''' <summary>
    ''' Field initializers run for each test instance, so every test gets its own listening port.
    ''' Dispose stops it.
    ''' </summary>
    Private ReadOnly oDevice As TcpListener = OpenDevice()
    Private ReadOnly oSetting As New clsApplicationSetting
    ''' <summary>
    ''' There is one box per camera, passed in camera order to Preview_Video, Capture_Cam and
    ''' Capture_Cam_IP.
    ''' </summary>
    Private ReadOnly oPics() As PictureBox = {New PictureBox, New PictureBox, New PictureBox, New PictureBox}
    ''' <summary>
    ''' The tests read oStatus.Items("MSG"), so the constructor adds an item with that name.
    ''' </summary>
    Private ReadOnly oStatus As New StatusStrip

    Public Sub New()
        ' One port serves the DVR and all four IP cameras, so every login reaches this listener.
        Dim sPort As String = DevicePort(oDevice)
        Setting("DVR_IP", "127.0.0.1") : Setting("DVR_Port", sPort)
        Setting("DVR_User_Name", "admin") : Setting("DVR_Password", "12345")
        For i As Integer = 1 To 4
            Setting("IPCamera_IP" & i, "127.0.0.1") : Setting("IPCamera_Port" & i, sPort)
        Next
        ' The weighbridge program makes this folder; the library only writes into it.
        sCCTV_Folder_Path_Temp = CurDir() & "\CCTV Temp Image\"
        Directory.CreateDirectory(sCCTV_Folder_Path_Temp)
        ' These module variables keep their values between tests in the same process. Resetting
        ' them marks the SDK as not initialized and sets every login and preview handle to -1,
        ' which failed logins and previews also leave.
        m_bInitSDK = False
        m_lUserID = -1 : m_lUserID_2 = -1 : m_lUserID_3 = -1 : m_lUserID_4 = -1
        m_lRealHandle_1 = -1 : m_lRealHandle_2 = -1 : m_lRealHandle_3 = -1 : m_lRealHandle_4 = -1
        iCCTV_View_Count = 0
        iCCTV_Connectivity_Type = CCTV_Connectivity_Type.DVR
        bln_Compress_Image_File = False
        ' All four cameras start active; tests turn some off.
        Cameras(True, True, True, True)
        oStatus.Items.Add(New ToolStripStatusLabel With {.Name = "MSG"})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The SDK is released first, then the listener is stopped, then the cameras are switched
        ' off for the next test.
        CAM_DLL_Dispose()
        oDevice.Stop()
        Cameras(False, False, False, False)
    End Sub

    ''' <summary>Login_DVR reads the port with Short.Parse, so the device listens below 32768.</summary>
    Private Shared Function OpenDevice() As TcpListener
        ' Ports are tried in order from 23000. Start throws SocketException on a port in use, and
        ' the next one is tried; if all 1000 are taken, the method throws.
        For iPort As Integer = 23000 To 23999
            Try
                Dim oListener As New TcpListener(IPAddress.Loopback, iPort)
                oListener.Start()
                Return oListener
            Catch ex As SocketException
            End Try
        Next
        Throw New InvalidOperationException("No free port for the device.")
    End Function

    Private Shared Function DevicePort(ByVal oListener As TcpListener) As String
        Return CType(oListener.LocalEndpoint, IPEndPoint).Port.ToString()
    End Function

    ''' <summary>A port of this machine where no device listens.</summary>
    Private Shared Function ClosedPort() As String
        ' The port was free a moment ago, and stopping the listener leaves nothing listening on
        ' it.
        Dim oGone As TcpListener = OpenDevice()
        oGone.Stop()
        Return DevicePort(oGone)
    End Function

    Private Sub Setting(ByVal sKey As String, ByVal sValue As String)
        oSetting.INIWrite("", ModVariable.sSection_Name, sKey, sValue)
    End Sub

    Private Shared Sub Cameras(ByVal b1 As Boolean, ByVal b2 As Boolean, ByVal b3 As Boolean, ByVal b4 As Boolean)
        bln_Active_First_Camera = b1 : bln_Active_Second_Camera = b2
        bln_Active_Third_Camera = b3 : bln_Active_Four_Camera = b4
    End Sub

    Private Sub Preview()
        clsCCTV.Preview_Video(oPics(0), oPics(1), oPics(2), oPics(3), oStatus)
    End Sub

    Private Function Capture() As Boolean
        Return clsCCTV.Capture_Cam(oPics(0), oPics(1), oPics(2), oPics(3))
    End Function

    ''' <summary>The saved picture's format, read without keeping the file open.</summary>
    Private Shared Function SavedFormat(ByVal sName As String) As ImageFormat
        ' Image.FromFile keeps the file locked until the image is disposed. Reading the bytes
        ' first leaves the file free for the next capture to overwrite under the same name.
        Using oImage As Image = Image.FromStream(New MemoryStream(File.ReadAllBytes(sCCTV_Folder_Path_Temp & sName)))
            Return oImage.RawFormat
        End Using
    End Function

    ''' <summary>The colour of each picture box's picture; the stand-in paints each preview its own.</summary>
    Private Function Shown() As Color()
        ' Only pixel (0, 0) is sampled, and an empty box gives Color.Empty. Four distinct colours
        ' mean four different pictures; no Color.Empty means every box got one.
        Return oPics.Select(Function(p) If(p.Image Is Nothing, Color.Empty, CType(p.Image, Bitmap).GetPixel(0, 0))).ToArray()
    End Function

    <Fact>
    Public Sub LoginDvrConnects()
        Assert.Equal("MSG:- CCTV DVR Connected Successfully.", Login_DVR())
        Assert.True(bln_Login And bln_Login_Status)
        Assert.True(m_lUserID >= 0)
        ' For a DVR a single login serves all four cameras, so every user ID equals the first.
        Assert.Equal({m_lUserID, m_lUserID, m_lUserID}, {m_lUserID_2, m_lUserID_3, m_lUserID_4})
    End Sub

    <Fact>
    Public Sub LoginDvrReportsFailures()
        oDevice.Stop()
        ' Once the listener is stopped, the message ends with the description of SDK error 7.
        Assert.Equal("MSG:- CCTV DVR Login Error!" & vbCrLf & " Error Description - " & get_DVR_Error_Description(7), Login_DVR())
        Assert.False(bln_Login Or bln_Login_Status)
        Assert.Equal(-1, m_lUserID)

        ' An empty DVR_IP gives the blank-parameter message instead of the login error.
        Setting("DVR_IP", "")
        Assert.Equal("CCTV DVR Parameter Field Should Not Blank Allow.", Login_DVR())
    End Sub

    <Fact>
    Public Sub LoginDvrIpReportsEachCamera()
        ' Camera 1 points at a closed port and camera 4 is off, so the message covers cameras 1 to
        ' 3. Each IP camera logs in on its own: cameras 2 and 3 get different IDs, camera 1 stays
        ' at -1, and the login flags remain True.
        Setting("IPCamera_Port1", ClosedPort())
        Cameras(True, True, True, False)
        Assert.Equal("MSG :-  / IP Cam-1 Login Error,  / IP Cam-2 Connected.  / IP Cam-3 Connected. ", Login_DVR_IP())
        Assert.True(bln_Login And bln_Login_Status)
        Assert.Equal(-1, m_lUserID)
        Assert.True(m_lUserID_2 >= 0 And m_lUserID_3 >= 0 And m_lUserID_2 <> m_lUserID_3)
    End Sub

    <Fact>
    Public Sub PreviewVideoStartsEachCamera()
        Login_DVR()
        Preview()
        ' Each camera gets its own preview handle, and all four count as views.
        Dim iHandles() As Integer = {m_lRealHandle_1, m_lRealHandle_2, m_lRealHandle_3, m_lRealHandle_4}
        Assert.True(iHandles.All(Function(h) h >= 0))
        Assert.Equal(4, iHandles.Distinct().Count())
        Assert.Equal(4, iCCTV_View_Count)
        Assert.Equal("", oStatus.Items("MSG").Text)
    End Sub

    <Fact>
    Public Sub PreviewVideoReportsAFailedCamera()
        ' Camera 2's login fails, so its preview handle stays -1, and the view count includes only
        ' the three that started.
        Setting("IPCamera_Port2", ClosedPort())
        Login_DVR_IP()
        Preview()
        Assert.Equal(-1, m_lRealHandle_2)
        Assert.Equal(3, iCCTV_View_Count)
        Assert.StartsWith("MSG:- CCTV Camera-2 Preview Error." & vbCrLf & " Error Description - ", oStatus.Items("MSG").Text)
    End Sub

    <Fact>
    Public Sub CaptureCamOnDvrShowsAndSavesPictures()
        Login_DVR()
        Preview()
        ' With compression off, the files have .jpg names but hold BMP data. The pictures are
        ' 64x48.
        Assert.True(Capture())
        Assert.Equal(4, Shown().Distinct().Count())
        Assert.Equal(New Size(64, 48), oPics(3).Image.Size)
        For i As Integer = 1 To 4
            Assert.Equal(ImageFormat.Bmp, SavedFormat("tmp" & i & ".jpg"))
        Next

        ' With compression on, JPEG data is written under the same names. The boxes are cleared
        ' first, so a picture in every box comes from this capture.
        bln_Compress_Image_File = True
        Array.ForEach(oPics, Sub(p) p.Image = Nothing)
        Assert.True(Capture())
        Assert.DoesNotContain(Color.Empty, Shown())
        For i As Integer = 1 To 4
            Assert.Equal(ImageFormat.Jpeg, SavedFormat("tmp" & i & ".jpg"))
        Next
    End Sub

    <Fact>
    Public Sub CaptureCamOnIpCamerasShowsAndSavesPictures()
        iCCTV_Connectivity_Type = CCTV_Connectivity_Type.IP_Camera
        Login_DVR_IP()
        Preview()
        Assert.True(Capture())
        Assert.Equal(4, Shown().Distinct().Count())
        For i As Integer = 1 To 4
            Assert.Equal(ImageFormat.Bmp, SavedFormat("tmp" & i & ".jpg"))
        Next
    End Sub

    <Fact>
    Public Sub CaptureCamIpCapturesTheFirstCamera()
        iCCTV_Connectivity_Type = CCTV_Connectivity_Type.IP_Camera
        Login_DVR_IP()
        Preview()
        ' A stale t2.jpg is planted first. Capture_Cam_IP fills only box 1 and writes t1.jpg,
        ' t2.jpg is gone afterwards, and box 2 stays empty.
        File.WriteAllText(sCCTV_Folder_Path_Temp & "t2.jpg", "old")
        Assert.True(clsCCTV.Capture_Cam_IP(oPics(0), oPics(1), oPics(2), oPics(3)))
        Assert.NotNull(oPics(0).Image)
        Assert.Null(oPics(1).Image)
        Assert.Equal(ImageFormat.Bmp, SavedFormat("t1.jpg"))
        Assert.False(File.Exists(sCCTV_Folder_Path_Temp & "t2.jpg"))
    End Sub

    <Fact>
    Public Sub StopPreviewEndsTheCameraPreview()
        Login_DVR()
        Preview()
        ' Only camera 1's preview is stopped. The DVR capture then leaves box 1 empty while box 2
        ' still gets a picture.
        clsCCTV.Stop_Preview(oPics(0), m_lRealHandle_1)
        Assert.True(Capture())
        Assert.Null(oPics(0).Image)
        Assert.NotNull(oPics(1).Image)

        ' IP cameras' pictures come through the player, which has none for a stopped preview.
        iCCTV_Connectivity_Type = CCTV_Connectivity_Type.IP_Camera
        Login_DVR_IP()
        Preview()
        ' The boxes are cleared, so the empty boxes checked below come from the IP round and not
        ' the DVR round.
        Array.ForEach(oPics, Sub(p) p.Image = Nothing)
        clsCCTV.Stop_Preview(oPics(0), m_lRealHandle_1)
        Assert.True(clsCCTV.Capture_Cam_IP(oPics(0), oPics(1), oPics(2), oPics(3)))
        Assert.Null(oPics(0).Image)
        Assert.False(File.Exists(sCCTV_Folder_Path_Temp & "t1.jpg"))
        ' The IP-camera capture still returns True and writes tmp2.jpg, while box 1 stays empty.
        Assert.True(Capture())
        Assert.Null(oPics(0).Image)
        Assert.Equal(ImageFormat.Bmp, SavedFormat("tmp2.jpg"))
    End Sub

    <Fact>
    Public Sub CamDllDisposeReleasesTheSdk()
        iCCTV_Connectivity_Type = CCTV_Connectivity_Type.IP_Camera
        Login_DVR_IP()
        Preview()
        CAM_DLL_Dispose()
        ' The player has no picture of a released preview: no IP camera capture writes a file.
        Assert.True(Capture() And clsCCTV.Capture_Cam_IP(oPics(0), oPics(1), oPics(2), oPics(3)))
        Assert.Empty(Directory.GetFiles(sCCTV_Folder_Path_Temp, "t*.jpg"))
        Assert.True(oPics.All(Function(p) p.Image Is Nothing))

        ' Clearing the status first means the text checked comes from this Preview alone. It
        ' reports camera 4 with error 3, whose description the next test pins.
        oStatus.Items("MSG").Text = ""
        Preview()
        Assert.Equal("MSG:- CCTV Camera-4 Preview Error." & vbCrLf & " Error Description - " & get_DVR_Error_Description(3), oStatus.Items("MSG").Text)
    End Sub

    <Fact>
    Public Sub DvrErrorDescriptionNamesTheSdkError()
        Assert.Equal("SDK is not initialized.", get_DVR_Error_Description(3))
        ' Code 2 has no description and gives an empty string.
        Assert.Equal("", get_DVR_Error_Description(2))
    End Sub

    ''' <summary>The caller's player object, with the DirectShow members that Play_Information_DLL calls.</summary>
    Public Class TestPlayer
        Public DirectShow_Is_Playing As Boolean
        ''' <summary>
        ''' Calls records every call in order, so a test can compare the exact sequence.
        ''' </summary>
        Public ReadOnly Calls As New List(Of String)
        Public Sub DirectShow_Stop()
            Calls.Add("Stop")
        End Sub
        Public Sub DirectShow_Load_Media(ByVal sFile As String)
            Calls.Add("Load " & sFile)
        End Sub
        Public Sub DirectShow_Play()
            Calls.Add("Play")
        End Sub
        Public Sub DirectShow_Play_String_With_Movie(ByVal sMovie As String, ByVal sSpeech As String)
            Calls.Add("Say " & sMovie & " " & sSpeech)
        End Sub
    End Class

    <Fact>
    Public Sub PlayInformationDllPlaysTheFile()
        Dim sSong As String = Path.Combine(CurDir(), "Instruction.mp3")
        ' An empty file is enough, because TestPlayer only records the load and never reads the
        ' file.
        File.WriteAllText(sSong, "")
        Dim oPlayer As New TestPlayer
        bln_Active_Instruction_Sound = True
        Try
            Assert.True(clsCCTV.Play_Information_DLL(oPlayer, sSong))
            Assert.Equal({"Stop", "Load " & sSong, "Play"}, oPlayer.Calls)
        Finally
            bln_Active_Instruction_Sound = False
        End Try
    End Sub

    <Fact>
    Public Sub PlayInformationDllFollowsTheSoundSettingAndPlayer()
        Dim oPlayer As New TestPlayer
        bln_Active_Instruction_Sound = True
        Try
            ' For a file that does not exist, only Stop is called, and the result is still True.
            Assert.True(clsCCTV.Play_Information_DLL(oPlayer, "Missing.mp3"))
            Assert.Equal({"Stop"}, oPlayer.Calls)
            oPlayer.Calls.Clear()
            ' With the fourth argument set to 1, the movie and speech go through
            ' DirectShow_Play_String_With_Movie alone, with no Stop first.
            Assert.True(clsCCTV.Play_Information_DLL(oPlayer, "Movie.avi", "Gross weight", 1))
            Assert.Equal({"Say Movie.avi Gross weight"}, oPlayer.Calls)
            oPlayer.Calls.Clear()

            oPlayer.DirectShow_Is_Playing = True
            ' When the player is already playing, or the sound setting is off, the result is False
            ' and the player gets no call.
            Assert.False(clsCCTV.Play_Information_DLL(oPlayer, "Movie.avi", "Gross weight", 1))
            oPlayer.DirectShow_Is_Playing = False
            bln_Active_Instruction_Sound = False
            Assert.False(clsCCTV.Play_Information_DLL(oPlayer, "Movie.avi", "Gross weight", 1))
            Assert.Empty(oPlayer.Calls)
        Finally
            ' The setting is shared, so it is reset here and later tests start with sound off.
            bln_Active_Instruction_Sound = False
        End Try
    End Sub
End Class
