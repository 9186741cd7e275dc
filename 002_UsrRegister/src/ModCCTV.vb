''' <summary>
''' Holds the shared CCTV state and logs in to the recorder SDK through clsCCTV, either as one
''' recorder session (Login_DVR) or as up to four separate IP-camera sessions (Login_DVR_IP), which
''' the bln_Active flags select. Both login functions initialize the SDK once through m_bInitSDK and
''' read host, port, user and password from the application's INI section. They store the returned
''' session IDs in the m_lUserID fields, set bln_Login and bln_Login_Status, and return a message
''' string instead of throwing. get_DVR_Error_Description turns SDK error codes into text for those
''' messages. CAM_DLL_Dispose is the teardown counterpart: it stops the live views held in the
''' m_lRealHandle fields, logs out the sessions and releases the SDK.
''' </summary>
Public Module ModCCTV
   ''' <summary>
   ''' Each of these four flags enables one camera slot in Login_DVR_IP; a False flag skips that
   ''' camera's INI read and login and leaves its m_lUserID field as it was.
   ''' </summary>
   Public bln_Active_First_Camera As Boolean
   Public bln_Active_Second_Camera As Boolean
   Public bln_Active_Third_Camera As Boolean
   Public bln_Active_Four_Camera As Boolean
   Public bln_Compress_Image_File As Boolean
   Public bln_Active_Auto_Start_Camera_Slip_Entry As Boolean
   ''' <summary>
   ''' The members start at 1, so an enum variable left at zero matches neither named kind.
   ''' </summary>
   Public Enum CCTV_Connectivity_Type
      DVR =1
      IP_Camera = 2
   End Enum
   Public iChanel_No_1 As Int32 = 1
   Public iChanel_No_2 As Int32 = 2
   Public iChanel_No_3 As Int32 = 3
   Public iChanel_No_4 As Int32 = 4
   Public iCCTV_View_Count As Int32 = 0

   Public iCCTV_Connectivity_Type As CCTV_Connectivity_Type = CCTV_Connectivity_Type.DVR
    'camera variable'
   Public m_lUserID As Integer = -1
   ''' <summary>
   ''' Set True only by a successful NET_DVR_Init in one of the login functions, after which later
   ''' calls skip initialization; a failed init leaves it False, so the next login call tries again.
   ''' </summary>
   Public m_bInitSDK As Boolean = False
   'camera 2'
   Public m_lUserID_2 As Integer = -1
   'camera 3'
   Public m_lUserID_3 As Integer = -1
   'camera 4'
   Public m_lUserID_4 As Integer = -1
   'camera 1'
   Public m_lRealHandle_1 As Integer = -1
   'camera 2'
   Public m_lRealHandle_2 As Integer = -1
   'camera 3'
   Public m_lRealHandle_3 As Integer = -1
   'camera 4'
   Public m_lRealHandle_4 As Integer = -1
   ''' <summary>
   ''' In every assignment shown here, the login functions set this flag and bln_Login_Status to the
   ''' same value.
   ''' </summary>
   Public bln_Login As Boolean = False

   Public bln_Login_Status As Boolean = False

   ''' <summary>
   ''' Returns a status message for a single login to the device. Any exception ends the function
   ''' and returns the message built so far with the exception's message. For example, Short.Parse
   ''' fails on a blank, non-numeric or over-32767 DVR_Port, and the function then returns its
   ''' message.
   ''' </summary>
   Public Function Login_DVR() As String
      Dim sMsg As String = ""
      Dim sDVR_IP As String
      Dim sDVR_User_Name As String
      Dim sDVR_Pass As String
      Dim sDVR_Port As Short
      Try
         ' If init fails, its message is kept, the whole login block below is skipped, and that
         ' text becomes the return value.
         If m_bInitSDK = False Then
            m_bInitSDK = clsCCTV.NET_DVR_Init()
            If m_bInitSDK = False Then
               sMsg = "MSG:- CCTV DVR Initilize Error!" & vbCrLf & " Error Description - " & get_DVR_Error_Description(CShort(clsCCTV.NET_DVR_GetLastError()))
            End If
         End If
         If m_bInitSDK = True Then
               Dim oClsAppSetting As New clsApplicationSetting
               sDVR_IP = oClsAppSetting.INIRead("", ModVariable.sSection_Name, "DVR_IP", "192.168.0.250")
               sDVR_Port = Short.Parse(oClsAppSetting.INIRead("", ModVariable.sSection_Name, "DVR_Port", "8000"))
               sDVR_User_Name = oClsAppSetting.INIRead("", ModVariable.sSection_Name, "DVR_User_Name", "admin")
               sDVR_Pass = oClsAppSetting.INIRead("", ModVariable.sSection_Name, "DVR_Password", "12345")
               oClsAppSetting = Nothing
               ' Val of the parsed port is 0 only when the port is 0, so a configured port of 0
               ' counts as a blank field; the early return leaves the session IDs and both flags
               ' unchanged.
               If sDVR_IP = "" Or Val(sDVR_Port) = 0 Or sDVR_User_Name = "" Or sDVR_Pass = "" Then
                  sMsg = "CCTV DVR Parameter Field Should Not Blank Allow."
                  Return sMsg
               End If
               Dim device_info_V30 As New clsCCTV.NET_DVR_DEVICEINFO_V30()

               ' The SDK result is a session ID of 0 or more, or -1 on failure, which is what the
               ' check below and CAM_DLL_Dispose's ">= 0" tests rely on.
               m_lUserID = clsCCTV.NET_DVR_Login_V30(sDVR_IP, sDVR_Port, sDVR_User_Name, sDVR_Pass, device_info_V30)
               ' The one recorder session is copied into all four camera slots, so after this call
               ' every slot holds the same ID, including -1 after a failed login.
               m_lUserID_2 = m_lUserID
               m_lUserID_3 = m_lUserID
               m_lUserID_4 = m_lUserID
               If m_lUserID = -1 Then
                  ' The error code is read right after the failed login so the description matches
                  ' it; an unlisted code gives an empty description after the dash.
                  sMsg = "MSG:- CCTV DVR Login Error!" & vbCrLf & " Error Description - " & get_DVR_Error_Description(CShort(clsCCTV.NET_DVR_GetLastError()))
                  bln_Login = False
                  bln_Login_Status = False
               Else
                  sMsg = "MSG:- CCTV DVR Connected Successfully."
                  bln_Login = True
                  bln_Login_Status = True
               End If
               If bln_Login = True Then

               End If
            End If
      Catch ex As Exception
         sMsg = sMsg & ex.Message
      End Try
      Return sMsg
   End Function

   ''' <summary>
   ''' Any code not listed, such as 2, returns an empty string, so callers' messages end with "Error
   ''' Description - " and nothing after it.
   ''' </summary>
   Public Function get_DVR_Error_Description(ByVal iError_No As Short) As String
      Dim sError_Description As String = ""
      Try
         Select Case iError_No
            Case 0
               sError_Description = "No error."
            Case 1
               sError_Description = "User name or password error."
            Case 3
               sError_Description = "SDK is not initialized."
            Case 7
               sError_Description = "Failed to connect to the device. The device is off-line, or connection timeout caused by network."
            Case 8
               sError_Description = "Failed to send data to the device."
            Case 9
               sError_Description = "Failed to receive data from the device."
            Case 10
               sError_Description = "Timeout when receiving the data from the device."
            Case 14
               sError_Description = "Executing command on the device is timeout."
            Case 17
               sError_Description = "Parameter error. Input or output parameter in the SDK API is NULL."
            Case 41
               sError_Description = "Resource allocation error."
            Case 43
               sError_Description = "Buffer is not enough."
            Case 44
               sError_Description = "Create SOCKET error."
            Case 46
               sError_Description = "The number of login or preview connections has exceeded the SDK limitation"
            Case 52
               sError_Description = "The number of login user has reached the maximum limit."
            Case 72
               sError_Description = "Failed to bind socket."
            Case 73
               sError_Description = "Socket disconnected. It is caused by network disconnection or destination unreachable."
         End Select
      Catch ex As Exception
      End Try
      Return sError_Description
   End Function
   ''' <summary>
   ''' Returns True when the trimmed input matches a list entry, ignoring case, and shows a message
   ''' box otherwise. The array has 101 slots, but the scan stops at the first Nothing slot, so only
   ''' the filled entries are compared. An exception is logged through ErrorLogWrite and the
   ''' function returns False.
   ''' </summary>
   Private Function Check_DVR_License(ByVal sStr As String) As Boolean
      Dim blnFlag As Boolean
      Dim sSError() As String
      Dim iCount As Short
      Try
         blnFlag = False
         ReDim sSError(100)
         sSError(0) = "0120111116AAWR405785946WCVU"
         sSError(1) = "0120111116AAWR405786073WCVU"
         For iCount = 0 To sSError.Length - 1
            If sSError(iCount) Is Nothing Then Exit For
            If UCase(Trim(sStr)) = UCase(Trim(sSError(iCount))) Then
               blnFlag = True
               Exit For
            End If
         Next
         If blnFlag = False Then
            MsgBox("DVR Is Not Configured With Software.")
         End If

      Catch ex As Exception
         ErrorLogWrite(System.Reflection.MethodBase.GetCurrentMethod().Name, System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex.Message, "", BtMsgType.BtError, True)
      End Try
      Return blnFlag
   End Function
   ''' <summary>
   ''' Builds the text one Chr per byte, so zero bytes become Chr(0) characters and do not end the
   ''' string; an empty array gives an empty string.
   ''' </summary>
   Private Function Byte_To_Char(ByVal sSerialNumber() As Byte) As String
      Dim sCount As Short
      Dim sSerial As String = ""
      For sCount = 0 To sSerialNumber.Length - 1
         sSerial = sSerial & Chr(sSerialNumber(sCount))
      Next
      Return sSerial
   End Function
   ''' <summary>
   ''' Releases in the reverse order of setup: live views first, then sessions, then the SDK itself.
   ''' </summary>
   Public Sub CAM_DLL_Dispose()
      ' A handle of -1 means no live view was started, so only handles of 0 or more are stopped.
      If m_lRealHandle_1 >= 0 Then
         clsCCTV.NET_DVR_StopRealPlay(m_lRealHandle_1)
      End If
      If m_lRealHandle_2 >= 0 Then
         clsCCTV.NET_DVR_StopRealPlay(m_lRealHandle_2)
      End If
      If m_lRealHandle_3 >= 0 Then
         clsCCTV.NET_DVR_StopRealPlay(m_lRealHandle_3)
      End If
      If m_lRealHandle_4 >= 0 Then
         clsCCTV.NET_DVR_StopRealPlay(m_lRealHandle_4)
      End If
      If m_lUserID >= 0 Then
         clsCCTV.NET_DVR_Logout_V30(m_lUserID)
      End If
      If m_lUserID_2 >= 0 Then
         clsCCTV.NET_DVR_Logout_V30(m_lUserID_2)
      End If
      If m_lUserID_3 >= 0 Then
         clsCCTV.NET_DVR_Logout_V30(m_lUserID_3)
      End If
      If m_lUserID_4 >= 0 Then
         clsCCTV.NET_DVR_Logout_V30(m_lUserID_4)
      End If
      ' Cleanup runs only if init succeeded; this method leaves m_bInitSDK and the handle and ID
      ' fields holding their old values.
      If m_bInitSDK = True Then
         clsCCTV.NET_DVR_Cleanup()
      End If
   End Sub

   ''' <summary>
   ''' Opens one session per enabled camera in m_lUserID through m_lUserID_4 and returns one
   ''' combined message. A Short.Parse failure ends the loop at that camera: earlier results stay in
   ''' the message and later cameras are not tried.
   ''' </summary>
   Public Function Login_DVR_IP() As String
      Dim sMsg As String = ""
      Dim sDVR_IP As String
      Dim sDVR_User_Name As String
      Dim sDVR_Pass As String
      Dim sDVR_Port As Short
      Try
         If m_bInitSDK = False Then
            m_bInitSDK = clsCCTV.NET_DVR_Init()
            If m_bInitSDK = False Then
               sMsg = "MSG:- CCTV DVR Initilize Error!" & vbCrLf & " Error Description - " & get_DVR_Error_Description(CShort(clsCCTV.NET_DVR_GetLastError()))
            End If
         End If
         If m_bInitSDK = True Then
            Dim oClsAppSetting As New clsApplicationSetting
            sDVR_IP = "192.168.1.201"
            sDVR_Port = 8000
            sDVR_User_Name = "Admin"
            sDVR_Pass = "12345"
            ' Each result is appended to this prefix. For example, with cameras 1 and 2 enabled
            ' and only camera 2 failing, the result reads "MSG :-  / IP Cam-1 Connected.  / IP
            ' Cam-2 Login Error, ". With no camera enabled it stays "MSG :- " and the flags are
            ' not touched.
            sMsg = "MSG :- "
            If bln_Active_First_Camera = True Then
               ' Each enabled camera replaces all four connection values from its own numbered
               ' keys, such as IPCamera_IP2 and IPCamera_Port2 for camera 2.
               sDVR_IP = oClsAppSetting.INIRead("", ModVariable.sSection_Name, "IPCamera_IP1", "192.168.1.201")
               sDVR_Port = Short.Parse(oClsAppSetting.INIRead("", ModVariable.sSection_Name, "IPCamera_Port1", "8000"))
               sDVR_User_Name = oClsAppSetting.INIRead("", ModVariable.sSection_Name, "IPCamera_User1", "admin")
               sDVR_Pass = oClsAppSetting.INIRead("", ModVariable.sSection_Name, "IPCamera_Pass1", "12345")
               ' Here a blank or zero field only adds text to the message; the login below is
               ' still attempted with those values.
               If sDVR_IP = "" Or Val(sDVR_Port) = 0 Or sDVR_User_Name = "" Or sDVR_Pass = "" Then
                  sMsg = sMsg & "CCTV DVR Parameter Field Should Not Blank Allow."
               End If

               Dim device_info_V30 As New clsCCTV.NET_DVR_DEVICEINFO_V30()

               m_lUserID = clsCCTV.NET_DVR_Login_V30(sDVR_IP, sDVR_Port, sDVR_User_Name, sDVR_Pass, device_info_V30)
               ' Camera 1 sets both flags directly, whether it connects or not, so its result
               ' replaces any value left by an earlier call.
               If m_lUserID = -1 Then
                  sMsg = sMsg & " / IP Cam-1 Login Error, "
                  bln_Login = False
                  bln_Login_Status = False
               Else
                  sMsg = sMsg & " / IP Cam-1 Connected. "
                  bln_Login = True
                  bln_Login_Status = True
               End If
            End If
            If bln_Active_Second_Camera = True Then
               sDVR_IP = oClsAppSetting.INIRead("", ModVariable.sSection_Name, "IPCamera_IP2", "192.168.1.202")
               sDVR_Port = Short.Parse(oClsAppSetting.INIRead("", ModVariable.sSection_Name, "IPCamera_Port2", "8000"))
               sDVR_User_Name = oClsAppSetting.INIRead("", ModVariable.sSection_Name, "IPCamera_User2", "admin")
               sDVR_Pass = oClsAppSetting.INIRead("", ModVariable.sSection_Name, "IPCamera_Pass2", "12345")
               If sDVR_IP = "" Or Val(sDVR_Port) = 0 Or sDVR_User_Name = "" Or sDVR_Pass = "" Then
                  sMsg = sMsg & "CCTV DVR Parameter Field Should Not Blank Allow."
               End If

               Dim device_info_V30 As New clsCCTV.NET_DVR_DEVICEINFO_V30()

               m_lUserID_2 = clsCCTV.NET_DVR_Login_V30(sDVR_IP, sDVR_Port, sDVR_User_Name, sDVR_Pass, device_info_V30)
               If m_lUserID_2 = -1 Then
                  sMsg = sMsg & " / IP Cam-2 Login Error, "
                  ' These assignments keep False as False and leave True as it is, so a failure on
                  ' camera 2, 3 or 4 never clears an earlier success. The flags end True if any
                  ' enabled camera connected in this call, or if camera 1 was disabled and they
                  ' were already True.
                  If bln_Login = False Then
                     bln_Login = False
                  End If
                  If bln_Login_Status = False Then
                     bln_Login_Status = False
                  End If
               Else
                  sMsg = sMsg & " / IP Cam-2 Connected. "
                  bln_Login = True
                  bln_Login_Status = True
               End If

            End If
            If bln_Active_Third_Camera = True Then
               sDVR_IP = oClsAppSetting.INIRead("", ModVariable.sSection_Name, "IPCamera_IP3", "192.168.1.203")
               sDVR_Port = Short.Parse(oClsAppSetting.INIRead("", ModVariable.sSection_Name, "IPCamera_Port3", "8000"))
               sDVR_User_Name = oClsAppSetting.INIRead("", ModVariable.sSection_Name, "IPCamera_User3", "admin")
               sDVR_Pass = oClsAppSetting.INIRead("", ModVariable.sSection_Name, "IPCamera_Pass3", "12345")
               If sDVR_IP = "" Or Val(sDVR_Port) = 0 Or sDVR_User_Name = "" Or sDVR_Pass = "" Then
                  sMsg = sMsg & "CCTV DVR Parameter Field Should Not Blank Allow."
               End If

               Dim device_info_V30 As New clsCCTV.NET_DVR_DEVICEINFO_V30()

               m_lUserID_3 = clsCCTV.NET_DVR_Login_V30(sDVR_IP, sDVR_Port, sDVR_User_Name, sDVR_Pass, device_info_V30)
               If m_lUserID_3 = -1 Then
                  sMsg = sMsg & " / IP Cam-3 Login Error, "
                  If bln_Login = False Then
                     bln_Login = False
                  End If
                  If bln_Login_Status = False Then
                     bln_Login_Status = False
                  End If
               Else
                  sMsg = sMsg & " / IP Cam-3 Connected. "
                  bln_Login = True
                  bln_Login_Status = True
               End If
            End If
            If bln_Active_Four_Camera = True Then
               sDVR_IP = oClsAppSetting.INIRead("", ModVariable.sSection_Name, "IPCamera_IP4", "192.168.1.204")
               sDVR_Port = Short.Parse(oClsAppSetting.INIRead("", ModVariable.sSection_Name, "IPCamera_Port4", "8000"))
               sDVR_User_Name = oClsAppSetting.INIRead("", ModVariable.sSection_Name, "IPCamera_User4", "admin")
               sDVR_Pass = oClsAppSetting.INIRead("", ModVariable.sSection_Name, "IPCamera_Pass4", "12345")
               If sDVR_IP = "" Or Val(sDVR_Port) = 0 Or sDVR_User_Name = "" Or sDVR_Pass = "" Then
                  sMsg = sMsg & "CCTV DVR Parameter Field Should Not Blank Allow."
               End If

               Dim device_info_V30 As New clsCCTV.NET_DVR_DEVICEINFO_V30()

               m_lUserID_4 = clsCCTV.NET_DVR_Login_V30(sDVR_IP, sDVR_Port, sDVR_User_Name, sDVR_Pass, device_info_V30)
               If m_lUserID_4 = -1 Then
                  sMsg = sMsg & " / IP Cam-4 Login Error, "
                  If bln_Login = False Then
                     bln_Login = False
                  End If
                  If bln_Login_Status = False Then
                     bln_Login_Status = False
                  End If
               Else
                  sMsg = sMsg & " / IP Cam-4 Connected. "
                  bln_Login = True
                  bln_Login_Status = True
               End If
            End If
            oClsAppSetting = Nothing
         End If
      Catch ex As Exception
         sMsg = sMsg & ex.Message
      End Try
      Return sMsg
   End Function

End Module
