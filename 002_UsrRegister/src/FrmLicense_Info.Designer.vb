<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmLicense_Info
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmLicense_Info))
        Me.lblCompany_Name = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblFile = New System.Windows.Forms.Label()
        Me.lblActivation_Date = New System.Windows.Forms.Label()
        Me.lblLicense_KEy = New System.Windows.Forms.Label()
        Me.lblSerial_Key = New System.Windows.Forms.Label()
        Me.lblCPU_Id = New System.Windows.Forms.Label()
        Me.lblMotherBord_Id = New System.Windows.Forms.Label()
        Me.lblMAC_Add = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblHeading = New System.Windows.Forms.Label()
        Me.pnlFooter = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.txtCompany_Name = New System.Windows.Forms.TextBox()
        Me.txtHDD_No = New System.Windows.Forms.TextBox()
        Me.txtMotherbord_Id = New System.Windows.Forms.TextBox()
        Me.txtMac_Add = New System.Windows.Forms.TextBox()
        Me.txtSerial_Key = New System.Windows.Forms.TextBox()
        Me.txtCPU_Id = New System.Windows.Forms.TextBox()
        Me.txtLicense_Key = New System.Windows.Forms.TextBox()
        Me.txtDate = New System.Windows.Forms.TextBox()
        Me.txtPath = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.pnlFooter.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblCompany_Name
        '
        Me.lblCompany_Name.AutoSize = True
        Me.lblCompany_Name.BackColor = System.Drawing.Color.Transparent
        Me.lblCompany_Name.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompany_Name.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblCompany_Name.Location = New System.Drawing.Point(26, 64)
        Me.lblCompany_Name.Name = "lblCompany_Name"
        Me.lblCompany_Name.Size = New System.Drawing.Size(119, 14)
        Me.lblCompany_Name.TabIndex = 119
        Me.lblCompany_Name.Text = "Company Name :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label1.Location = New System.Drawing.Point(77, 94)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 14)
        Me.Label1.TabIndex = 118
        Me.Label1.Text = "HDD No :"
        '
        'lblFile
        '
        Me.lblFile.AutoSize = True
        Me.lblFile.BackColor = System.Drawing.Color.Transparent
        Me.lblFile.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFile.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblFile.Location = New System.Drawing.Point(71, 340)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.Size = New System.Drawing.Size(74, 14)
        Me.lblFile.TabIndex = 117
        Me.lblFile.Text = "File Path :"
        '
        'lblActivation_Date
        '
        Me.lblActivation_Date.AutoSize = True
        Me.lblActivation_Date.BackColor = System.Drawing.Color.Transparent
        Me.lblActivation_Date.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblActivation_Date.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblActivation_Date.Location = New System.Drawing.Point(69, 259)
        Me.lblActivation_Date.Name = "lblActivation_Date"
        Me.lblActivation_Date.Size = New System.Drawing.Size(76, 14)
        Me.lblActivation_Date.TabIndex = 116
        Me.lblActivation_Date.Text = "Act. Date :"
        '
        'lblLicense_KEy
        '
        Me.lblLicense_KEy.AutoSize = True
        Me.lblLicense_KEy.BackColor = System.Drawing.Color.Transparent
        Me.lblLicense_KEy.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLicense_KEy.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblLicense_KEy.Location = New System.Drawing.Point(50, 289)
        Me.lblLicense_KEy.Name = "lblLicense_KEy"
        Me.lblLicense_KEy.Size = New System.Drawing.Size(95, 14)
        Me.lblLicense_KEy.TabIndex = 115
        Me.lblLicense_KEy.Text = "License Key :"
        '
        'lblSerial_Key
        '
        Me.lblSerial_Key.AutoSize = True
        Me.lblSerial_Key.BackColor = System.Drawing.Color.Transparent
        Me.lblSerial_Key.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSerial_Key.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblSerial_Key.Location = New System.Drawing.Point(61, 229)
        Me.lblSerial_Key.Name = "lblSerial_Key"
        Me.lblSerial_Key.Size = New System.Drawing.Size(84, 14)
        Me.lblSerial_Key.TabIndex = 114
        Me.lblSerial_Key.Text = "Serial Key :"
        '
        'lblCPU_Id
        '
        Me.lblCPU_Id.AutoSize = True
        Me.lblCPU_Id.BackColor = System.Drawing.Color.Transparent
        Me.lblCPU_Id.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCPU_Id.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblCPU_Id.Location = New System.Drawing.Point(81, 184)
        Me.lblCPU_Id.Name = "lblCPU_Id"
        Me.lblCPU_Id.Size = New System.Drawing.Size(64, 14)
        Me.lblCPU_Id.TabIndex = 113
        Me.lblCPU_Id.Text = "CPU ID :"
        '
        'lblMotherBord_Id
        '
        Me.lblMotherBord_Id.AutoSize = True
        Me.lblMotherBord_Id.BackColor = System.Drawing.Color.Transparent
        Me.lblMotherBord_Id.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMotherBord_Id.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblMotherBord_Id.Location = New System.Drawing.Point(33, 154)
        Me.lblMotherBord_Id.Name = "lblMotherBord_Id"
        Me.lblMotherBord_Id.Size = New System.Drawing.Size(112, 14)
        Me.lblMotherBord_Id.TabIndex = 112
        Me.lblMotherBord_Id.Text = "Motherbord ID :"
        '
        'lblMAC_Add
        '
        Me.lblMAC_Add.AutoSize = True
        Me.lblMAC_Add.BackColor = System.Drawing.Color.Transparent
        Me.lblMAC_Add.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMAC_Add.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblMAC_Add.Location = New System.Drawing.Point(46, 124)
        Me.lblMAC_Add.Name = "lblMAC_Add"
        Me.lblMAC_Add.Size = New System.Drawing.Size(99, 14)
        Me.lblMAC_Add.TabIndex = 111
        Me.lblMAC_Add.Text = "Mac Address :"
        '
        'Panel1
        '
        Me.Panel1.BackgroundImage = CType(resources.GetObject("Panel1.BackgroundImage"), System.Drawing.Image)
        Me.Panel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel1.Controls.Add(Me.lblHeading)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(445, 48)
        Me.Panel1.TabIndex = 120
        '
        'lblHeading
        '
        Me.lblHeading.BackColor = System.Drawing.Color.Transparent
        Me.lblHeading.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblHeading.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblHeading.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeading.ForeColor = System.Drawing.Color.White
        Me.lblHeading.Location = New System.Drawing.Point(0, 0)
        Me.lblHeading.Name = "lblHeading"
        Me.lblHeading.Size = New System.Drawing.Size(445, 48)
        Me.lblHeading.TabIndex = 47
        Me.lblHeading.Text = "  License Information"
        Me.lblHeading.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlFooter
        '
        Me.pnlFooter.BackColor = System.Drawing.Color.Transparent
        Me.pnlFooter.BackgroundImage = CType(resources.GetObject("pnlFooter.BackgroundImage"), System.Drawing.Image)
        Me.pnlFooter.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnlFooter.Controls.Add(Me.btnClose)
        Me.pnlFooter.Controls.Add(Me.btnBrowse)
        Me.pnlFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFooter.Location = New System.Drawing.Point(0, 378)
        Me.pnlFooter.Name = "pnlFooter"
        Me.pnlFooter.Size = New System.Drawing.Size(445, 43)
        Me.pnlFooter.TabIndex = 121
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.Transparent
        Me.btnClose.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnClose.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnClose.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.Desktop
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Location = New System.Drawing.Point(359, 9)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 28)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "&Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnBrowse
        '
        Me.btnBrowse.BackColor = System.Drawing.Color.Transparent
        Me.btnBrowse.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnBrowse.FlatAppearance.MouseDownBackColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnBrowse.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.Desktop
        Me.btnBrowse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBrowse.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBrowse.ForeColor = System.Drawing.Color.White
        Me.btnBrowse.Location = New System.Drawing.Point(278, 9)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(75, 28)
        Me.btnBrowse.TabIndex = 0
        Me.btnBrowse.Text = "&Export"
        Me.btnBrowse.UseVisualStyleBackColor = False
        '
        'txtCompany_Name
        '
        Me.txtCompany_Name.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCompany_Name.Location = New System.Drawing.Point(148, 59)
        Me.txtCompany_Name.Name = "txtCompany_Name"
        Me.txtCompany_Name.ReadOnly = True
        Me.txtCompany_Name.Size = New System.Drawing.Size(283, 24)
        Me.txtCompany_Name.TabIndex = 122
        '
        'txtHDD_No
        '
        Me.txtHDD_No.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHDD_No.Location = New System.Drawing.Point(148, 89)
        Me.txtHDD_No.Name = "txtHDD_No"
        Me.txtHDD_No.ReadOnly = True
        Me.txtHDD_No.Size = New System.Drawing.Size(283, 24)
        Me.txtHDD_No.TabIndex = 123
        '
        'txtMotherbord_Id
        '
        Me.txtMotherbord_Id.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMotherbord_Id.Location = New System.Drawing.Point(148, 149)
        Me.txtMotherbord_Id.Name = "txtMotherbord_Id"
        Me.txtMotherbord_Id.ReadOnly = True
        Me.txtMotherbord_Id.Size = New System.Drawing.Size(283, 24)
        Me.txtMotherbord_Id.TabIndex = 125
        '
        'txtMac_Add
        '
        Me.txtMac_Add.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMac_Add.Location = New System.Drawing.Point(148, 119)
        Me.txtMac_Add.Name = "txtMac_Add"
        Me.txtMac_Add.ReadOnly = True
        Me.txtMac_Add.Size = New System.Drawing.Size(283, 24)
        Me.txtMac_Add.TabIndex = 124
        '
        'txtSerial_Key
        '
        Me.txtSerial_Key.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSerial_Key.Location = New System.Drawing.Point(148, 224)
        Me.txtSerial_Key.Name = "txtSerial_Key"
        Me.txtSerial_Key.ReadOnly = True
        Me.txtSerial_Key.Size = New System.Drawing.Size(283, 24)
        Me.txtSerial_Key.TabIndex = 127
        '
        'txtCPU_Id
        '
        Me.txtCPU_Id.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCPU_Id.Location = New System.Drawing.Point(148, 179)
        Me.txtCPU_Id.Name = "txtCPU_Id"
        Me.txtCPU_Id.ReadOnly = True
        Me.txtCPU_Id.Size = New System.Drawing.Size(283, 24)
        Me.txtCPU_Id.TabIndex = 126
        '
        'txtLicense_Key
        '
        Me.txtLicense_Key.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLicense_Key.Location = New System.Drawing.Point(148, 284)
        Me.txtLicense_Key.Name = "txtLicense_Key"
        Me.txtLicense_Key.ReadOnly = True
        Me.txtLicense_Key.Size = New System.Drawing.Size(283, 24)
        Me.txtLicense_Key.TabIndex = 129
        '
        'txtDate
        '
        Me.txtDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDate.Location = New System.Drawing.Point(148, 254)
        Me.txtDate.Name = "txtDate"
        Me.txtDate.ReadOnly = True
        Me.txtDate.Size = New System.Drawing.Size(283, 24)
        Me.txtDate.TabIndex = 128
        '
        'txtPath
        '
        Me.txtPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPath.Location = New System.Drawing.Point(148, 335)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.ReadOnly = True
        Me.txtPath.Size = New System.Drawing.Size(230, 24)
        Me.txtPath.TabIndex = 130
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(381, 335)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(50, 24)
        Me.Button1.TabIndex = 131
        Me.Button1.Text = "Browse"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'FrmLicense_Info
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(445, 421)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.txtPath)
        Me.Controls.Add(Me.txtLicense_Key)
        Me.Controls.Add(Me.txtDate)
        Me.Controls.Add(Me.txtSerial_Key)
        Me.Controls.Add(Me.txtCPU_Id)
        Me.Controls.Add(Me.txtMotherbord_Id)
        Me.Controls.Add(Me.txtMac_Add)
        Me.Controls.Add(Me.txtHDD_No)
        Me.Controls.Add(Me.txtCompany_Name)
        Me.Controls.Add(Me.pnlFooter)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblCompany_Name)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblFile)
        Me.Controls.Add(Me.lblActivation_Date)
        Me.Controls.Add(Me.lblLicense_KEy)
        Me.Controls.Add(Me.lblSerial_Key)
        Me.Controls.Add(Me.lblCPU_Id)
        Me.Controls.Add(Me.lblMotherBord_Id)
        Me.Controls.Add(Me.lblMAC_Add)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmLicense_Info"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "License Information"
        Me.Panel1.ResumeLayout(False)
        Me.pnlFooter.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCompany_Name As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents lblActivation_Date As System.Windows.Forms.Label
    Friend WithEvents lblLicense_KEy As System.Windows.Forms.Label
    Friend WithEvents lblSerial_Key As System.Windows.Forms.Label
    Friend WithEvents lblCPU_Id As System.Windows.Forms.Label
    Friend WithEvents lblMotherBord_Id As System.Windows.Forms.Label
    Friend WithEvents lblMAC_Add As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblHeading As System.Windows.Forms.Label
    Friend WithEvents pnlFooter As System.Windows.Forms.Panel
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents txtCompany_Name As System.Windows.Forms.TextBox
    Friend WithEvents txtHDD_No As System.Windows.Forms.TextBox
    Friend WithEvents txtMotherbord_Id As System.Windows.Forms.TextBox
    Friend WithEvents txtMac_Add As System.Windows.Forms.TextBox
    Friend WithEvents txtSerial_Key As System.Windows.Forms.TextBox
    Friend WithEvents txtCPU_Id As System.Windows.Forms.TextBox
    Friend WithEvents txtLicense_Key As System.Windows.Forms.TextBox
    Friend WithEvents txtDate As System.Windows.Forms.TextBox
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
