''' <summary>
''' Configures the DirectX.Capture camera held in CaptureInformation from module-level settings and
''' starts its preview. The frame rate, frame size, compressor and device indexes live in public
''' fields. Save_Setting_In_File writes those fields to the "WB_CCTV" INI section or reloads them
''' from it. PrepareCam applies the fields through ConfParamCam and then renders the preview, so
''' CaptureInformation.CaptureInfo must already hold a Capture object, and any settings to use must
''' be loaded before the call.
''' </summary>
Module ModCap
    ''' <summary>
    ''' The settings are applied before RenderPreview, so the preview opens with the new frame size,
    ''' rate and compressor.
    ''' </summary>
    Public Sub PrepareCam(ByVal PathVideo As String)
        '' prepare video capture' block codes
        '' Configure the camera device
        ConfParamCam()
        '' Open the frame viewer
        CaptureInformation.CaptureInfo.RenderPreview()
    End Sub

    Public Sub ConfParamCam()
        ' A running capture or preview is stopped before its properties are changed, and
        ' PrepareCam restarts the preview afterwards.
        CaptureInformation.CaptureInfo.Stop()
        ' sVideo_Compressore is the index in FrmCam_Proparty's list, whose item 0 is "Without
        ' Compressor": item n is compressor n - 1, and 0 or less means none.
        CaptureInformation.CaptureInfo.VideoCompressor = If(sVideo_Compressore > 0, Dispositivos.VideoCompressors(sVideo_Compressore - 1), Nothing)



        ' Expects "WIDTHxHEIGHT", e.g. "640x480" gives 640 by 480. Text without "x" leaves one
        ' element, so strSize(1) throws; non-numeric parts become 0.
        Dim strSize() As String = sImage_Size.Split("x")
        Dim Size_of_Frame As New System.Drawing.Size(Val(strSize(0)), Val(strSize(1)))
        CaptureInformation.CaptureInfo.FrameSize = Size_of_Frame


        ' Only the leading number is used: "30 fps" splits to "30" and gives 30. Val reads leading
        ' digits, so "25fps" gives 25, and text with no leading number gives 0.
        Dim strRate() As String = sFrame_Rate.Split(" ")
        Dim Rate_of_Frames As Double = Val(strRate(0))
        CaptureInformation.CaptureInfo.FrameRate = Rate_of_Frames


    End Sub
    Public Structure Active
        Public CaptureInfo As DirectX.Capture.Capture
        Public Camera As DirectX.Capture.Filter
        Public ConfWindow As FrmCam_Proparty
        Public Counter As Integer
        Public CounterFrames As Integer
        Public PathVideo As String
    End Structure

    ''' <summary>
    ''' Shared capture state. Nothing in this module assigns CaptureInfo, so it must be set
    ''' elsewhere before ConfParamCam runs.
    ''' </summary>
    Public CaptureInformation As Active
    ''' <summary>
    ''' The video compressors are indexed by sVideo_Compressore - 1 in ConfParamCam.
    ''' </summary>
    Public Dispositivos As New DirectX.Capture.Filters
    ''' <summary>
    ''' These defaults hold until Save_Setting_In_File(1) replaces them with stored values.
    ''' </summary>
    Public sFrame_Rate As String = "30 fps"
    Public sImage_Size As String = "640x480"
    Public sVideo_Compressore As Integer = 0
    Public sCam_Deriver As Integer = 0
    Public sHardware_Index As Integer = 0


    ''' <summary>
    ''' Mode 0 writes the five settings and mode 1 reads them back into the same fields. Any other
    ''' value does nothing.
    ''' </summary>
    Public Sub Save_Setting_In_File(Optional ByVal iModity_Type As Integer = 0)
        Dim oUsrRegOjb As New UsrRegister.clsApplicationSetting
        Select Case iModity_Type
            Case Is = 0
                '' Write Value
                oUsrRegOjb.INIWrite("", "WB_CCTV", "CCTV_Frame_Rate", sFrame_Rate)
                oUsrRegOjb.INIWrite("", "WB_CCTV", "CCTV_Image_Size", sImage_Size)
                oUsrRegOjb.INIWrite("", "WB_CCTV", "CCTV_Video_Compressore", sVideo_Compressore)
                oUsrRegOjb.INIWrite("", "WB_CCTV", "CCTV_Cam_Deriver", sCam_Deriver)
                oUsrRegOjb.INIWrite("", "WB_CCTV", "CCTV_Hardware_Index", sHardware_Index)
            Case Is = 1
                '' Read Value
                sFrame_Rate = oUsrRegOjb.INIRead("", "WB_CCTV", "CCTV_Frame_Rate", sFrame_Rate)
                sImage_Size = oUsrRegOjb.INIRead("", "WB_CCTV", "CCTV_Image_Size", sImage_Size)
                sVideo_Compressore = oUsrRegOjb.INIRead("", "WB_CCTV", "CCTV_Video_Compressore", sVideo_Compressore)
                sCam_Deriver = oUsrRegOjb.INIRead("", "WB_CCTV", "CCTV_Cam_Deriver", sCam_Deriver)
                sHardware_Index = oUsrRegOjb.INIRead("", "WB_CCTV", "CCTV_Hardware_Index", sHardware_Index)
        End Select
        oUsrRegOjb = Nothing

    End Sub
End Module
