Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmVideo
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
        Dim resources As ComponentResourceManager = New ComponentResourceManager(GetType(FrmVideo))
        Me.btnDevice = New System.Windows.Forms.Button
        Me.PicPhoto = New System.Windows.Forms.PictureBox
        Me.btnStop = New System.Windows.Forms.Button
        Me.btnStart = New System.Windows.Forms.Button
        Me.btnCapture_Photo = New System.Windows.Forms.Button
        Me.PicVideoBoard = New System.Windows.Forms.Panel
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnClear = New System.Windows.Forms.Button
        Me.pnlFooter = New System.Windows.Forms.Panel
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnClear_OLD_Device_Data = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.lbl2 = New System.Windows.Forms.Label
        Me.btnSave_Photo = New System.Windows.Forms.Button
        Me.chk_Use_Photo_Save_Path = New System.Windows.Forms.CheckBox
        Me.lbl1 = New System.Windows.Forms.Label
        Me.txt_Path = New System.Windows.Forms.TextBox
        Me.btnCCTV_Browse = New System.Windows.Forms.Button
        Me.lblOther_Setting = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblPhoto_Path = New System.Windows.Forms.Label
        Me.lblDEvice_Setting = New System.Windows.Forms.Label
        CType(Me.PicPhoto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFooter.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnDevice
        '
        Me.btnDevice.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDevice.Location = New System.Drawing.Point(15, 45)
        Me.btnDevice.Name = "btnDevice"
        Me.btnDevice.Size = New System.Drawing.Size(210, 30)
        Me.btnDevice.TabIndex = 2
        Me.btnDevice.Text = "Device/Property Setting"
        '
        'PicPhoto
        '
        Me.PicPhoto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicPhoto.Location = New System.Drawing.Point(525, 4)
        Me.PicPhoto.Name = "PicPhoto"
        Me.PicPhoto.Size = New System.Drawing.Size(450, 450)
        Me.PicPhoto.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicPhoto.TabIndex = 9
        Me.PicPhoto.TabStop = False
        '
        'btnStop
        '
        Me.btnStop.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnStop.Location = New System.Drawing.Point(73, 4)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(64, 23)
        Me.btnStop.TabIndex = 1
        Me.btnStop.Text = "Stop"
        '
        'btnStart
        '
        Me.btnStart.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnStart.Location = New System.Drawing.Point(3, 4)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(64, 23)
        Me.btnStart.TabIndex = 0
        Me.btnStart.Text = "Start"
        '
        'btnCapture_Photo
        '
        Me.btnCapture_Photo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCapture_Photo.Location = New System.Drawing.Point(332, 4)
        Me.btnCapture_Photo.Name = "btnCapture_Photo"
        Me.btnCapture_Photo.Size = New System.Drawing.Size(81, 23)
        Me.btnCapture_Photo.TabIndex = 3
        Me.btnCapture_Photo.Text = "&Photo"
        '
        'PicVideoBoard
        '
        Me.PicVideoBoard.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicVideoBoard.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PicVideoBoard.Location = New System.Drawing.Point(3, 3)
        Me.PicVideoBoard.Name = "PicVideoBoard"
        Me.PicVideoBoard.Size = New System.Drawing.Size(508, 444)
        Me.PicVideoBoard.TabIndex = 0
        '
        'btnClose
        '
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClose.Location = New System.Drawing.Point(143, 4)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(64, 23)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "Close"
        '
        'btnSave
        '
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSave.Location = New System.Drawing.Point(419, 4)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(88, 23)
        Me.btnSave.TabIndex = 4
        Me.btnSave.Text = "&Save"
        '
        'btnClear
        '
        Me.btnClear.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClear.Location = New System.Drawing.Point(755, 4)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(75, 23)
        Me.btnClear.TabIndex = 5
        Me.btnClear.Text = "Clear"
        '
        'pnlFooter
        '
        Me.pnlFooter.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.pnlFooter.BackgroundImage = CType(resources.GetObject("pnlFooter.BackgroundImage"), System.Drawing.Image)
        Me.pnlFooter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlFooter.Controls.Add(Me.btnCapture_Photo)
        Me.pnlFooter.Controls.Add(Me.btnClear)
        Me.pnlFooter.Controls.Add(Me.btnStart)
        Me.pnlFooter.Controls.Add(Me.btnSave)
        Me.pnlFooter.Controls.Add(Me.btnStop)
        Me.pnlFooter.Controls.Add(Me.btnClose)
        Me.pnlFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFooter.Location = New System.Drawing.Point(0, 480)
        Me.pnlFooter.Name = "pnlFooter"
        Me.pnlFooter.Size = New System.Drawing.Size(520, 32)
        Me.pnlFooter.TabIndex = 1
        '
        'TabControl1
        '
        Me.TabControl1.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(-3, -3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(522, 479)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.PicVideoBoard)
        Me.TabPage1.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPage1.Location = New System.Drawing.Point(4, 4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(514, 450)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Photo"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Panel1)
        Me.TabPage2.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPage2.Location = New System.Drawing.Point(4, 4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(514, 450)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Setting"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.btnClear_OLD_Device_Data)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.lbl2)
        Me.Panel1.Controls.Add(Me.btnSave_Photo)
        Me.Panel1.Controls.Add(Me.chk_Use_Photo_Save_Path)
        Me.Panel1.Controls.Add(Me.lbl1)
        Me.Panel1.Controls.Add(Me.txt_Path)
        Me.Panel1.Controls.Add(Me.btnCCTV_Browse)
        Me.Panel1.Controls.Add(Me.lblOther_Setting)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.lblPhoto_Path)
        Me.Panel1.Controls.Add(Me.lblDEvice_Setting)
        Me.Panel1.Controls.Add(Me.btnDevice)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(508, 444)
        Me.Panel1.TabIndex = 0
        '
        'btnClear_OLD_Device_Data
        '
        Me.btnClear_OLD_Device_Data.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClear_OLD_Device_Data.Location = New System.Drawing.Point(231, 45)
        Me.btnClear_OLD_Device_Data.Name = "btnClear_OLD_Device_Data"
        Me.btnClear_OLD_Device_Data.Size = New System.Drawing.Size(210, 30)
        Me.btnClear_OLD_Device_Data.TabIndex = 13
        Me.btnClear_OLD_Device_Data.Text = "Clear OLD Device Setting"
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Location = New System.Drawing.Point(18, 266)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(401, 1)
        Me.Label3.TabIndex = 10
        '
        'lbl2
        '
        Me.lbl2.AutoSize = True
        Me.lbl2.Font = New System.Drawing.Font("Courier New", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lbl2.Location = New System.Drawing.Point(15, 292)
        Me.lbl2.Name = "lbl2"
        Me.lbl2.Size = New System.Drawing.Size(71, 17)
        Me.lbl2.TabIndex = 12
        Me.lbl2.Text = "Contact"
        '
        'btnSave_Photo
        '
        Me.btnSave_Photo.Location = New System.Drawing.Point(343, 218)
        Me.btnSave_Photo.Name = "btnSave_Photo"
        Me.btnSave_Photo.Size = New System.Drawing.Size(83, 23)
        Me.btnSave_Photo.TabIndex = 9
        Me.btnSave_Photo.Text = "Save"
        Me.btnSave_Photo.UseVisualStyleBackColor = True
        '
        'chk_Use_Photo_Save_Path
        '
        Me.chk_Use_Photo_Save_Path.AutoSize = True
        Me.chk_Use_Photo_Save_Path.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_Use_Photo_Save_Path.Location = New System.Drawing.Point(180, 167)
        Me.chk_Use_Photo_Save_Path.Name = "chk_Use_Photo_Save_Path"
        Me.chk_Use_Photo_Save_Path.Size = New System.Drawing.Size(211, 20)
        Me.chk_Use_Photo_Save_Path.TabIndex = 6
        Me.chk_Use_Photo_Save_Path.Text = "Use Path For Photo Save"
        Me.chk_Use_Photo_Save_Path.UseVisualStyleBackColor = True
        '
        'lbl1
        '
        Me.lbl1.AutoSize = True
        Me.lbl1.Font = New System.Drawing.Font("Courier New", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl1.ForeColor = System.Drawing.Color.Blue
        Me.lbl1.Location = New System.Drawing.Point(14, 269)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(166, 23)
        Me.lbl1.TabIndex = 11
        Me.lbl1.Text = "Provide By :"
        '
        'txt_Path
        '
        Me.txt_Path.Location = New System.Drawing.Point(16, 190)
        Me.txt_Path.Name = "txt_Path"
        Me.txt_Path.Size = New System.Drawing.Size(321, 22)
        Me.txt_Path.TabIndex = 7
        '
        'btnCCTV_Browse
        '
        Me.btnCCTV_Browse.Location = New System.Drawing.Point(343, 189)
        Me.btnCCTV_Browse.Name = "btnCCTV_Browse"
        Me.btnCCTV_Browse.Size = New System.Drawing.Size(83, 23)
        Me.btnCCTV_Browse.TabIndex = 8
        Me.btnCCTV_Browse.Text = "Browse"
        Me.btnCCTV_Browse.UseVisualStyleBackColor = True
        '
        'lblOther_Setting
        '
        Me.lblOther_Setting.AutoSize = True
        Me.lblOther_Setting.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblOther_Setting.Location = New System.Drawing.Point(15, 144)
        Me.lblOther_Setting.Name = "lblOther_Setting"
        Me.lblOther_Setting.Size = New System.Drawing.Size(128, 16)
        Me.lblOther_Setting.TabIndex = 3
        Me.lblOther_Setting.Text = "Other Setting :"
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Location = New System.Drawing.Point(18, 160)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(401, 1)
        Me.Label2.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Location = New System.Drawing.Point(15, 41)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(401, 1)
        Me.Label1.TabIndex = 1
        '
        'lblPhoto_Path
        '
        Me.lblPhoto_Path.AutoSize = True
        Me.lblPhoto_Path.Location = New System.Drawing.Point(13, 171)
        Me.lblPhoto_Path.Name = "lblPhoto_Path"
        Me.lblPhoto_Path.Size = New System.Drawing.Size(152, 16)
        Me.lblPhoto_Path.TabIndex = 5
        Me.lblPhoto_Path.Text = "Photo Save Path :-"
        '
        'lblDEvice_Setting
        '
        Me.lblDEvice_Setting.AutoSize = True
        Me.lblDEvice_Setting.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblDEvice_Setting.Location = New System.Drawing.Point(12, 25)
        Me.lblDEvice_Setting.Name = "lblDEvice_Setting"
        Me.lblDEvice_Setting.Size = New System.Drawing.Size(264, 16)
        Me.lblDEvice_Setting.TabIndex = 0
        Me.lblDEvice_Setting.Text = "Click on Camera Device Setting :"
        '
        'FrmVideo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(980, 512)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.pnlFooter)
        Me.Controls.Add(Me.PicPhoto)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FrmVideo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Live Video"
        CType(Me.PicPhoto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFooter.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnDevice As System.Windows.Forms.Button
    Friend WithEvents PicPhoto As System.Windows.Forms.PictureBox
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents btnCapture_Photo As System.Windows.Forms.Button
    Friend WithEvents PicVideoBoard As System.Windows.Forms.Panel
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents pnlFooter As System.Windows.Forms.Panel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblPhoto_Path As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblDEvice_Setting As System.Windows.Forms.Label
    Friend WithEvents lblOther_Setting As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txt_Path As System.Windows.Forms.TextBox
    Friend WithEvents btnCCTV_Browse As System.Windows.Forms.Button
    Friend WithEvents chk_Use_Photo_Save_Path As System.Windows.Forms.CheckBox
    Friend WithEvents btnSave_Photo As System.Windows.Forms.Button
    Friend WithEvents lbl2 As System.Windows.Forms.Label
    Friend WithEvents lbl1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnClear_OLD_Device_Data As System.Windows.Forms.Button
End Class
