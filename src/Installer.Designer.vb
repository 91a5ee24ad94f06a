<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Installer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Installer))
        Me.GoBtn = New System.Windows.Forms.Button()
        Me.DevicesBox = New System.Windows.Forms.GroupBox()
        Me.refreshdevbtn = New System.Windows.Forms.Button()
        Me.DevicesList = New System.Windows.Forms.ListView()
        Me.DevID = New System.Windows.Forms.ColumnHeader()
        Me.DevNM = New System.Windows.Forms.ColumnHeader()
        Me.InstallTypeBox = New System.Windows.Forms.GroupBox()
        Me.IDEBtn = New System.Windows.Forms.RadioButton()
        Me.UsbBtn = New System.Windows.Forms.RadioButton()
        Me.OSBox = New System.Windows.Forms.GroupBox()
        Me.OSBtn = New System.Windows.Forms.RadioButton()
        Me.UbuntuBtn = New System.Windows.Forms.RadioButton()
        Me.welcomeheaderlbl = New System.Windows.Forms.Label()
        Me.InfoLbl = New System.Windows.Forms.Label()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StatusLbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ProgBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.restoreprogtmr = New System.Windows.Forms.Timer(Me.components)
        Me.IDEBgWrkr = New System.ComponentModel.BackgroundWorker()
        Me.AboutLnk = New System.Windows.Forms.LinkLabel()
        Me.ImgDlWrkr = New System.ComponentModel.BackgroundWorker()
        Me.DonateLnk = New System.Windows.Forms.LinkLabel()
        Me.DevicesBox.SuspendLayout()
        Me.InstallTypeBox.SuspendLayout()
        Me.OSBox.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        Me.GoBtn.Location = New System.Drawing.Point(15, 370)
        Me.GoBtn.Name = "GoBtn"
        Me.GoBtn.Size = New System.Drawing.Size(62, 33)
        Me.GoBtn.TabIndex = 13
        Me.GoBtn.Text = "Go >>"
        Me.GoBtn.UseVisualStyleBackColor = True
        Me.DevicesBox.Controls.Add(Me.refreshdevbtn)
        Me.DevicesBox.Controls.Add(Me.DevicesList)
        Me.DevicesBox.Location = New System.Drawing.Point(15, 223)
        Me.DevicesBox.Name = "DevicesBox"
        Me.DevicesBox.Size = New System.Drawing.Size(403, 141)
        Me.DevicesBox.TabIndex = 12
        Me.DevicesBox.TabStop = False
        Me.DevicesBox.Text = "Devices"
        Me.refreshdevbtn.Location = New System.Drawing.Point(310, 114)
        Me.refreshdevbtn.Name = "refreshdevbtn"
        Me.refreshdevbtn.Size = New System.Drawing.Size(87, 20)
        Me.refreshdevbtn.TabIndex = 1
        Me.refreshdevbtn.Text = "refresh"
        Me.refreshdevbtn.UseVisualStyleBackColor = True
        Me.DevicesList.CheckBoxes = True
        Me.DevicesList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.DevID, Me.DevNM})
        Me.DevicesList.GridLines = True
        Me.DevicesList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.DevicesList.Location = New System.Drawing.Point(9, 19)
        Me.DevicesList.Name = "DevicesList"
        Me.DevicesList.Size = New System.Drawing.Size(388, 88)
        Me.DevicesList.TabIndex = 0
        Me.DevicesList.UseCompatibleStateImageBehavior = False
        Me.DevicesList.View = System.Windows.Forms.View.Details
        Me.DevID.Text = "ID"
        Me.DevID.Width = 89
        Me.DevNM.Text = "Device Name"
        Me.DevNM.Width = 194
        Me.InstallTypeBox.Controls.Add(Me.IDEBtn)
        Me.InstallTypeBox.Controls.Add(Me.UsbBtn)
        Me.InstallTypeBox.Location = New System.Drawing.Point(15, 171)
        Me.InstallTypeBox.Name = "InstallTypeBox"
        Me.InstallTypeBox.Size = New System.Drawing.Size(403, 46)
        Me.InstallTypeBox.TabIndex = 11
        Me.InstallTypeBox.TabStop = False
        Me.InstallTypeBox.Text = "Installation Method"
        Me.IDEBtn.AutoSize = True
        Me.IDEBtn.Location = New System.Drawing.Point(153, 19)
        Me.IDEBtn.Name = "IDEBtn"
        Me.IDEBtn.Size = New System.Drawing.Size(114, 17)
        Me.IDEBtn.TabIndex = 1
        Me.IDEBtn.TabStop = True
        Me.IDEBtn.Text = "Internal Hard Drive"
        Me.IDEBtn.UseVisualStyleBackColor = True
        Me.UsbBtn.AutoSize = True
        Me.UsbBtn.Checked = True
        Me.UsbBtn.Location = New System.Drawing.Point(9, 19)
        Me.UsbBtn.Name = "UsbBtn"
        Me.UsbBtn.Size = New System.Drawing.Size(75, 17)
        Me.UsbBtn.TabIndex = 0
        Me.UsbBtn.TabStop = True
        Me.UsbBtn.Text = "USB Drive"
        Me.UsbBtn.UseVisualStyleBackColor = True
        Me.OSBox.Controls.Add(Me.OSBtn)
        Me.OSBox.Controls.Add(Me.UbuntuBtn)
        Me.OSBox.Location = New System.Drawing.Point(15, 120)
        Me.OSBox.Name = "OSBox"
        Me.OSBox.Size = New System.Drawing.Size(403, 45)
        Me.OSBox.TabIndex = 10
        Me.OSBox.TabStop = False
        Me.OSBox.Text = "Distribution"
        Me.OSBtn.AutoSize = True
        Me.OSBtn.Location = New System.Drawing.Point(153, 19)
        Me.OSBtn.Name = "OSBtn"
        Me.OSBtn.Size = New System.Drawing.Size(104, 17)
        Me.OSBtn.TabIndex = 7
        Me.OSBtn.Text = "Native Apple OS"
        Me.OSBtn.UseVisualStyleBackColor = True
        Me.UbuntuBtn.AutoSize = True
        Me.UbuntuBtn.Checked = True
        Me.UbuntuBtn.Location = New System.Drawing.Point(7, 19)
        Me.UbuntuBtn.Name = "UbuntuBtn"
        Me.UbuntuBtn.Size = New System.Drawing.Size(87, 17)
        Me.UbuntuBtn.TabIndex = 6
        Me.UbuntuBtn.TabStop = True
        Me.UbuntuBtn.Text = "Ubuntu 8.0.4"
        Me.UbuntuBtn.UseVisualStyleBackColor = True
        Me.welcomeheaderlbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.welcomeheaderlbl.Location = New System.Drawing.Point(11, 11)
        Me.welcomeheaderlbl.Name = "welcomeheaderlbl"
        Me.welcomeheaderlbl.Size = New System.Drawing.Size(96, 24)
        Me.welcomeheaderlbl.TabIndex = 9
        Me.welcomeheaderlbl.Text = "Welcome"
        Me.InfoLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InfoLbl.Location = New System.Drawing.Point(12, 46)
        Me.InfoLbl.Name = "InfoLbl"
        Me.InfoLbl.Size = New System.Drawing.Size(425, 71)
        Me.InfoLbl.TabIndex = 8
        Me.InfoLbl.Text = resources.GetString("InfoLbl.Text")
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLbl, Me.ProgBar})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 406)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(439, 22)
        Me.StatusStrip.TabIndex = 7
        Me.StatusStrip.Text = "statusStrip1"
        Me.StatusLbl.Name = "StatusLbl"
        Me.StatusLbl.Size = New System.Drawing.Size(39, 17)
        Me.StatusLbl.Text = "Ready"
        Me.ProgBar.Name = "ProgBar"
        Me.ProgBar.Size = New System.Drawing.Size(100, 16)
        Me.restoreprogtmr.Interval = 5000
        Me.AboutLnk.AutoSize = True
        Me.AboutLnk.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AboutLnk.Location = New System.Drawing.Point(392, 372)
        Me.AboutLnk.Name = "AboutLnk"
        Me.AboutLnk.Size = New System.Drawing.Size(20, 24)
        Me.AboutLnk.TabIndex = 15
        Me.AboutLnk.TabStop = True
        Me.AboutLnk.Text = "?"
        Me.DonateLnk.AutoSize = True
        Me.DonateLnk.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DonateLnk.Location = New System.Drawing.Point(316, 372)
        Me.DonateLnk.Name = "DonateLnk"
        Me.DonateLnk.Size = New System.Drawing.Size(70, 24)
        Me.DonateLnk.TabIndex = 16
        Me.DonateLnk.TabStop = True
        Me.DonateLnk.Text = "Donate"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(439, 428)
        Me.Controls.Add(Me.DonateLnk)
        Me.Controls.Add(Me.AboutLnk)
        Me.Controls.Add(Me.GoBtn)
        Me.Controls.Add(Me.DevicesBox)
        Me.Controls.Add(Me.InstallTypeBox)
        Me.Controls.Add(Me.OSBox)
        Me.Controls.Add(Me.welcomeheaderlbl)
        Me.Controls.Add(Me.InfoLbl)
        Me.Controls.Add(Me.StatusStrip)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Installer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "CrystalHD Linux for AppleTV Installer"
        Me.DevicesBox.ResumeLayout(False)
        Me.InstallTypeBox.ResumeLayout(False)
        Me.InstallTypeBox.PerformLayout()
        Me.OSBox.ResumeLayout(False)
        Me.OSBox.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents GoBtn As System.Windows.Forms.Button
    Private WithEvents DevicesBox As System.Windows.Forms.GroupBox
    Private WithEvents refreshdevbtn As System.Windows.Forms.Button
    Private WithEvents DevicesList As System.Windows.Forms.ListView
    Private WithEvents DevID As System.Windows.Forms.ColumnHeader
    Private WithEvents DevNM As System.Windows.Forms.ColumnHeader
    Private WithEvents InstallTypeBox As System.Windows.Forms.GroupBox
    Private WithEvents IDEBtn As System.Windows.Forms.RadioButton
    Private WithEvents UsbBtn As System.Windows.Forms.RadioButton
    Private WithEvents OSBox As System.Windows.Forms.GroupBox
    Private WithEvents OSBtn As System.Windows.Forms.RadioButton
    Private WithEvents UbuntuBtn As System.Windows.Forms.RadioButton
    Private WithEvents welcomeheaderlbl As System.Windows.Forms.Label
    Private WithEvents InfoLbl As System.Windows.Forms.Label
    Private WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Private WithEvents StatusLbl As System.Windows.Forms.ToolStripStatusLabel
    Private WithEvents ProgBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents restoreprogtmr As System.Windows.Forms.Timer
    Friend WithEvents IDEBgWrkr As System.ComponentModel.BackgroundWorker
    Friend WithEvents AboutLnk As System.Windows.Forms.LinkLabel
    Friend WithEvents ImgDlWrkr As System.ComponentModel.BackgroundWorker
    Friend WithEvents DonateLnk As System.Windows.Forms.LinkLabel
End Class
