<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmLicense_Type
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmLicense_Type))
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.lblHeading = New System.Windows.Forms.Label
        Me.PnlFooter = New System.Windows.Forms.Panel
        Me.opsSerial_Key_Licnese = New System.Windows.Forms.RadioButton
        Me.opsDongle_Key_Licnese = New System.Windows.Forms.RadioButton
        Me.PnlLicense_Type = New System.Windows.Forms.Panel
        Me.PnlInstall_Driver = New System.Windows.Forms.Panel
        Me.btnInstall_Driver = New System.Windows.Forms.Button
        Me.btnUnInstall_Driver = New System.Windows.Forms.Button
        Me.Pr = New System.Windows.Forms.ProgressBar
        Me.PnlFooter.SuspendLayout()
        Me.PnlLicense_Type.SuspendLayout()
        Me.PnlInstall_Driver.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.Location = New System.Drawing.Point(213, 6)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 31)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "&Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOk.Location = New System.Drawing.Point(132, 6)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 31)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "&Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'lblHeading
        '
        Me.lblHeading.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblHeading.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHeading.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblHeading.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeading.Location = New System.Drawing.Point(0, 0)
        Me.lblHeading.Name = "lblHeading"
        Me.lblHeading.Size = New System.Drawing.Size(422, 32)
        Me.lblHeading.TabIndex = 9
        Me.lblHeading.Text = "License Detail"
        Me.lblHeading.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PnlFooter
        '
        Me.PnlFooter.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.PnlFooter.BackgroundImage = CType(resources.GetObject("PnlFooter.BackgroundImage"), System.Drawing.Image)
        Me.PnlFooter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlFooter.Controls.Add(Me.btnClose)
        Me.PnlFooter.Controls.Add(Me.btnOk)
        Me.PnlFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PnlFooter.Location = New System.Drawing.Point(0, 268)
        Me.PnlFooter.Name = "PnlFooter"
        Me.PnlFooter.Size = New System.Drawing.Size(422, 43)
        Me.PnlFooter.TabIndex = 10
        '
        'opsSerial_Key_Licnese
        '
        Me.opsSerial_Key_Licnese.AutoSize = True
        Me.opsSerial_Key_Licnese.Font = New System.Drawing.Font("Arial", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opsSerial_Key_Licnese.ForeColor = System.Drawing.SystemColors.Desktop
        Me.opsSerial_Key_Licnese.Location = New System.Drawing.Point(55, 25)
        Me.opsSerial_Key_Licnese.Name = "opsSerial_Key_Licnese"
        Me.opsSerial_Key_Licnese.Size = New System.Drawing.Size(288, 38)
        Me.opsSerial_Key_Licnese.TabIndex = 11
        Me.opsSerial_Key_Licnese.TabStop = True
        Me.opsSerial_Key_Licnese.Text = "Serial Key Licnese"
        Me.opsSerial_Key_Licnese.UseVisualStyleBackColor = True
        '
        'opsDongle_Key_Licnese
        '
        Me.opsDongle_Key_Licnese.AutoSize = True
        Me.opsDongle_Key_Licnese.Font = New System.Drawing.Font("Arial", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.opsDongle_Key_Licnese.ForeColor = System.Drawing.SystemColors.Desktop
        Me.opsDongle_Key_Licnese.Location = New System.Drawing.Point(55, 81)
        Me.opsDongle_Key_Licnese.Name = "opsDongle_Key_Licnese"
        Me.opsDongle_Key_Licnese.Size = New System.Drawing.Size(309, 38)
        Me.opsDongle_Key_Licnese.TabIndex = 11
        Me.opsDongle_Key_Licnese.TabStop = True
        Me.opsDongle_Key_Licnese.Text = "Dongle Key Licnese"
        Me.opsDongle_Key_Licnese.UseVisualStyleBackColor = True
        '
        'PnlLicense_Type
        '
        Me.PnlLicense_Type.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlLicense_Type.Controls.Add(Me.opsDongle_Key_Licnese)
        Me.PnlLicense_Type.Controls.Add(Me.opsSerial_Key_Licnese)
        Me.PnlLicense_Type.Location = New System.Drawing.Point(14, 41)
        Me.PnlLicense_Type.Name = "PnlLicense_Type"
        Me.PnlLicense_Type.Size = New System.Drawing.Size(402, 136)
        Me.PnlLicense_Type.TabIndex = 12
        '
        'PnlInstall_Driver
        '
        Me.PnlInstall_Driver.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PnlInstall_Driver.Controls.Add(Me.Pr)
        Me.PnlInstall_Driver.Controls.Add(Me.btnUnInstall_Driver)
        Me.PnlInstall_Driver.Controls.Add(Me.btnInstall_Driver)
        Me.PnlInstall_Driver.Location = New System.Drawing.Point(14, 183)
        Me.PnlInstall_Driver.Name = "PnlInstall_Driver"
        Me.PnlInstall_Driver.Size = New System.Drawing.Size(402, 83)
        Me.PnlInstall_Driver.TabIndex = 13
        Me.PnlInstall_Driver.Visible = False
        '
        'btnInstall_Driver
        '
        Me.btnInstall_Driver.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInstall_Driver.Location = New System.Drawing.Point(24, 18)
        Me.btnInstall_Driver.Name = "btnInstall_Driver"
        Me.btnInstall_Driver.Size = New System.Drawing.Size(173, 47)
        Me.btnInstall_Driver.TabIndex = 0
        Me.btnInstall_Driver.Text = "Install USB Driver"
        Me.btnInstall_Driver.UseVisualStyleBackColor = True
        '
        'btnUnInstall_Driver
        '
        Me.btnUnInstall_Driver.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUnInstall_Driver.Location = New System.Drawing.Point(203, 18)
        Me.btnUnInstall_Driver.Name = "btnUnInstall_Driver"
        Me.btnUnInstall_Driver.Size = New System.Drawing.Size(173, 47)
        Me.btnUnInstall_Driver.TabIndex = 1
        Me.btnUnInstall_Driver.Text = "Uninstall USB Driver"
        Me.btnUnInstall_Driver.UseVisualStyleBackColor = True
        '
        'Pr
        '
        Me.Pr.Location = New System.Drawing.Point(26, 64)
        Me.Pr.Name = "Pr"
        Me.Pr.Size = New System.Drawing.Size(350, 17)
        Me.Pr.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.Pr.TabIndex = 8
        Me.Pr.Visible = False
        '
        'FrmLicense_Type
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Silver
        Me.ClientSize = New System.Drawing.Size(422, 311)
        Me.Controls.Add(Me.PnlInstall_Driver)
        Me.Controls.Add(Me.PnlLicense_Type)
        Me.Controls.Add(Me.PnlFooter)
        Me.Controls.Add(Me.lblHeading)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmLicense_Type"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "License Type"
        Me.PnlFooter.ResumeLayout(False)
        Me.PnlLicense_Type.ResumeLayout(False)
        Me.PnlLicense_Type.PerformLayout()
        Me.PnlInstall_Driver.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents lblHeading As System.Windows.Forms.Label
    Friend WithEvents PnlFooter As System.Windows.Forms.Panel
    Friend WithEvents opsSerial_Key_Licnese As System.Windows.Forms.RadioButton
    Friend WithEvents opsDongle_Key_Licnese As System.Windows.Forms.RadioButton
    Friend WithEvents PnlLicense_Type As System.Windows.Forms.Panel
    Friend WithEvents PnlInstall_Driver As System.Windows.Forms.Panel
    Friend WithEvents btnUnInstall_Driver As System.Windows.Forms.Button
    Friend WithEvents btnInstall_Driver As System.Windows.Forms.Button
    Friend WithEvents Pr As System.Windows.Forms.ProgressBar
End Class
