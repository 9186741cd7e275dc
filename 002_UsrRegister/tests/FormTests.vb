Imports UsrRegister

Public Class FormTests
    ''' <summary>Each licence form reads its images from its own resources while it is built.</summary>
    <Fact>
    Public Sub FormsReadTheirResources()
        Using oInfo As New FrmLicense_Info, oType As New FrmLicense_Type
            Assert.NotNull(oInfo.Panel1.BackgroundImage)
            Assert.NotNull(oInfo.pnlFooter.BackgroundImage)
            Assert.NotNull(oType.PnlFooter.BackgroundImage)
        End Using
    End Sub
End Class
