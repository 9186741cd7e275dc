Imports CCTV_Utility

Public Class FormTests
    ''' <summary>Each form reads its images from its own resources while it is built.</summary>
    <Fact>
    Public Sub FormsReadTheirResources()
        Using oVideo As New FrmVideo, oProparty As New FrmCam_Proparty
            Assert.NotNull(oVideo.pnlFooter.BackgroundImage)
            Assert.NotNull(oVideo.Icon)
            Assert.NotNull(oProparty.lblHeading.Image)
        End Using
    End Sub
End Class
