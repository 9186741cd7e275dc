' Reads weights from a serial-port weighbridge or weighing scale and keeps the latest reading as
' text in iNewWeigh. OpenComPort first loads port and parsing settings from the first row of table
' "tbl" through GetComPortValue, then opens the port and starts the timer. Each tick turns the
' timer off, runs the reader that Weighing_Type selects, and turns it back on. The readers share
' the ReturnStr and iTmp fields: they cut out the weight characters, keep only digits, a point and
' a minus sign, place the decimal point, and format the result. ClosePort stops the timer, and
' Send_Data_String writes to the open port.
Imports System.IO.Ports
Imports System.Text
Public Class clsComPort

    ''' <summary>
    ''' Stays Nothing until OpenComPort opens it, and ClosePort, Send_Data_String and IsOpen each
    ''' check for that first.
    ''' </summary>
    Private WithEvents com1 As SerialPort
    Dim sQry As String
    ''' <summary>
    ''' Raw text from the last read; during weighbridge parsing it also holds the current frame.
    ''' </summary>
    Private ReturnStr As String = ""
    ''' <summary>
    ''' iTmp holds the weight slice of a frame, iTmp1 one character of it, and iTmp2 the digits
    ''' gathered so far; each reader clears all three when it starts.
    ''' </summary>
    Private iTmp As String
    Private iTmp1 As String
    Private iTmp2 As String
    Private iPComName As String ' Port Name 
    Private iPRate As Long  ' Bit Rate
    Private iPData_Bit As Long 'Data Bit 
    Private iParity As Integer ''None Even Odd Mark Space
    Private iStopBits As Integer
    Private iFlow_Control As Integer
    ''' <summary>
    ''' Milliseconds, used both as the timer interval and as the port read timeout; a value of 0
    ''' from the settings is replaced by 100.
    ''' </summary>
    Private iTM_Interval As Integer = 100
    ''' <summary>
    ''' Character code 10 (line feed); the scale reader keeps only the text after the first such
    ''' character.
    ''' </summary>
    Private TChar As Integer = 10
    ''' <summary>
    ''' 1-based start and length of the weight field within a frame; the readers raise 0 to 1 before
    ''' slicing.
    ''' </summary>
    Private iWtChar_Start_From As Integer = 1
    Private iWtChar_Length As Integer = 1
    ''' <summary>
    ''' A .NET numeric format string; when it contains ".", the value is formatted with it,
    ''' otherwise it is rounded to a whole number. An empty setting becomes "#######.00".
    ''' </summary>
    Private iCharFormat As String
    Private iString_Start_Char As String
    ''' <summary>
    ''' Fixed frame length for the weighbridge reader, and the minimum line length for the scale
    ''' reader.
    ''' </summary>
    Private iTotal_String_Len As Integer = 10
    ''' <summary>
    ''' Compared with WeighType: 0 selects the weighbridge reader, 1 the scale reader, and any other
    ''' value reads nothing.
    ''' </summary>
    Private iWeighing_Type As Integer = 0
    Private Enum WeighType
        WeighBridge
        WeighingScale
    End Enum
    Private iIsDecimalePoint As Boolean = False
    Private iDecimalePoint As Integer = 0
    Private bln_Is_reverse_String As Boolean = False
    ''' <summary>
    ''' Updated only when a frame yields digits, so it keeps the previous reading after an empty or
    ''' unparseable read.
    ''' </summary>
    Public iNewWeigh As String
    Private D As Double
    Private txtTox As TextBox
    Public txtDisplay_String As RichTextBox
    Public bln_View_Data As Boolean = False
    ''' <summary>
    ''' A Windows Forms timer, so Tick runs on the UI thread, as the readers' DoEvents calls and the
    ''' textbox updates need.
    ''' </summary>
    Private WithEvents Tm As New Timer
    Private iBuffStrSize As Short
    Public Delegate Sub myDelegate()

    ''' <summary>
    ''' The timer is off while a reader runs, so the DoEvents calls inside it cannot start a nested
    ''' tick.
    ''' </summary>
    Private Sub Tm_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tm.Tick
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
        Tm.Enabled = False
        If iWeighing_Type = WeighType.WeighBridge Then
            Receive_From_WeighBridge()
        ElseIf iWeighing_Type = WeighType.WeighingScale Then
            Receive_From_WeighScale()
        End If
        Tm.Enabled = True
        System.Windows.Forms.Application.DoEvents()
        System.Windows.Forms.Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Settings must load before the port opens, and the timer starts last, so reading begins only
    ''' on an open port. If opening fails, the error is logged and the timer stays off.
    ''' </summary>
    Public Sub OpenComPort(ByVal Ds As DataSet, Optional ByVal blnMsg As Boolean = True)
        Try
            GetComPortValue(Ds)
            ' The Integer settings are passed as the Parity and StopBits enum values; the Long
            ' rate and data bits are narrowed to Integer.
            com1 = My.Computer.Ports.OpenSerialPort(iPComName, iPRate, iParity, iPData_Bit, iStopBits)
            If blnMsg Then
                MsgBox("Port Open")
            End If
            ' Taken as a Handshake enum value: 0 None, 1 XOnXOff, 2 RequestToSend, 3
            ' RequestToSendXOnXOff.
            com1.Handshake = iFlow_Control
            ' A read waits at most one tick, so a scale that sends no line end can't hold the UI.
            com1.ReadTimeout = iTM_Interval
            Tm.Interval = iTM_Interval
            Tm.Enabled = True ''' Start reading from the port
        Catch ex As Exception
            ErrorLogWrite(Reflection.MethodInfo.GetCurrentMethod.Name, Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex.Message, ex.Source, BtMsgType.BtError, True)
        Finally

        End Try
    End Sub
    Public Sub DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles com1.DataReceived
    End Sub

    ''' <summary>
    ''' Writes each byte as two uppercase hex digits and a space; for example {10, 255} gives "0A FF
    ''' ".
    ''' </summary>
    Private Function ByteToHex(ByVal comByte() As Byte) As String
        ''create a new string builder object.
        Dim builder As StringBuilder = New StringBuilder(comByte.Length * 3)
        ''loop through each byte in the array
        For Each data As Byte In comByte
            builder.Append(Convert.ToString(data, 16).PadLeft(2, "0"c).PadRight(3, " "c)) ''convert the Byte to a string and add to the stringbuilder
        Next
        Return builder.ToString.ToUpper() ''return the converted value
    End Function
    ''' <summary>
    ''' Reads whatever is buffered, cuts it into frames of Total_String_Len characters and parses
    ''' each whole frame, so iNewWeigh ends with the weight from the last frame that held digits.
    ''' </summary>
    Public Sub Receive_From_WeighBridge() ''' this Function Is For weighingBridge And Read Data From it ! 
        Dim sz As String = ""
        Dim BackStr As String = ""
        Try
            Dim intPack As Integer
            Dim BackCount As Integer
            Dim CounterInStr As Integer

            If com1.IsOpen = False Then
                Exit Sub
            End If
            Dim intStart As Integer
            iTmp2 = "" : iTmp = "" : iTmp1 = ""
            Try
                ' Under Mono the ReceivedBytesThreshold getter (never changed here from its 1)
                ' throws, and ReadExisting waits for data when none is buffered, so an empty
                ' buffer gives "" without a read.
                ReturnStr = ""
                If com1.BytesToRead > 0 Then
                    ReturnStr = com1.ReadExisting() ''Data Come From Weighbridge
                    ' Bytes that arrive between the read and the discard are dropped as well, so
                    ' each tick starts on fresh data.
                    com1.DiscardInBuffer() ''' Clear All Buffer To Stop Hanging wieghing machine
                End If
            Catch ex As Exception

            End Try
            ' A read longer than 2000 characters is skipped entirely: nothing is displayed and the
            ' weight is not updated.
            If Len(ReturnStr) > 2000 Then
                Exit Sub
            End If

            If bln_View_Data Then
                ' The newest read goes on top with "/-" between reads, and the box is emptied once
                ' it reaches 5000 characters.
                If txtDisplay_String.Text.Length >= 5000 Then
                    txtDisplay_String.Clear()
                End If
                txtDisplay_String.Text = ReturnStr & vbNewLine & "/-" & txtDisplay_String.Text
            End If
            If iString_Start_Char <> "" Then
                ' Drops everything before the first start marker, or keeps the whole string when
                ' there is none; with "#", "xx#12345" becomes "#12345".
                ReturnStr = Mid$(ReturnStr, CInt(IIf(InStr(ReturnStr, iString_Start_Char) = 0, 1, InStr(ReturnStr, iString_Start_Char))))
            End If
            BackStr = ReturnStr

            If Len(BackStr) > 1 And iTotal_String_Len > 0 Then
                ' Cuts the buffer into fixed-length frames. With 25 characters and a length of 10,
                ' frames start at 1 and 11, and the 5 characters at 21 are skipped as a partial
                ' frame. The end value is fixed when the loop starts and does not shrink with
                ' BackStr. A length of 0 (an empty setting) cuts no frames.
                For intPack = 1 To Len(BackStr) Step iTotal_String_Len
                    ReturnStr = Mid$(BackStr, intPack, iTotal_String_Len)
                    If Len(ReturnStr) <> iTotal_String_Len Then
                        GoTo aa
                    End If

                    If iString_Start_Char <> "" Then
                        ' Resynchronises when a frame does not begin with the marker: BackStr is
                        ' cut down to the next marker and the frame is retaken there. Setting
                        ' intPack to 1 makes Next move to 1 + length, which is the frame right
                        ' after the realigned one. Frames past the shortened end come out short
                        ' and are skipped.
                        If Mid$(ReturnStr, 1, 1) <> iString_Start_Char Then
                            BackStr = Mid$(BackStr, intPack)
                            BackStr = Mid$(BackStr, CInt(IIf(InStr(BackStr, iString_Start_Char) = 0, 1, InStr(BackStr, iString_Start_Char))))
                            ReturnStr = Mid$(BackStr, 1, iTotal_String_Len)
                            If Len(ReturnStr) <> iTotal_String_Len Then
                                GoTo aa
                            Else
                                intPack = 1
                            End If
                        End If
                    End If
                    ' Mid throws for a start of 0, so an empty setting is treated as position 1.
                    If iWtChar_Start_From = 0 Then
                        iWtChar_Start_From = 1
                    End If
                    If iWtChar_Length = 0 Then
                        iWtChar_Length = 1
                    End If
                    ' The whole frame is reversed before slicing, so the start position counts
                    ' from the frame's last character.
                    If bln_Is_reverse_String Then ' ## 01 ## 00126.50 ## - to ## 00126.50 Same 
                        ReturnStr = StrReverse(ReturnStr)
                    End If
                    ' A blank slice leaves iTmp as it was, so within one call it reuses the
                    ' previous frame's slice, or "" for the first frame.
                    If Len(Trim(Mid$(ReturnStr, iWtChar_Start_From, iWtChar_Length))) > 0 Then
                        iTmp = Mid$(ReturnStr, iWtChar_Start_From, iWtChar_Length)
                        ReturnStr = ""
                    End If
                    sz = ""
                    ' Runs Length + 1 times, and the last Mid returns "", which adds nothing. For
                    ' example "-126.50kg" gives sz "-" and iTmp2 "126.50".
                    For CounterInStr = 0 To iTmp.Length
                        iTmp1 = Mid$(iTmp, CounterInStr + 1, 1)

                        sz = IIf(InStr(iTmp1, "-") > 0, "-", sz)

                        If IsNumeric(iTmp1) Or iTmp1 = "." Then
                            iTmp2 = iTmp2 & iTmp1 ''' Select wieght from characters
                        End If
                    Next

                    If iTmp2 <> "" Then
                        If iTmp2 <> "" Then
                            iTmp2 = Trim(iTmp2)
                        End If
                        ' A point is inserted only when the digits have none. The comparison with
                        ' 0 converts the text to a number, so "000" is left as it is.
                        If InStr(iTmp2, ".") = 0 Then

                            If iIsDecimalePoint And iTmp2 <> 0 Then
                                ' Short values get a leading "0." and zeros; with 3 decimals, "5"
                                ' becomes "0.005" and "45" becomes "0.045". A gap of more than 4
                                ' leaves the digits unchanged.
                                If Len(iTmp2) < iDecimalePoint Then
                                    If iDecimalePoint - Len(iTmp2) = 1 Then
                                        iTmp2 = "0.0" & Mid(iTmp2, 1, iDecimalePoint)
                                    End If
                                    If iDecimalePoint - Len(iTmp2) = 2 Then
                                        iTmp2 = "0.00" & Mid(iTmp2, 1, iDecimalePoint)
                                    End If
                                    If iDecimalePoint - Len(iTmp2) = 3 Then
                                        iTmp2 = "0.000" & Mid(iTmp2, 1, iDecimalePoint)
                                    End If
                                    If iDecimalePoint - Len(iTmp2) = 4 Then
                                        iTmp2 = "0.0000" & Mid(iTmp2, 1, iDecimalePoint)
                                    End If
                                Else
                                    ' With 2 decimals, "12650" splits into "126" and "50", giving
                                    ' "126.50"; a value exactly as long as the decimals gives
                                    ' ".50", which still parses.
                                    iTmp2 = Mid$(iTmp2, 1, Len(iTmp2) - iDecimalePoint) & "." & Mid$(iTmp2, Len(iTmp2) - iDecimalePoint + 1, iDecimalePoint)
                                End If
                            End If
                        End If

                        ' InStr's nonzero result acts as True. Parsing uses the invariant culture
                        ' and ToString the current one; "#######.00" turns 126.5 into "126.50" and
                        ' 0.5 into ".50". CLng rounds half to even, so 126.5 becomes 126.
                        If InStr(iCharFormat, ".") Then
                            D = Double.Parse(iTmp2, Globalization.CultureInfo.InvariantCulture)
                            iNewWeigh = sz & D.ToString(iCharFormat)
                        Else
                            iNewWeigh = sz & CLng(Double.Parse(iTmp2, Globalization.CultureInfo.InvariantCulture))
                        End If
                        iTmp2 = ""
                    End If
' Short frames jump here and are skipped.
aa:
                Next
            End If
            System.Windows.Forms.Application.DoEvents()


1:
            Exit Sub

        Catch ex As Exception
            ' Shows the text being parsed when the error happened, then logs the error.
            MsgBox(ReturnStr)
            ErrorLogWrite(Reflection.MethodInfo.GetCurrentMethod.Name, Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex.Message, ex.Source, BtMsgType.BtError, True)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Reads one line per tick and parses it the same way as the weighbridge reader, without frame
    ''' cutting, resynchronising or reversal.
    ''' </summary>
    Public Sub Receive_From_WeighScale()
        Dim sz As String = ""
        Try
            If com1.IsOpen = False Then
                Exit Sub
            End If
            Dim k As Integer
            Dim intStart As Integer
            sz = ""
            iTmp2 = "" : iTmp = "" : iTmp1 = ""
            System.Windows.Forms.Application.DoEvents()
            ' ReadLine returns text up to the port's NewLine value and waits until one arrives or
            ' the read times out (ReadTimeout, one tick).
            ReturnStr = com1.ReadLine

            ' An empty line exits and leaves iNewWeigh unchanged.
            If ReturnStr = "" Then
                GoTo 1
            End If
            If bln_View_Data Then
                If txtDisplay_String.Text.Length >= 5000 Then
                    txtDisplay_String.Clear()
                End If
                txtDisplay_String.Text = ReturnStr & vbNewLine & "/-" & txtDisplay_String.Text
            End If
            ' Lines shorter than Total_String_Len leave iTmp empty, so they produce no reading.
            If Len(ReturnStr) >= iTotal_String_Len Then

                ' Keeps the text after the first TChar; with none, InStr gives 0 and the whole
                ' line is kept.
                ReturnStr = Mid$(ReturnStr, InStr(1, ReturnStr, Chr(TChar)) + 1, Len(ReturnStr))
                If iWtChar_Start_From = 0 Then
                    iWtChar_Start_From = 1
                End If
                If iWtChar_Length = 0 Then
                    iWtChar_Length = 1
                End If
                If Len(Trim(Mid$(ReturnStr, iWtChar_Start_From, iWtChar_Length))) > 0 Then
                    iTmp = Mid$(ReturnStr, iWtChar_Start_From, iWtChar_Length)
                    ReturnStr = ""
                End If
            End If
            sz = ""
            For k = 0 To iTmp.Length
                iTmp1 = Mid$(iTmp, k + 1, 1)

                sz = IIf(InStr(iTmp1, "-") > 0, "-", sz)

                If IsNumeric(iTmp1) Or iTmp1 = "." Then
                    iTmp2 = iTmp2 & iTmp1
                End If
            Next

            If iTmp2 <> "" Then
                If iTmp2 <> "" Then
                    iTmp2 = Trim(iTmp2)
                End If
                If InStr(iTmp2, ".") = 0 Then

                    If iIsDecimalePoint And iTmp2 <> 0 Then
                        ' Short values get leading zeros first. With 2 decimals, "12650" becomes
                        ' "126.50" and "5" becomes "0.05".
                        iTmp2 = iTmp2.PadLeft(iDecimalePoint + 1, "0"c)
                        iTmp2 = Mid$(iTmp2, 1, Len(iTmp2) - iDecimalePoint) & "." & Mid$(iTmp2, Len(iTmp2) - iDecimalePoint + 1, iDecimalePoint)

                    End If
                End If


                ' Formats the same way as the weighbridge reader: "#######.00" turns 0.05 into
                ' ".05".
                If InStr(iCharFormat, ".") Then
                    D = Double.Parse(iTmp2, Globalization.CultureInfo.InvariantCulture)

                    iNewWeigh = sz & D.ToString(iCharFormat)

                Else
                    iNewWeigh = sz & CLng(Double.Parse(iTmp2, Globalization.CultureInfo.InvariantCulture))

                End If

                iTmp2 = ""
            End If
            System.Windows.Forms.Application.DoEvents()
            Exit Sub
1:
            Exit Sub

        Catch ex As TimeoutException
            ' No whole line within the read timeout: this tick reads nothing.
        Catch ex As Exception
            ErrorLogWrite(Reflection.MethodInfo.GetCurrentMethod.Name, Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex.Message, ex.Source, BtMsgType.BtError, True)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Reads the first row of table "tbl". Columns assigned by direct conversion throw on text that
    ''' does not convert, and the outer Catch then logs the error and leaves every later field
    ''' unread. Columns read through Val become 0 instead. An empty table changes nothing.
    ''' </summary>
    Private Sub GetComPortValue(ByVal Ds As DataSet)
        Try

            If Ds.Tables("tbl").Rows.Count > 0 Then
                iPRate = Ds.Tables("tbl").Rows(0).Item("Buad_Rate").ToString
                iPData_Bit = Ds.Tables("tbl").Rows(0).Item("Data_Bit").ToString
                iPComName = Ds.Tables("tbl").Rows(0).Item("Port_Name").ToString
                iWtChar_Start_From = Ds.Tables("tbl").Rows(0).Item("Char_Start_From").ToString
                iWtChar_Length = Ds.Tables("tbl").Rows(0).Item("Char_Len").ToString
                iCharFormat = Ds.Tables("tbl").Rows(0).Item("sChar_Format").ToString
                iTotal_String_Len = Val(Ds.Tables("tbl").Rows(0).Item("Total_String_Len").ToString)
                iWeighing_Type = Val(Ds.Tables("tbl").Rows(0).Item("Weighing_Type").ToString)
                ' Text converts to Boolean as "True" or "False", or as a number with 0 meaning
                ' False.
                iIsDecimalePoint = Ds.Tables("tbl").Rows(0).Item("Is_Decimal_Point").ToString
                iDecimalePoint = Val(Ds.Tables("tbl").Rows(0).Item("Decimal_Point_In_String").ToString)
                bln_Is_reverse_String = Ds.Tables("tbl").Rows(0).Item("Is_Reverse_String").ToString
                iParity = Val(Ds.Tables("tbl").Rows(0).Item("Parity").ToString)
                iStopBits = Val(Ds.Tables("tbl").Rows(0).Item("StopBits").ToString)
                iFlow_Control = Val(Ds.Tables("tbl").Rows(0).Item("Flow_Control").ToString)
                Try
                    ' Item throws when the column is missing, so a table without TM_Interval keeps
                    ' the previous or default interval.
                    iTM_Interval = Val(Ds.Tables("tbl").Rows(0).Item("TM_Interval").ToString)
                Catch ex As Exception

                End Try

                If iTM_Interval = 0 Then iTM_Interval = 100
                iString_Start_Char = Ds.Tables("tbl").Rows(0).Item("Start_Char").ToString
                ' Keywords match case-insensitively and become control characters or a space; any
                ' other text is used as the marker as it stands.
                If UCase(iString_Start_Char) = UCase("New_Lf") Then
                    iString_Start_Char = vbLf
                ElseIf UCase(iString_Start_Char) = UCase("New_Cr") Then
                    iString_Start_Char = vbCr
                ElseIf UCase(iString_Start_Char) = UCase("New_CrLf") Then
                    iString_Start_Char = vbCrLf
                ElseIf UCase(iString_Start_Char) = UCase("NewLine") Then
                    iString_Start_Char = vbNewLine
                ElseIf UCase(iString_Start_Char) = UCase("NewSpace") Then
                    iString_Start_Char = Space(1)
                End If
                If iCharFormat = "" Then

                    iCharFormat = "#######.00"

                End If
            End If
            Exit Sub
        Catch ex As Exception
            ErrorLogWrite(Reflection.MethodInfo.GetCurrentMethod.Name, Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex.Message, ex.Source, BtMsgType.BtError, True)
        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Acts only on an open port: discards input, closes it and stops the timer. A port that is
    ''' already closed leaves the timer running, and the readers then exit at once.
    ''' </summary>
    Public Sub ClosePort(Optional ByVal blnMsg As Boolean = True)
        Dim s As String
        Dim sQry As String
        Try
            If com1 Is Nothing Then
                If blnMsg Then
                    MsgBox(" Port Not Open ")
                End If
            Else
                If com1.IsOpen() Then
                    com1.DiscardInBuffer()
                    com1.Close()
                    If blnMsg Then
                        MsgBox(" Close Port")
                    End If
                    Tm.Enabled = False
                End If

            End If
        Catch ex As Exception
            ErrorLogWrite(Reflection.MethodInfo.GetCurrentMethod.Name, Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex.Message, ex.Source, BtMsgType.BtError, True)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only after Write completes on an open port; a closed port gives False without a
    ''' message, and any write error is swallowed and also gives False.
    ''' </summary>
    Public Function Send_Data_String(ByVal sSenderString As String) As Boolean
        Dim sQry As String
        Send_Data_String = False
        Try
            If com1 Is Nothing Then
                MsgBox(" Port Not Open ")
                Exit Function
            End If

            If com1.IsOpen() Then

                com1.Write(sSenderString)
                Send_Data_String = True
            End If
        Catch
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Returns False both before any open and after ClosePort.
    ''' </summary>
    Public Function IsOpen() As Boolean
        If com1 Is Nothing Then Return False
        Return com1.IsOpen
    End Function

End Class
