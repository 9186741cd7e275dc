Imports System.IO
Imports System.Threading
Imports UsrRegister

''' <summary>
''' clsComPort against a weighing machine's stand-in: a socat pseudo-terminal pair. The test writes
''' the machine's text into one end (sMachine) and clsComPort opens the other (sPort) as Port_Name.
''' The test host runs with stubs/native's libptymodem.so preloaded (UsrRegister.Tests.vbproj), which
''' lets Mono's SerialPort set the modem lines of a pty. Any message box fails the test.
''' </summary>
Public Class ComPortTests
    Implements IDisposable

    Private ReadOnly oSocat As Process
    Private ReadOnly sMachine As String
    Private ReadOnly sPort As String
    Private ReadOnly oMachine As FileStream
    Private ReadOnly oPort As New clsComPort
    Private ReadOnly oAnswerer As New DialogAnswerer
    Private sScaleLine As String
    Private oFeeder As Thread

    Public Sub New()
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "weighbridge-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(sDir)
        sMachine = sDir & "/machine"
        sPort = sDir & "/port"
        oSocat = Process.Start(New ProcessStartInfo("socat", "pty,raw,echo=0,link=" & sMachine & " pty,raw,echo=0,link=" & sPort) With {.UseShellExecute = False})
        Dim dEnd As Date = Now.AddSeconds(5)
        Do Until (File.Exists(sMachine) And File.Exists(sPort)) Or Now > dEnd
            Thread.Sleep(20)
        Loop
        oMachine = New FileStream(sMachine, FileMode.Open, FileAccess.ReadWrite)
    End Sub

    ''' <summary>Table "tbl" as GetComPortValue reads it; column and value pairs change the defaults.</summary>
    Private Function Settings(ByVal ParamArray pairs() As String) As DataSet
        Dim oValues As New Dictionary(Of String, String) From {
            {"Buad_Rate", "9600"}, {"Data_Bit", "8"}, {"Port_Name", sPort}, {"Parity", "0"}, {"StopBits", "1"},
            {"Flow_Control", "0"}, {"TM_Interval", "20"}, {"Weighing_Type", "0"}, {"Start_Char", ""},
            {"Total_String_Len", "10"}, {"Char_Start_From", "1"}, {"Char_Len", "10"}, {"sChar_Format", ""},
            {"Is_Decimal_Point", "False"}, {"Decimal_Point_In_String", "0"}, {"Is_Reverse_String", "False"}}
        For i As Integer = 0 To pairs.Length - 1 Step 2
            oValues(pairs(i)) = pairs(i + 1)
        Next
        Dim oTable As New DataTable("tbl")
        For Each sName As String In oValues.Keys
            oTable.Columns.Add(sName)
        Next
        oTable.Rows.Add(oValues.Values.ToArray())
        Dim oDs As New DataSet
        oDs.Tables.Add(oTable)
        Return oDs
    End Function

    Private Sub Open(ByVal ParamArray pairs() As String)
        oPort.ClosePort(False)
        oPort.OpenComPort(Settings(pairs), False)
        Assert.True(oPort.IsOpen())
    End Sub

    ''' <summary>The machine sends the text; the timer is pumped until iNewWeigh is set or 3 s pass.</summary>
    Private Function WeightFor(ByVal sText As String) As String
        oPort.iNewWeigh = Nothing
        Machine(sText)
        Pump(Function() oPort.iNewWeigh IsNot Nothing)
        Return oPort.iNewWeigh
    End Function

    ''' <summary>Writes to the machine's end and lets the text arrive whole before the next tick.</summary>
    Private Sub Machine(ByVal sText As String)
        Dim aBytes() As Byte = Text.Encoding.ASCII.GetBytes(sText)
        oMachine.Write(aBytes, 0, aBytes.Length)
        oMachine.Flush()
        Thread.Sleep(50)
    End Sub

    Private Sub Pump(ByVal fDone As Func(Of Boolean), Optional ByVal iMs As Integer = 3000)
        Dim dEnd As Date = Now.AddMilliseconds(iMs)
        Do Until fDone() Or Now > dEnd
            Application.DoEvents()
            Thread.Sleep(5)
        Loop
    End Sub

    ''' <summary>A scale sends its line over and over (ReadLine waits for the next one).</summary>
    Private Sub Scale(ByVal sLine As String)
        sScaleLine = sLine
        If oFeeder IsNot Nothing Then Exit Sub
        oFeeder = New Thread(Sub()
                                 Do While sScaleLine IsNot Nothing
                                     Machine(sScaleLine & vbLf)
                                 Loop
                             End Sub)
        oFeeder.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        sScaleLine = Nothing
        If oFeeder IsNot Nothing Then oFeeder.Join()
        oPort.ClosePort(False)
        oSocat.Kill()
        oSocat.WaitForExit()
        oMachine.Dispose()
        Directory.Delete(Path.GetDirectoryName(sPort), True)
        oAnswerer.Dispose()
        Assert.Empty(oAnswerer.Seen)
    End Sub

    <Fact>
    Public Sub WeighbridgeFramesGiveWeight()
        Open("Char_Start_From", "2", "Char_Len", "7")
        Assert.Equal("127.50", WeightFor("=0126.5 kg=0127.5 kg"))
    End Sub

    <Fact>
    Public Sub ScaleLineGivesWeight()
        Open("Weighing_Type", "1", "Total_String_Len", "8", "Char_Start_From", "3", "Char_Len", "6")
        Scale("W 0126.5")
        Pump(Function() oPort.iNewWeigh IsNot Nothing)
        Assert.Equal("126.50", oPort.iNewWeigh)
    End Sub

    <Fact>
    Public Sub SentTextArrivesAndClosedPortRefuses()
        Assert.False(oPort.IsOpen())
        Assert.False(oPort.Send_Data_String("never"))
        Pump(Function() oAnswerer.Seen.Count > 0)
        Assert.True(oAnswerer.Showed("Port Not Open"))
        oAnswerer.Seen.Clear()
        Open()
        Assert.True(oPort.Send_Data_String("TARE" & vbCrLf))
        Dim aBuffer(15) As Byte
        Dim oRead = oMachine.ReadAsync(aBuffer, 0, aBuffer.Length)
        Assert.True(oRead.Wait(3000))
        Assert.Equal("TARE" & vbCrLf, Text.Encoding.ASCII.GetString(aBuffer, 0, oRead.Result))
        oPort.ClosePort(False)
        Assert.False(oPort.IsOpen())
        Assert.False(oPort.Send_Data_String("TARE"))
    End Sub

    ''' <summary>
    ''' Each keyword's character cuts off the text before it, here "1", another keyword's character
    ''' and "2": a frame that began anywhere else would hold more digits.
    ''' </summary>
    <Fact>
    Public Sub StartCharKeywordsCutTheText()
        For Each oCase In {({"New_Lf", vbLf, vbCr}), ({"New_Cr", vbCr, vbLf}), ({"New_CrLf", vbCrLf, vbCr}),
                           ({"NewLine", vbCrLf, vbLf}), ({"NewSpace", " ", vbCr})}
            Open("Start_Char", oCase(0), "Total_String_Len", CStr(oCase(1).Length + 6), "Char_Len", "8")
            Assert.Equal("126.50", WeightFor("1" & oCase(2) & "2" & oCase(1) & "0126.5"))
        Next
    End Sub

    <Fact>
    Public Sub FramesAreRealignedReversedAndCut()
        ' The second frame ("??S00127") does not begin with "S": it is moved to the next "S",
        ' and the frames after it follow from there.
        Open("Start_Char", "S", "Total_String_Len", "8", "Char_Start_From", "2", "Char_Len", "5")
        Assert.Equal("128.00", WeightFor("xS00126kg??S00127kgS00128kg"))
        ' Aligned on "=", then reversed, so the field counts from the frame's end.
        Open("Start_Char", "=", "Total_String_Len", "8", "Char_Len", "7", "Is_Reverse_String", "True")
        Assert.Equal("126.50", WeightFor("=05.6210"))
        ' A start and length of 0 read one character from the first.
        Open("Char_Start_From", "0", "Char_Len", "0")
        Assert.Equal("1.00", WeightFor("1234567890"))
        Open()
        Assert.Equal("-126.50", WeightFor("  -126.5kg"))
    End Sub

    <Fact>
    Public Sub DecimalPointAndFormat()
        ' Digits without a point get one; short values get leading zeros up to a shortfall of 4.
        For Each oCase In {({"2", "12650", "126.50000"}), ({"3", "45", "0.04500"}), ({"3", "5", "0.00500"}),
                           ({"4", "5", "0.00050"}), ({"5", "5", "0.00005"}), ({"6", "5", "5.00000"}),
                           ({"2", "00000", "0.00000"})}
            Open("Is_Decimal_Point", "True", "Decimal_Point_In_String", oCase(0), "sChar_Format", "0.00000")
            Assert.Equal(oCase(2), WeightFor(oCase(1).PadLeft(10)))
        Next
        ' Without a "." the weight is rounded to a whole number; empty means "#######.00".
        For Each oCase In {({"0", "127"}), ({"#0.0", "126.6"}), ({"", "126.56"})}
            Open("sChar_Format", oCase(0))
            Assert.Equal(oCase(1), WeightFor("    126.56"))
        Next
    End Sub

    <Fact>
    Public Sub BurstIsIgnoredAndRawTextShown()
        Open()
        oPort.bln_View_Data = True
        oPort.txtDisplay_String = New RichTextBox
        Assert.Equal("111.00", WeightFor("    111.00"))
        Assert.Contains("    111.00" & vbCrLf & "/-", oPort.txtDisplay_String.Text)
        Machine(String.Concat(Enumerable.Repeat("    222.00", 201)))
        Pump(Function() False, 300)
        Assert.Equal("111.00", oPort.iNewWeigh)
    End Sub

    ''' <summary>The scale's weight gets its decimal point as the weighbridge's does, a short one
    ''' after leading zeros.</summary>
    <Fact>
    Public Sub ScaleWeightGetsItsDecimalPoint()
        Open("Weighing_Type", "1", "Total_String_Len", "8", "Char_Start_From", "3", "Char_Len", "6",
             "Is_Decimal_Point", "True", "Decimal_Point_In_String", "3", "sChar_Format", "0.00000")
        Scale("W     45")
        Pump(Function() oPort.iNewWeigh IsNot Nothing)
        Assert.Equal("0.04500", oPort.iNewWeigh)
    End Sub

    ''' <summary>A scale that sends no line end leaves the weight and doesn't hold the reader.</summary>
    <Fact>
    Public Sub ScaleWithoutLineEndDoesNotHoldTheReader()
        Open("Weighing_Type", "1", "Total_String_Len", "8", "Char_Start_From", "3", "Char_Len", "6")
        Machine("W 0126.5")
        ' A reader that waits for the line end gets it after 3 s.
        Using oWatch As New Threading.Timer(Sub() Machine(vbLf), Nothing, 3000, Timeout.Infinite)
            Dim oClock As Stopwatch = Stopwatch.StartNew()
            Pump(Function() False, 500)
            Assert.InRange(oClock.ElapsedMilliseconds, 0, 2000)
        End Using
        Assert.Null(oPort.iNewWeigh)
    End Sub

    ''' <summary>An empty frame length cuts no frames and doesn't hold the reader.</summary>
    <Fact>
    Public Sub EmptyFrameLengthReadsNothing()
        Open("Total_String_Len", "")
        Machine("    126.56")
        Dim oRead As New Thread(AddressOf oPort.Receive_From_WeighBridge) With {.IsBackground = True}
        oRead.Start()
        Assert.True(oRead.Join(3000))
        Assert.Null(oPort.iNewWeigh)
    End Sub

    ''' <summary>The weight's point is read as a point whatever the machine's culture.</summary>
    <Fact>
    Public Sub WeightIsReadAlikeInACommaCulture()
        Dim oCulture As Globalization.CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Open("Is_Decimal_Point", "True", "Decimal_Point_In_String", "2")
            Assert.Equal("126,50", WeightFor("     12650"))
            Open("sChar_Format", "0")
            Assert.Equal("127", WeightFor("    126.56"))
        Finally
            Thread.CurrentThread.CurrentCulture = oCulture
        End Try
    End Sub

    ''' <summary>
    ''' A line shorter than Total_String_Len leaves the last weight. ReadLine ends a line at Chr(10),
    ''' so no line holds Chr(TChar) (10) and the field counts from the line's start.
    ''' </summary>
    <Fact>
    Public Sub ScaleSkipsShortLinesAndKeepsWholeLine()
        Open("Weighing_Type", "1", "Total_String_Len", "8", "Char_Start_From", "3", "Char_Len", "6")
        oPort.bln_View_Data = True
        oPort.txtDisplay_String = New RichTextBox
        Scale("W 0126.5")
        Pump(Function() oPort.iNewWeigh IsNot Nothing)
        Scale("W 2")
        Pump(Function() oPort.txtDisplay_String.Text.StartsWith("W 2"))
        Assert.StartsWith("W 2", oPort.txtDisplay_String.Text)
        Assert.Equal("126.50", oPort.iNewWeigh)
        Scale("ab" & vbCr & "W 0126.7")
        Pump(Function() oPort.iNewWeigh <> "126.50")
        Assert.Equal("12.00", oPort.iNewWeigh)
    End Sub
End Class
