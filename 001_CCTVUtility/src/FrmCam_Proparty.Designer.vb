<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmCam_Proparty
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub


    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmCam_Proparty))
        Me.txtPathVideo = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblDriver = New System.Windows.Forms.Label
        Me.lboxDriver = New System.Windows.Forms.ListBox
        Me.cmbCompress = New System.Windows.Forms.ComboBox
        Me.cmbTam = New System.Windows.Forms.ComboBox
        Me.cmbFPS = New System.Windows.Forms.ComboBox
        Me.lblCompress = New System.Windows.Forms.Label
        Me.lblTam = New System.Windows.Forms.Label
        Me.lblFPS = New System.Windows.Forms.Label
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.pnlFooter = New System.Windows.Forms.Panel
        Me.lblHeading = New System.Windows.Forms.Label
        Me.pnlFooter.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtPathVideo
        '
        Me.txtPathVideo.Location = New System.Drawing.Point(54, 346)
        Me.txtPathVideo.Name = "txtPathVideo"
        Me.txtPathVideo.Size = New System.Drawing.Size(212, 20)
        Me.txtPathVideo.TabIndex = 10
        Me.txtPathVideo.Text = "C:\Capture\Capture.avi"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(26, 314)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(124, 16)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "- Captured File Name"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDriver
        '
        Me.lblDriver.Location = New System.Drawing.Point(26, 227)
        Me.lblDriver.Name = "lblDriver"
        Me.lblDriver.Size = New System.Drawing.Size(124, 16)
        Me.lblDriver.TabIndex = 7
        Me.lblDriver.Text = "- Driver configuration"
        '
        'lboxDriver
        '
        Me.lboxDriver.Location = New System.Drawing.Point(54, 254)
        Me.lboxDriver.Name = "lboxDriver"
        Me.lboxDriver.Size = New System.Drawing.Size(212, 43)
        Me.lboxDriver.TabIndex = 8
        '
        'cmbCompress
        '
        Me.cmbCompress.Location = New System.Drawing.Point(54, 195)
        Me.cmbCompress.Name = "cmbCompress"
        Me.cmbCompress.Size = New System.Drawing.Size(212, 21)
        Me.cmbCompress.TabIndex = 6
        '
        'cmbTam
        '
        Me.cmbTam.Location = New System.Drawing.Point(54, 136)
        Me.cmbTam.Name = "cmbTam"
        Me.cmbTam.Size = New System.Drawing.Size(212, 21)
        Me.cmbTam.TabIndex = 4
        '
        'cmbFPS
        '
        Me.cmbFPS.Location = New System.Drawing.Point(54, 77)
        Me.cmbFPS.Name = "cmbFPS"
        Me.cmbFPS.Size = New System.Drawing.Size(212, 21)
        Me.cmbFPS.TabIndex = 2
        '
        'lblCompress
        '
        Me.lblCompress.Location = New System.Drawing.Point(26, 168)
        Me.lblCompress.Name = "lblCompress"
        Me.lblCompress.Size = New System.Drawing.Size(124, 16)
        Me.lblCompress.TabIndex = 5
        Me.lblCompress.Text = "- Compressors"
        '
        'lblTam
        '
        Me.lblTam.Location = New System.Drawing.Point(26, 109)
        Me.lblTam.Name = "lblTam"
        Me.lblTam.Size = New System.Drawing.Size(124, 16)
        Me.lblTam.TabIndex = 3
        Me.lblTam.Text = "- Image size"
        '
        'lblFPS
        '
        Me.lblFPS.Location = New System.Drawing.Point(26, 50)
        Me.lblFPS.Name = "lblFPS"
        Me.lblFPS.Size = New System.Drawing.Size(124, 16)
        Me.lblFPS.TabIndex = 1
        Me.lblFPS.Text = "- Frames per second"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(147, 6)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(74, 22)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(67, 6)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(74, 22)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'pnlFooter
        '
        Me.pnlFooter.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.pnlFooter.BackgroundImage = CType(resources.GetObject("pnlFooter.BackgroundImage"), System.Drawing.Image)
        Me.pnlFooter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlFooter.Controls.Add(Me.btnClose)
        Me.pnlFooter.Controls.Add(Me.btnOK)
        Me.pnlFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFooter.Location = New System.Drawing.Point(0, 397)
        Me.pnlFooter.Name = "pnlFooter"
        Me.pnlFooter.Size = New System.Drawing.Size(291, 33)
        Me.pnlFooter.TabIndex = 11
        '
        'lblHeading
        '
        Me.lblHeading.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblHeading.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHeading.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblHeading.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeading.Image = CType(resources.GetObject("lblHeading.Image"), System.Drawing.Image)
        Me.lblHeading.Location = New System.Drawing.Point(0, 0)
        Me.lblHeading.Name = "lblHeading"
        Me.lblHeading.Size = New System.Drawing.Size(291, 32)
        Me.lblHeading.TabIndex = 0
        Me.lblHeading.Text = "Camera Proparty"
        Me.lblHeading.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FrmCam_Proparty
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(291, 430)
        Me.Controls.Add(Me.lblHeading)
        Me.Controls.Add(Me.pnlFooter)
        Me.Controls.Add(Me.txtPathVideo)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblDriver)
        Me.Controls.Add(Me.lboxDriver)
        Me.Controls.Add(Me.cmbCompress)
        Me.Controls.Add(Me.cmbTam)
        Me.Controls.Add(Me.cmbFPS)
        Me.Controls.Add(Me.lblCompress)
        Me.Controls.Add(Me.lblTam)
        Me.Controls.Add(Me.lblFPS)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmCam_Proparty"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Camera Proparty"
        Me.pnlFooter.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtPathVideo As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblDriver As System.Windows.Forms.Label
    Friend WithEvents lboxDriver As System.Windows.Forms.ListBox
    Friend WithEvents cmbCompress As System.Windows.Forms.ComboBox
    Friend WithEvents cmbTam As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFPS As System.Windows.Forms.ComboBox
    Friend WithEvents lblCompress As System.Windows.Forms.Label
    Friend WithEvents lblTam As System.Windows.Forms.Label
    Friend WithEvents lblFPS As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents pnlFooter As System.Windows.Forms.Panel
    Friend WithEvents lblHeading As System.Windows.Forms.Label
End Class
