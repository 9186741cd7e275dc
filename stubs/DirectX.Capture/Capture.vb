' Stand-in for the DirectX.Capture library, the .NET wrapper of Windows' DirectShow camera capture,
' which can't be had here. It offers one stand-in camera, a few compressors and one property page,
' and draws the frames it "captures" itself: only the members that CCTVUtility calls.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms

Public Class Filter
    Public ReadOnly Name As String
    Public Sub New(ByVal sName As String)
        Name = sName
    End Sub
End Class

Public Class FilterCollection
    Inherits List(Of Filter)
End Class

''' <summary>The devices and compressors that this machine offers: one stand-in camera.</summary>
Public Class Filters
    Public ReadOnly VideoInputDevices As New FilterCollection From {New Filter("Stand-in Camera")}
    Public ReadOnly VideoCompressors As New FilterCollection From {New Filter("MJPEG Compressor"), New Filter("Cinepak Codec"), New Filter("Intel IYUV codec")}
End Class

Public Class PropertyPage
    Public ReadOnly Name As String
    Private ReadOnly oCapture As Capture
    Public Sub New(ByVal sName As String, ByVal oOwner As Capture)
        Name = sName
        oCapture = oOwner
    End Sub
    ''' <summary>Shows the device's page: its name, frame size and rate.</summary>
    Public Sub Show(ByVal owner As Control)
        MessageBox.Show(owner, oCapture.VideoDevice.Name & ": " & oCapture.FrameSize.Width & "x" & oCapture.FrameSize.Height & ", " & oCapture.FrameRate & " fps", Name)
    End Sub
End Class

Public Class PropertyPageCollection
    Inherits List(Of PropertyPage)
End Class

Public Class Capture
    Implements IDisposable

    Public Delegate Sub FrameCapHandler(ByVal Frame As PictureBox)
    Public Event FrameCaptureComplete As FrameCapHandler

    Friend ReadOnly VideoDevice As Filter
    Public VideoCompressor As Filter
    Public FrameSize As New Size(640, 480)
    Public FrameRate As Double = 30
    Public PreviewWindow As Control
    Public ReadOnly PropertyPages As New PropertyPageCollection
    Private iFrame As Integer

    Public Sub New(ByVal videoDevice As Filter, ByVal audioDevice As Filter)
        If videoDevice Is Nothing Then Throw New ArgumentException("No video device was given.")
        Me.VideoDevice = videoDevice
        PropertyPages.Add(New PropertyPage("Video Capture Filter", Me))
    End Sub

    ''' <summary>Draws the current frame: a numbered test picture of the current FrameSize.</summary>
    Private Function DrawFrame() As Bitmap
        iFrame += 1
        Dim bmp As New Bitmap(FrameSize.Width, FrameSize.Height)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.FromArgb((iFrame * 40) Mod 256, 96, 160))
            g.FillEllipse(Brushes.Yellow, FrameSize.Width \ 4, FrameSize.Height \ 4, FrameSize.Width \ 2, FrameSize.Height \ 2)
            g.DrawString(VideoDevice.Name & " #" & iFrame & " " & If(VideoCompressor Is Nothing, "raw", VideoCompressor.Name), SystemFonts.DefaultFont, Brushes.White, 4, 4)
        End Using
        Return bmp
    End Function

    Public Sub RenderPreview()
        If PreviewWindow Is Nothing Then Throw New InvalidOperationException("No preview window is set.")
        PreviewWindow.BackgroundImageLayout = ImageLayout.Stretch
        PreviewWindow.BackgroundImage = DrawFrame()
    End Sub

    Public Sub CaptureFrame()
        Dim pic As New PictureBox
        pic.Image = DrawFrame()
        RaiseEvent FrameCaptureComplete(pic)
    End Sub

    Public Sub [Stop]()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        PreviewWindow = Nothing
    End Sub
End Class
