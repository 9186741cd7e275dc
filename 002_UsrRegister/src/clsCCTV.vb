' Wraps the native camera SDK (HCNetSDK.dll, plus PlayCtrl.dll for JPEG grabs) through P/Invoke so
' a form can show live video from up to four cameras in PictureBoxes and save still images into
' the folder held in sCCTV_Folder_Path_Temp. Preview_Video starts one real-play session per active
' camera and stores each handle in the shared m_lRealHandle_1..4 fields. Capture_Cam and
' Capture_Cam_IP later read those handles, so a preview has to be running before a capture can
' produce a file. Stop_Preview ends a session by its handle. Module-level flags such as
' bln_Active_First_Camera and iCCTV_Connectivity_Type decide which slots and which capture path
' run, and Play_Information_DLL separately drives a late-bound sound player.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Strings
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging

Public Class clsCCTV
    Public Const NAME_LEN As Integer = 32
    Public Const PASSWD_LEN As Integer = 16
    ''' <summary>
    ''' Session setup calls into the SDK. None of them is called in this class. After a failed SDK
    ''' call, the code here reads the reason from NET_DVR_GetLastError.
    ''' </summary>
    <DllImport("HCNetSDK.dll", CharSet:=CharSet.Ansi)> _
    Public Shared Function NET_DVR_Init() As Boolean
    End Function

    <DllImport("HCNetSDK.dll", CharSet:=CharSet.Ansi)> _
    Public Shared Function NET_DVR_Cleanup() As Boolean
    End Function

    <DllImport("HCNetSDK.dll", CharSet:=CharSet.Ansi)> _
    Public Shared Function NET_DVR_SetConnectTime(ByVal iWtTime As UInt32, ByVal iTryTime As UInt32) As Boolean
    End Function

    <DllImport("HCNetSDK.dll", CharSet:=CharSet.Ansi)> _
    Public Shared Function NET_DVR_SetReconnect(ByVal iInterval As UInt32, ByVal bEnbRecon As Boolean) As Boolean
    End Function

    '注册
    <DllImport("HCNetSDK.dll", CharSet:=CharSet.Ansi)> _
    Public Shared Function NET_DVR_Login_V30(ByVal sDVRIP As String, ByVal wDVRPort As Integer, ByVal sUserName As String, ByVal sPassword As String, ByRef lpDeviceInfo As NET_DVR_DEVICEINFO_V30) As Integer
    End Function

    '获取错误码
    <DllImport("HCNetSDK.dll", CharSet:=CharSet.Ansi)> _
    Public Shared Function NET_DVR_GetLastError() As Integer
    End Function

    '预览
    <DllImport("HCNetSDK.dll", CharSet:=CharSet.Ansi)> _
    Public Shared Function NET_DVR_RealPlay_V30(ByVal lUserID As Integer, ByRef lpClientInfo As NET_DVR_CLIENTINFO, ByVal CallbackAddr As RealDataCallBack, ByVal pUser As IntPtr, ByVal bBlocked As Integer) As Integer
    End Function

    ''' <summary>
    ''' Both logout entry points take the user ID returned by NET_DVR_Login_V30.
    ''' </summary>
    <DllImport("HCNetSDK.dll", CharSet:=CharSet.Ansi)> _
    Public Shared Function NET_DVR_Logout_V30(ByVal lUserID As Integer) As Boolean
    End Function

    <DllImport("HCNetSDK.dll", CharSet:=CharSet.Ansi)> _
    Public Shared Function NET_DVR_Logout(ByVal lUserID As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Ends a real-play session by its handle. Stop_Preview calls it.
    ''' </summary>
    <DllImport("HCNetSDK.dll", CharSet:=CharSet.Ansi)> _
    Public Shared Function NET_DVR_StopRealPlay(ByVal lRealHandle As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Makes the SDK write the current frame of a real-play session to the given file path. The DVR
    ''' branch of Capture_Cam uses it through Capture_Picture.
    ''' </summary>
    <DllImport("HCNetSDK.dll", CharSet:=CharSet.Ansi)> _
    Public Shared Function NET_DVR_CapturePicture(ByVal lRealHandle As Integer, ByVal sPicFileName As String) As Boolean
    End Function

    ''' <summary>
    ''' nPort is the player port of a preview, which NET_DVR_GetRealPlayerIndex gives for its
    ''' realplay handle.
    ''' </summary>
    <DllImport("PlayCtrl.dll", CharSet:=CharSet.Ansi)> _
    Public Shared Function PlayM4_GetJPEG(ByVal nPort As Integer, ByVal pJpeg As IntPtr, ByVal nBufSize As UInt32, ByRef pJpegSize As UInt32) As Boolean
    End Function

    ''' <summary>
    ''' Converts a real-play handle into the PlayCtrl port number that PlayM4_GetJPEG expects. This
    ''' is how the IP-camera capture path reaches the decoded frame.
    ''' </summary>
    <DllImport("HCNetSDK.dll", CharSet:=CharSet.Ansi)> _
    Public Shared Function NET_DVR_GetRealPlayerIndex(ByVal lRealHandle As Integer) As Integer
    End Function

    <DllImport("HCNetSDK.dll", CharSet:=CharSet.Ansi)> _
    Public Shared Function NET_DVR_RebootDVR(ByVal lUserID As Integer) As Boolean
    End Function

    <DllImport("HCNetSDK.dll", CharSet:=CharSet.Ansi)> _
    Public Shared Function NET_DVR_SetCapturePictureMode(ByVal dwCaptureMode As Integer) As Boolean
    End Function

    ''' <summary>
    ''' lpJpegPara is passed ByRef, so the native side reads the two 16-bit fields of
    ''' LPNET_DVR_JPEGPARA in place.
    ''' </summary>
    <DllImport("HCNetSDK.dll", CharSet:=CharSet.Ansi)> _
    Public Shared Function NET_DVR_CaptureJPEGPicture(ByVal lUserID As Integer, ByVal lChannel As Integer, ByRef lpJpegPara As LPNET_DVR_JPEGPARA, ByVal sFile_Path As String) As Boolean
    End Function

    ''' <summary>
    ''' Sequential layout makes the managed fields follow the native struct byte for byte: 48 serial
    ''' bytes, twelve one-byte counters and flags, then 24 reserved bytes. Adding, removing or
    ''' reordering fields would shift every value that NET_DVR_Login_V30 writes back.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
    Public Structure NET_DVR_DEVICEINFO_V30
        ''' <summary>
        ''' ByValArray with SizeConst 48 marshals the serial number inline as exactly 48 bytes
        ''' rather than as a pointer.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, ArraySubType:=UnmanagedType.I1, SizeConst:=48)> _
        Public sSerialNumber() As Byte
        <MarshalAs(UnmanagedType.U1)> _
        Public byAlarmInPortNum As Byte          ' '/* number of sensor input */
        <MarshalAs(UnmanagedType.U1)> _
        Public byAlarmOutPortNum As Byte            ' '/* number of alarm output */
        <MarshalAs(UnmanagedType.U1)> _
        Public byDiskNum As Byte             ' '/* number of hard disk */
        <MarshalAs(UnmanagedType.U1)> _
        Public byDVRType As Byte             ' '/* DVR type, refer to DVR_TYPE */
        <MarshalAs(UnmanagedType.U1)> _
        Public byChanNum As Byte             ' '/* number of analog channel */
        <MarshalAs(UnmanagedType.U1)> _
        Public byStartChan As Byte                '/* the start number of analog channel */
        <MarshalAs(UnmanagedType.U1)> _
        Public byAudioChanNum As Byte         '/* number of audio number */
        <MarshalAs(UnmanagedType.U1)> _
        Public byIPChanNum As Byte            '/* mx number of IP channel */
        <MarshalAs(UnmanagedType.U1)> _
        Public byZeroChanNum As Byte           '/* number of zero channel */
        <MarshalAs(UnmanagedType.U1)> _
        Public byMainProto As Byte                 '/* main stream transport type, 0-private, 1-rtsp, 2- private multicast, 3 -rtsp multicast*/
        <MarshalAs(UnmanagedType.U1)> _
        Public bySubProto As Byte                  '/* sub stream transport type, 0-private, 1-rtsp, 2- private multicast, 3 -rtsp multicast*/
        <MarshalAs(UnmanagedType.U1)> _
        Public bySupport As Byte                 '/* capability, the result of ’or‘ computation, 0 - no capability, 1 - support dual-zone, 2 - support electrical adjustment of zoom, 4 -support multicast, 8 - support zone, 16 - support RAID*/
        ''' <summary>
        ''' The 24 reserved bytes pad the struct to the size the native side writes. They must stay
        ''' even though nothing reads them.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, ArraySubType:=UnmanagedType.I1, SizeConst:=24)> _
        Public byRes1() As Byte             '// reserved
    End Structure

    ''' <summary>
    ''' Passed ByRef to NET_DVR_RealPlay_V30. Preview_Video sets hPlayWnd to a PictureBox handle, so
    ''' the SDK paints decoded video straight into that control.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
    Public Structure NET_DVR_CLIENTINFO
        Public lChannel As Integer                    ' ‘channel No.
        Public lLinkMode As Integer                   ' Main stream（0）, sub-stream（1-31），'protocol（high 8 bits）,  transport mode（low 31bits）,
        Public hPlayWnd As IntPtr                   ' Handle of play window, as null means only get stream without playing
        ''' <summary>
        ''' With CharSet.Ansi this is marshalled as a pointer to an ANSI string. Preview_Video
        ''' always sets it to an empty string.
        ''' </summary>
        Public sMultiCastIP As String                ' multicast IP address
    End Structure

    ''' <summary>
    ''' Signature of the native stream callback. pBuffer is declared ByRef As Byte, so managed code
    ''' sees the data only through its first byte. RealDataCallBack_New ignores it in any case.
    ''' </summary>
    Public Delegate Sub RealDataCallBack(ByVal lRealHandle As Integer, ByVal dwDataType As UInt32, ByRef pBuffer As Byte, ByVal dwBufSize As UInt32, ByVal pUser As IntPtr)

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
    Public Structure NET_DVR_IPADDR
        ''' <summary>
        ''' sIpV4 is stored inline as a fixed 16-character ANSI field, which has room for a dotted
        ''' IPv4 address plus its terminator.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> _
        Public sIpV4 As String
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=128)> _
        Public byRes As Byte
    End Structure
    ''' <summary>
    ''' Two 16-bit values passed to NET_DVR_CaptureJPEGPicture as picture-size and quality codes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
    Public Structure LPNET_DVR_JPEGPARA
        Public wPicSize As UShort
        Public wPicQuality As UShort
    End Structure

    ''' <summary>
    ''' Returns the result of NET_DVR_StopRealPlay. A negative handle, meaning the preview never
    ''' started, exits at once with the default False. Refresh makes the control repaint the area
    ''' the SDK was drawing into. Exceptions are swallowed: if iPic is Nothing, the stop has already
    ''' run and its result is kept.
    ''' </summary>
    Public Shared Function Stop_Preview(ByVal iPic As PictureBox, ByVal im_lRealHandle As Integer) As Boolean
        Try
            If im_lRealHandle < 0 Then Exit Function

            Stop_Preview = NET_DVR_StopRealPlay(im_lRealHandle)

            iPic.Refresh()
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Returns the SDK's success flag for writing the frame to iPic_Path. An exception returns
    ''' False and shows a message box unless bln_Active_Suppress_All_Massage is set.
    ''' </summary>
    Public Shared Function Capture_Picture(ByVal iPic1_No As Short, ByVal im_lRealHandle As Integer, ByVal iPic_Path As String) As Boolean
        Capture_Picture = False
        Try
            Capture_Picture = NET_DVR_CapturePicture(im_lRealHandle, iPic_Path)

        Catch ex As Exception
            If bln_Active_Suppress_All_Massage = False Then MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Grabs one still per active camera, shows it in the matching PictureBox and leaves a tmpN.jpg
    ''' file per slot. The DVR type has the SDK write tN.jpg, then reloads and re-saves it as
    ''' tmpN.jpg. The IP_Camera type pulls the JPEG from player memory and writes tmpN.jpg directly.
    ''' True means no exception was raised, not that any image was saved.
    ''' </summary>
    Public Shared Function Capture_Cam(ByVal Pic_Img1 As PictureBox, ByVal Pic_Img2 As PictureBox, ByVal Pic_Img3 As PictureBox, ByVal Pic_Img4 As PictureBox) As Boolean
        Capture_Cam = False
        Dim bCaptured_1, bCaptured_2, bCaptured_3, bCaptured_4 As Boolean
        Try
            ' All eight files are deleted first, so a stale image from an earlier run can never
            ' pass the File.Exists checks below when a new capture fails.
            If System.IO.File.Exists(sCCTV_Folder_Path_Temp & "t1.jpg") Then System.IO.File.Delete(sCCTV_Folder_Path_Temp & "t1.jpg")
            If System.IO.File.Exists(sCCTV_Folder_Path_Temp & "tmp1.jpg") Then System.IO.File.Delete(sCCTV_Folder_Path_Temp & "tmp1.jpg")

            If System.IO.File.Exists(sCCTV_Folder_Path_Temp & "t2.jpg") Then System.IO.File.Delete(sCCTV_Folder_Path_Temp & "t2.jpg")
            If System.IO.File.Exists(sCCTV_Folder_Path_Temp & "tmp2.jpg") Then System.IO.File.Delete(sCCTV_Folder_Path_Temp & "tmp2.jpg")

            If System.IO.File.Exists(sCCTV_Folder_Path_Temp & "t3.jpg") Then System.IO.File.Delete(sCCTV_Folder_Path_Temp & "t3.jpg")
            If System.IO.File.Exists(sCCTV_Folder_Path_Temp & "tmp3.jpg") Then System.IO.File.Delete(sCCTV_Folder_Path_Temp & "tmp3.jpg")

            If System.IO.File.Exists(sCCTV_Folder_Path_Temp & "t4.jpg") Then System.IO.File.Delete(sCCTV_Folder_Path_Temp & "t4.jpg")
            If System.IO.File.Exists(sCCTV_Folder_Path_Temp & "tmp4.jpg") Then System.IO.File.Delete(sCCTV_Folder_Path_Temp & "tmp4.jpg")

            ' When the type matches neither branch, only the deletions happen and the function
            ' still returns True.
            If iCCTV_Connectivity_Type = CCTV_Connectivity_Type.DVR Then
                If bln_Active_First_Camera Then bCaptured_1 = Capture_Picture(1, m_lRealHandle_1, sCCTV_Folder_Path_Temp & "t1.jpg")
                If bln_Active_Second_Camera Then bCaptured_2 = Capture_Picture(2, m_lRealHandle_2, sCCTV_Folder_Path_Temp & "t2.jpg")
                If bln_Active_Third_Camera Then bCaptured_3 = Capture_Picture(3, m_lRealHandle_3, sCCTV_Folder_Path_Temp & "t3.jpg")
                If bln_Active_Four_Camera Then bCaptured_4 = Capture_Picture(4, m_lRealHandle_4, sCCTV_Folder_Path_Temp & "t4.jpg")
                Dim ir As Integer
                ' Pumps the message queue 100,001 times before the files are checked, giving the
                ' SDK time to finish writing them. The length of this wait depends on machine
                ' speed, not on a clock.
                For ir = 0 To 100000
                    Application.DoEvents()
                Next
                ' A slot whose file was not written is skipped without any message. And evaluates
                ' both operands, unlike AndAlso.
                If bln_Active_First_Camera = True And System.IO.File.Exists(sCCTV_Folder_Path_Temp & "t1.jpg") Then
                    Dim fs As FileStream
                    ' The displayed image is decoded from an in-memory copy of the file's bytes,
                    ' so the PictureBox holds no lock on t1.jpg. The FileStream opened here feeds
                    ' only the Bitmap that is re-saved below.
                    fs = New FileStream(sCCTV_Folder_Path_Temp & "t1.jpg", FileMode.Open, FileAccess.Read)

                    '显示图片
                    Pic_Img1.Image = Image.FromStream(New MemoryStream(File.ReadAllBytes(sCCTV_Folder_Path_Temp & "t1.jpg")))
                    Dim bmp As Bitmap
                    bmp = New Bitmap(fs)

                    ' Either re-encodes as JPEG at quality 50 through Compress_Image_File, or
                    ' saves with GDI+'s default encoder for the bitmap's format. Both write into
                    ' the temp folder.
                    If bln_Compress_Image_File Then
                        Compress_Image_File(bmp, "tmp1.jpg")
                    Else
                        bmp.Save(sCCTV_Folder_Path_Temp & "tmp1.jpg")
                    End If
                    ' The Bitmap is disposed before its source stream is closed, because a GDI+
                    ' Bitmap built from a stream needs that stream for its whole lifetime.
                    bmp.Dispose()
                    fs.Close()
                End If
                ' Camera 2 repeats the camera-1 steps with t2.jpg, tmp2.jpg and Pic_Img2.
                If bln_Active_Second_Camera = True And System.IO.File.Exists(sCCTV_Folder_Path_Temp & "t2.jpg") Then
                    Dim fs As FileStream
                    fs = New FileStream(sCCTV_Folder_Path_Temp & "t2.jpg", FileMode.Open, FileAccess.Read)

                    '显示图片
                    Pic_Img2.Image = Image.FromStream(New MemoryStream(File.ReadAllBytes(sCCTV_Folder_Path_Temp & "t2.jpg")))
                    Dim bmp As Bitmap
                    bmp = New Bitmap(fs)

                    If bln_Compress_Image_File Then
                        Compress_Image_File(bmp, "tmp2.jpg")
                    Else
                        bmp.Save(sCCTV_Folder_Path_Temp & "tmp2.jpg")
                    End If
                    bmp.Dispose()
                    fs.Close()
                End If

                ' Camera 3 repeats the same steps with t3.jpg, tmp3.jpg and Pic_Img3.
                If bln_Active_Third_Camera = True And System.IO.File.Exists(sCCTV_Folder_Path_Temp & "t3.jpg") Then
                    Dim fs As FileStream
                    fs = New FileStream(sCCTV_Folder_Path_Temp & "t3.jpg", FileMode.Open, FileAccess.Read)

                    '显示图片
                    Pic_Img3.Image = Image.FromStream(New MemoryStream(File.ReadAllBytes(sCCTV_Folder_Path_Temp & "t3.jpg")))
                    Dim bmp As Bitmap
                    bmp = New Bitmap(fs)

                    If bln_Compress_Image_File Then
                        Compress_Image_File(bmp, "tmp3.jpg")
                    Else
                        bmp.Save(sCCTV_Folder_Path_Temp & "tmp3.jpg")
                    End If
                    bmp.Dispose()
                    fs.Close()
                End If

                ' Camera 4 repeats the same steps with t4.jpg, tmp4.jpg and Pic_Img4.
                If bln_Active_Four_Camera = True And System.IO.File.Exists(sCCTV_Folder_Path_Temp & "t4.jpg") Then
                    Dim fs As FileStream
                    fs = New FileStream(sCCTV_Folder_Path_Temp & "t4.jpg", FileMode.Open, FileAccess.Read)

                    '显示图片
                    Pic_Img4.Image = Image.FromStream(New MemoryStream(File.ReadAllBytes(sCCTV_Folder_Path_Temp & "t4.jpg")))
                    Dim bmp As Bitmap
                    bmp = New Bitmap(fs)

                    If bln_Compress_Image_File Then
                        Compress_Image_File(bmp, "tmp4.jpg")
                    Else
                        bmp.Save(sCCTV_Folder_Path_Temp & "tmp4.jpg")
                    End If
                    bmp.Dispose()
                    fs.Close()
                End If
                '模拟捕获图象
            ElseIf iCCTV_Connectivity_Type = CCTV_Connectivity_Type.IP_Camera Then
                ' allocCount is the size of the unmanaged buffer handed to PlayM4_GetJPEG:
                ' 2,097,152 bytes, or 2 MiB. picSize receives the actual JPEG length through the
                ' ByRef argument.
                Dim bRel As Boolean = True
                Dim picPtr As IntPtr = Nothing
                Dim allocCount As UInt32 = 2097152
                Dim picSize As UInt32 = 0
                '用于接收缓存区数据

                '第一路

                If bln_Active_First_Camera Then
                    ' A fresh buffer is allocated for each slot and freed in both the success and
                    ' the failure branch below.
                    picPtr = Marshal.AllocHGlobal(CInt(allocCount))
                    picSize = 0

                    ' If m_lRealHandle_1 is not a live preview, the player index lookup yields no
                    ' valid port and the grab returns False, which leads only to the buffer being
                    ' freed.
                    If PlayM4_GetJPEG(NET_DVR_GetRealPlayerIndex(m_lRealHandle_1), picPtr, allocCount, picSize) Then
                        Dim fs As FileStream
                        Dim pBuff() As Byte
                        ' A VB array bound is the upper index, so picSize 50,000 gives 50,001
                        ' elements, indices 0 to 50,000. Only the first picSize bytes are copied,
                        ' written and decoded.
                        pBuff = New [Byte](picSize) {}

                        ' The bytes must be copied out before FreeHGlobal, because picPtr no
                        ' longer refers to valid memory after it is freed.
                        Marshal.Copy(picPtr, pBuff, 0, CInt(picSize))
                        Marshal.FreeHGlobal(picPtr)
                        ' FileMode.Create overwrites tmp1.jpg if it somehow still exists after the
                        ' deletions at the top.
                        fs = New FileStream(sCCTV_Folder_Path_Temp & "tmp1.jpg", FileMode.Create)
                        fs.Write(pBuff, 0, CInt(picSize))
                        fs.Close()

                        ' The MemoryStream is limited to picSize bytes, so the array's extra
                        ' trailing element never reaches the decoder.
                        Pic_Img1.Image = Image.FromStream(New MemoryStream(pBuff, 0, CInt(picSize)))

                        fs = Nothing
                        pBuff = Nothing

                        picSize = 0
                    Else
                        Marshal.FreeHGlobal(picPtr)
                    End If
                End If


                '第二路

                If bln_Active_Second_Camera = True Then
                    ' Camera 2 follows the same grab, copy, free, write and show sequence using
                    ' m_lRealHandle_2 and tmp2.jpg.
                    picPtr = Marshal.AllocHGlobal(CInt(allocCount))
                    picSize = 0

                    If PlayM4_GetJPEG(NET_DVR_GetRealPlayerIndex(m_lRealHandle_2), picPtr, allocCount, picSize) Then
                        Dim fs As FileStream
                        Dim pBuff() As Byte
                        pBuff = New [Byte](picSize) {}

                        Marshal.Copy(picPtr, pBuff, 0, CInt(picSize))
                        Marshal.FreeHGlobal(picPtr)
                        fs = New FileStream(sCCTV_Folder_Path_Temp & "tmp2.jpg", FileMode.Create)
                        fs.Write(pBuff, 0, CInt(picSize))
                        fs.Close()

                        Pic_Img2.Image = Image.FromStream(New MemoryStream(pBuff, 0, CInt(picSize)))

                        fs = Nothing
                        pBuff = Nothing

                        picSize = 0
                    Else
                        Marshal.FreeHGlobal(picPtr)
                    End If
                End If
                '第三路

                If bln_Active_Third_Camera = True Then
                    ' Camera 3 follows the same sequence using m_lRealHandle_3 and tmp3.jpg.
                    picPtr = Marshal.AllocHGlobal(CInt(allocCount))
                    picSize = 0

                    If PlayM4_GetJPEG(NET_DVR_GetRealPlayerIndex(m_lRealHandle_3), picPtr, allocCount, picSize) Then
                        Dim fs As FileStream
                        Dim pBuff() As Byte
                        pBuff = New [Byte](picSize) {}

                        Marshal.Copy(picPtr, pBuff, 0, CInt(picSize))
                        Marshal.FreeHGlobal(picPtr)
                        fs = New FileStream(sCCTV_Folder_Path_Temp & "tmp3.jpg", FileMode.Create)
                        fs.Write(pBuff, 0, CInt(picSize))
                        fs.Close()

                        Pic_Img3.Image = Image.FromStream(New MemoryStream(pBuff, 0, CInt(picSize)))

                        fs = Nothing
                        pBuff = Nothing

                        picSize = 0

                    Else
                        Marshal.FreeHGlobal(picPtr)
                    End If

                End If

                '第四路

                If bln_Active_Four_Camera = True Then
                    ' Camera 4 follows the same sequence using m_lRealHandle_4 and tmp4.jpg.
                    picPtr = Marshal.AllocHGlobal(CInt(allocCount))
                    picSize = 0

                    If PlayM4_GetJPEG(NET_DVR_GetRealPlayerIndex(m_lRealHandle_4), picPtr, allocCount, picSize) Then
                        Dim fs As FileStream
                        Dim pBuff() As Byte
                        pBuff = New [Byte](picSize) {}

                        Marshal.Copy(picPtr, pBuff, 0, CInt(picSize))
                        Marshal.FreeHGlobal(picPtr)
                        fs = New FileStream(sCCTV_Folder_Path_Temp & "tmp4.jpg", FileMode.Create)
                        fs.Write(pBuff, 0, CInt(picSize))
                        fs.Close()

                        Pic_Img4.Image = Image.FromStream(New MemoryStream(pBuff, 0, CInt(picSize)))

                        fs = Nothing
                        pBuff = Nothing

                        picSize = 0

                    Else
                        Marshal.FreeHGlobal(picPtr)
                    End If

                End If
            End If

            Capture_Cam = True
        Catch ex As Exception
            If bln_Active_Suppress_All_Massage = True Then
                iMDI_Statusbar.Items("MSG").Text = "MSG:- " & ex.Message
            Else
                Call ErrorLogWrite(System.Reflection.MethodInfo.GetCurrentMethod.Name, "Capture_Cam", ex.Message, ex.Source, BtMsgType.BtError, True)
                MsgBox(ex.Message)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Grabs a JPEG from camera 1 only, through the PlayCtrl port of m_lRealHandle_1. It writes
    ''' t1.jpg rather than tmp1.jpg and shows the image in Pic_Img1. Pic_Img2 to Pic_Img4 are not
    ''' touched. Returns True whenever no exception occurs, even if the grab itself failed.
    ''' </summary>
    Public Shared Function Capture_Cam_IP(ByVal Pic_Img1 As PictureBox, ByVal Pic_Img2 As PictureBox, ByVal Pic_Img3 As PictureBox, ByVal Pic_Img4 As PictureBox) As Boolean
        Capture_Cam_IP = False
        Try

            ' All eight files are removed even though only t1.jpg is rewritten, so after this call
            ' no other slot has a capture file on disk.
            If System.IO.File.Exists(sCCTV_Folder_Path_Temp & "t1.jpg") Then System.IO.File.Delete(sCCTV_Folder_Path_Temp & "t1.jpg")
            If System.IO.File.Exists(sCCTV_Folder_Path_Temp & "tmp1.jpg") Then System.IO.File.Delete(sCCTV_Folder_Path_Temp & "tmp1.jpg")

            If System.IO.File.Exists(sCCTV_Folder_Path_Temp & "t2.jpg") Then System.IO.File.Delete(sCCTV_Folder_Path_Temp & "t2.jpg")
            If System.IO.File.Exists(sCCTV_Folder_Path_Temp & "tmp2.jpg") Then System.IO.File.Delete(sCCTV_Folder_Path_Temp & "tmp2.jpg")

            If System.IO.File.Exists(sCCTV_Folder_Path_Temp & "t3.jpg") Then System.IO.File.Delete(sCCTV_Folder_Path_Temp & "t3.jpg")
            If System.IO.File.Exists(sCCTV_Folder_Path_Temp & "tmp3.jpg") Then System.IO.File.Delete(sCCTV_Folder_Path_Temp & "tmp3.jpg")

            If System.IO.File.Exists(sCCTV_Folder_Path_Temp & "t4.jpg") Then System.IO.File.Delete(sCCTV_Folder_Path_Temp & "t4.jpg")
            If System.IO.File.Exists(sCCTV_Folder_Path_Temp & "tmp4.jpg") Then System.IO.File.Delete(sCCTV_Folder_Path_Temp & "tmp4.jpg")

            '模拟捕获图象

            Dim bRel As Boolean = True
            Dim picPtr As IntPtr = Nothing
            Dim allocCount As UInt32 = 2097152
            Dim picSize As UInt32 = 0
            '用于接收缓存区数据

            '第一路

            If bln_Active_First_Camera Then
                picPtr = Marshal.AllocHGlobal(CInt(allocCount))
                picSize = 0

                If PlayM4_GetJPEG(NET_DVR_GetRealPlayerIndex(m_lRealHandle_1), picPtr, allocCount, picSize) Then
                    Dim fs As FileStream
                    Dim pBuff() As Byte
                    pBuff = New [Byte](picSize) {}

                    Marshal.Copy(picPtr, pBuff, 0, CInt(picSize))
                    Marshal.FreeHGlobal(picPtr)
                    fs = New FileStream(sCCTV_Folder_Path_Temp & "t1.jpg", FileMode.Create)
                    fs.Write(pBuff, 0, CInt(picSize))
                    fs.Close()

                    Pic_Img1.Image = Image.FromStream(New MemoryStream(pBuff, 0, CInt(picSize)))

                    fs = Nothing
                    pBuff = Nothing

                    picSize = 0
                Else
                    Marshal.FreeHGlobal(picPtr)
                End If
            End If


            ' The same message-pumping wait as in Capture_Cam, but here it runs after the image is
            ' already written.
            Dim ir As Integer
            For ir = 0 To 100000
                Application.DoEvents()
            Next


            Capture_Cam_IP = True
        Catch ex As Exception
            ' With suppression on, the error goes to the MDI status bar's MSG item. Otherwise it
            ' is logged through ErrorLogWrite and also shown in a message box.
            If bln_Active_Suppress_All_Massage = True Then
                iMDI_Statusbar.Items("MSG").Text = "MSG:- " & ex.Message
            Else
                Call ErrorLogWrite(System.Reflection.MethodInfo.GetCurrentMethod.Name, "Capture_Cam_IP", ex.Message, ex.Source, BtMsgType.BtError, True)
                MsgBox(ex.Message)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Re-encodes bmp1 as JPEG with the GDI+ Quality parameter set to 50 on its 0 to 100 scale,
    ''' which usually makes the file smaller. The output path is the temp folder plus
    ''' sSave_As_FileName, so callers pass a bare file name.
    ''' </summary>
    Public Shared Sub Compress_Image_File(ByVal bmp1 As System.Drawing.Bitmap, ByVal sSave_As_FileName As String)
        ' Get an ImageCodecInfo object that represents the JPEG codec.
        Dim IcoJpgEncoder As System.Drawing.Imaging.ImageCodecInfo = GetEncoder(System.Drawing.Imaging.ImageFormat.Jpeg)

        ' Create an Encoder object based on the GUID 
        ' for the Quality parameter category.
        Dim IcoEncoder As System.Drawing.Imaging.Encoder = System.Drawing.Imaging.Encoder.Quality

        ' Create an EncoderParameters object. 
        ' An EncoderParameters object has an array of EncoderParameter
        ' objects. In this case, there is only 
        ' one EncoderParameter object in the array.
        Dim iEncoderParmtrs As New System.Drawing.Imaging.EncoderParameters(1)

        ' The & suffix makes 50 a Long literal, which selects the EncoderParameter(Encoder, Long)
        ' overload that the Quality category expects.
        Dim iEncoderParmtr As New System.Drawing.Imaging.EncoderParameter(IcoEncoder, 50&)
        iEncoderParmtrs.Param(0) = iEncoderParmtr

        bmp1.Save(sCCTV_Folder_Path_Temp & sSave_As_FileName, IcoJpgEncoder, iEncoderParmtrs)

    End Sub

    ''' <summary>
    ''' Scans the installed codec list and returns the first one whose FormatID equals format.Guid.
    ''' Returns Nothing when none matches.
    ''' </summary>
    Public Shared Function GetEncoder(ByVal format As System.Drawing.Imaging.ImageFormat) As System.Drawing.Imaging.ImageCodecInfo
        Dim iEncoder As ImageCodecInfo
        Dim iDecoders() As ImageCodecInfo
        iDecoders = ImageCodecInfo.GetImageDecoders
        For Each iEncoder In iDecoders
            If iEncoder.FormatID = format.Guid Then
                Return iEncoder
            End If
        Next
        Return Nothing

    End Function

    ''' <summary>
    ''' For each active slot, fills a client-info struct aimed at that PictureBox's window handle
    ''' and starts real play with the slot's login ID. Camera 1 uses m_lUserID and cameras 2 to 4
    ''' use m_lUserID_2 to m_lUserID_4. The handle is stored in m_lRealHandle_N. A result of -1 puts
    ''' the SDK error description into the status strip; otherwise iCCTV_View_Count goes up by one
    ''' per started preview.
    ''' </summary>
    Public Shared Sub Preview_Video(ByVal Pic_Prev1 As PictureBox, ByVal Pic_Prev2 As PictureBox, ByVal Pic_Prev3 As PictureBox, ByVal Pic_Prev4 As PictureBox, ByVal st As StatusStrip)
        Try
            If bln_Active_First_Camera Then
                Dim NET_DVR_ClientInfo1 = New clsCCTV.NET_DVR_CLIENTINFO()
                NET_DVR_ClientInfo1.hPlayWnd = Pic_Prev1.Handle
                NET_DVR_ClientInfo1.lChannel = iChanel_No_1
                ' Link mode 0 asks for the main stream, as described on NET_DVR_CLIENTINFO.
                NET_DVR_ClientInfo1.lLinkMode = 0
                NET_DVR_ClientInfo1.sMultiCastIP = ""
                ' The callback delegate is held through a GCHandle so the garbage collector cannot
                ' reclaim it after this method returns while native code may still call through
                ' its pointer.
                Dim objSafeHandle As New clsCCTV.RealDataCallBack(AddressOf RealDataCallBack_New)
                Dim gchandle As GCHandle = GCHandle.Alloc(objSafeHandle)
                m_lRealHandle_1 = NET_DVR_RealPlay_V30(m_lUserID, NET_DVR_ClientInfo1, objSafeHandle, IntPtr.Zero, 1)

                If m_lRealHandle_1 = -1 Then
                    ' The SDK error code is narrowed to Short before it is looked up, so a code
                    ' above 32,767 would raise an overflow, which the Catch below turns into a
                    ' status message.
                    st.Items("MSG").Text = "MSG:- CCTV Camera-1 Preview Error." & vbCrLf + " Error Description - " + get_DVR_Error_Description(CShort(NET_DVR_GetLastError()))
                Else
                    iCCTV_View_Count = iCCTV_View_Count + 1
                End If
            End If
            If bln_Active_Second_Camera Then
                Dim NET_DVR_ClientInfo2 = New clsCCTV.NET_DVR_CLIENTINFO()
                NET_DVR_ClientInfo2.hPlayWnd = Pic_Prev2.Handle
                NET_DVR_ClientInfo2.lChannel = iChanel_No_2
                NET_DVR_ClientInfo2.lLinkMode = 0
                NET_DVR_ClientInfo2.sMultiCastIP = ""
                Dim objSafeHandle2 As New clsCCTV.RealDataCallBack(AddressOf RealDataCallBack_New)
                Dim gchandle2 As GCHandle = GCHandle.Alloc(objSafeHandle2)
                m_lRealHandle_2 = NET_DVR_RealPlay_V30(m_lUserID_2, NET_DVR_ClientInfo2, objSafeHandle2, IntPtr.Zero, 1)

                If m_lRealHandle_2 = -1 Then
                    st.Items("MSG").Text = "MSG:- CCTV Camera-2 Preview Error." & vbCrLf + " Error Description - " + get_DVR_Error_Description(CShort(NET_DVR_GetLastError()))
                Else
                    iCCTV_View_Count = iCCTV_View_Count + 1
                End If
            End If
            If bln_Active_Third_Camera Then
                Dim NET_DVR_ClientInfo3 = New clsCCTV.NET_DVR_CLIENTINFO()
                NET_DVR_ClientInfo3.hPlayWnd = Pic_Prev3.Handle
                NET_DVR_ClientInfo3.lChannel = iChanel_No_3
                NET_DVR_ClientInfo3.lLinkMode = 0
                NET_DVR_ClientInfo3.sMultiCastIP = ""
                Dim objSafeHandle3 As New clsCCTV.RealDataCallBack(AddressOf RealDataCallBack_New)
                Dim gchandle3 As GCHandle = GCHandle.Alloc(objSafeHandle3)
                m_lRealHandle_3 = NET_DVR_RealPlay_V30(m_lUserID_3, NET_DVR_ClientInfo3, objSafeHandle3, IntPtr.Zero, 1)

                If m_lRealHandle_3 = -1 Then
                    st.Items("MSG").Text = "MSG:- CCTV Camera-3 Preview Error." & vbCrLf + " Error Description - " + get_DVR_Error_Description(CShort(NET_DVR_GetLastError()))
                Else
                    iCCTV_View_Count = iCCTV_View_Count + 1
                End If
            End If
            If bln_Active_Four_Camera Then
                Dim NET_DVR_ClientInfo4 = New clsCCTV.NET_DVR_CLIENTINFO()
                NET_DVR_ClientInfo4.hPlayWnd = Pic_Prev4.Handle
                NET_DVR_ClientInfo4.lChannel = iChanel_No_4
                NET_DVR_ClientInfo4.lLinkMode = 0
                NET_DVR_ClientInfo4.sMultiCastIP = ""
                Dim objSafeHandle4 As New clsCCTV.RealDataCallBack(AddressOf RealDataCallBack_New)
                Dim gchandle4 As GCHandle = GCHandle.Alloc(objSafeHandle4)
                m_lRealHandle_4 = NET_DVR_RealPlay_V30(m_lUserID_4, NET_DVR_ClientInfo4, objSafeHandle4, IntPtr.Zero, 1)

                If m_lRealHandle_4 = -1 Then
                    st.Items("MSG").Text = "MSG:- CCTV Camera-4 Preview Error." & vbCrLf + " Error Description - " + get_DVR_Error_Description(CShort(NET_DVR_GetLastError()))
                Else
                    iCCTV_View_Count = iCCTV_View_Count + 1
                End If
            End If
        Catch ex As Exception
            ' An exception ends the loop of slots, so cameras after the failing one are not
            ' started. The status text shows only the exception message.
            st.Items("MSG").Text = "MSG:- " & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Stream data from every preview session arrives here and is discarded. The video appears only
    ''' because the SDK itself draws into each hPlayWnd.
    ''' </summary>
    Public Shared Sub RealDataCallBack_New(ByVal lRealHandle As Integer, ByVal dwDataType As UInteger, ByRef pBuffer As Byte, ByVal dwBufSize As UInteger, ByVal pUser As IntPtr)

    End Sub

    ''' <summary>
    ''' Calls members on obj_Sound by late binding, which Option Strict Off allows. It returns False
    ''' when instruction sound is off, when there is no player object, or when the player is already
    ''' playing. Otherwise it returns True. With iType 0 and a missing sSong file, the player is
    ''' stopped, nothing new is loaded, and True is still returned.
    ''' </summary>
    Public Shared Function Play_Information_DLL(ByVal obj_Sound As Object, ByVal sSong As String, Optional ByVal sSpeech_String As String = "", Optional ByVal iType As Short = 0) As Boolean
        Try
            Play_Information_DLL = False

            If bln_Active_Instruction_Sound = False Then Exit Function

            If obj_Sound Is Nothing Then Exit Function
            ' A member the object does not have fails only at run time, and the Catch below
            ' handles it like any other error.
            If obj_Sound.DirectShow_Is_Playing = False Then
                If iType = 0 Then
                    ' Short pauses through clsConnection.Wait separate stop, load and play, so
                    ' each player command is issued only after the previous one has been given
                    ' time.
                    clsConnection.Wait(10)
                    obj_Sound.DirectShow_Stop()
                    clsConnection.Wait(10)
                    If System.IO.File.Exists(sSong) Then
                        obj_Sound.DirectShow_Load_Media(sSong)
                        clsConnection.Wait(10)
                        obj_Sound.DirectShow_Play()
                        clsConnection.Wait(10)
                    End If
                Else
                    ' Any non-zero iType passes both sSong and the speech text to the player's
                    ' combined play call instead of loading a file.
                    obj_Sound.DirectShow_Play_String_With_Movie(sSong, sSpeech_String)
                    clsConnection.Wait(10)
                End If
                Play_Information_DLL = True
            End If
        Catch ex As Exception
            If bln_Active_Suppress_All_Massage = False Then MsgBox(ex.Message)
        End Try
    End Function

End Class
