<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.lbl_update = New System.Windows.Forms.TextBox()
        Me.lbl_rev = New System.Windows.Forms.Label()
        Me.GB_FW_Upgrade = New System.Windows.Forms.GroupBox()
        Me.Cmd_SystCheck = New System.Windows.Forms.Button()
        Me.Cmd_Upgrade = New System.Windows.Forms.Button()
        Me.Cmd_Clear_lbl_update = New System.Windows.Forms.Button()
        Me.Cmd_FindDUT = New System.Windows.Forms.Button()
        Me.ListBox_DUT = New System.Windows.Forms.ListBox()
        Me.Cmd_GenByte = New System.Windows.Forms.Button()
        Me.Cmd_GenFiles = New System.Windows.Forms.Button()
        Me.GB_Developer = New System.Windows.Forms.GroupBox()
        Me.Cmd_EraseFW = New System.Windows.Forms.Button()
        Me.Cmd_RST = New System.Windows.Forms.Button()
        Me.CB_BootloaderMode = New System.Windows.Forms.CheckBox()
        Me.Cmd_Help = New System.Windows.Forms.Button()
        Me.GB_FW_Upgrade.SuspendLayout()
        Me.GB_Developer.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbl_update
        '
        Me.lbl_update.BackColor = System.Drawing.SystemColors.Control
        Me.lbl_update.Enabled = False
        Me.lbl_update.Location = New System.Drawing.Point(283, 27)
        Me.lbl_update.Multiline = True
        Me.lbl_update.Name = "lbl_update"
        Me.lbl_update.Size = New System.Drawing.Size(247, 199)
        Me.lbl_update.TabIndex = 1
        '
        'lbl_rev
        '
        Me.lbl_rev.AutoSize = True
        Me.lbl_rev.Location = New System.Drawing.Point(9, 239)
        Me.lbl_rev.Name = "lbl_rev"
        Me.lbl_rev.Size = New System.Drawing.Size(150, 13)
        Me.lbl_rev.TabIndex = 2
        Me.lbl_rev.Text = "Update: 12th November 2025"
        '
        'GB_FW_Upgrade
        '
        Me.GB_FW_Upgrade.Controls.Add(Me.Cmd_SystCheck)
        Me.GB_FW_Upgrade.Controls.Add(Me.Cmd_Upgrade)
        Me.GB_FW_Upgrade.Location = New System.Drawing.Point(536, 20)
        Me.GB_FW_Upgrade.Name = "GB_FW_Upgrade"
        Me.GB_FW_Upgrade.Size = New System.Drawing.Size(88, 83)
        Me.GB_FW_Upgrade.TabIndex = 74
        Me.GB_FW_Upgrade.TabStop = False
        Me.GB_FW_Upgrade.Text = "Firmware"
        '
        'Cmd_SystCheck
        '
        Me.Cmd_SystCheck.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Cmd_SystCheck.Location = New System.Drawing.Point(6, 49)
        Me.Cmd_SystCheck.Name = "Cmd_SystCheck"
        Me.Cmd_SystCheck.Size = New System.Drawing.Size(75, 23)
        Me.Cmd_SystCheck.TabIndex = 111
        Me.Cmd_SystCheck.Text = "Syst Check"
        Me.Cmd_SystCheck.UseVisualStyleBackColor = False
        '
        'Cmd_Upgrade
        '
        Me.Cmd_Upgrade.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Cmd_Upgrade.Location = New System.Drawing.Point(6, 20)
        Me.Cmd_Upgrade.Name = "Cmd_Upgrade"
        Me.Cmd_Upgrade.Size = New System.Drawing.Size(75, 23)
        Me.Cmd_Upgrade.TabIndex = 13
        Me.Cmd_Upgrade.Text = "Upgrade"
        Me.Cmd_Upgrade.UseVisualStyleBackColor = False
        '
        'Cmd_Clear_lbl_update
        '
        Me.Cmd_Clear_lbl_update.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Cmd_Clear_lbl_update.Location = New System.Drawing.Point(283, 232)
        Me.Cmd_Clear_lbl_update.Name = "Cmd_Clear_lbl_update"
        Me.Cmd_Clear_lbl_update.Size = New System.Drawing.Size(75, 23)
        Me.Cmd_Clear_lbl_update.TabIndex = 69
        Me.Cmd_Clear_lbl_update.Text = "Clear"
        Me.Cmd_Clear_lbl_update.UseVisualStyleBackColor = False
        '
        'Cmd_FindDUT
        '
        Me.Cmd_FindDUT.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Cmd_FindDUT.Location = New System.Drawing.Point(202, 232)
        Me.Cmd_FindDUT.Name = "Cmd_FindDUT"
        Me.Cmd_FindDUT.Size = New System.Drawing.Size(75, 23)
        Me.Cmd_FindDUT.TabIndex = 70
        Me.Cmd_FindDUT.Text = "Find"
        Me.Cmd_FindDUT.UseVisualStyleBackColor = False
        '
        'ListBox_DUT
        '
        Me.ListBox_DUT.FormattingEnabled = True
        Me.ListBox_DUT.Location = New System.Drawing.Point(12, 27)
        Me.ListBox_DUT.Name = "ListBox_DUT"
        Me.ListBox_DUT.ScrollAlwaysVisible = True
        Me.ListBox_DUT.Size = New System.Drawing.Size(265, 199)
        Me.ListBox_DUT.TabIndex = 72
        '
        'Cmd_GenByte
        '
        Me.Cmd_GenByte.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Cmd_GenByte.Location = New System.Drawing.Point(6, 20)
        Me.Cmd_GenByte.Name = "Cmd_GenByte"
        Me.Cmd_GenByte.Size = New System.Drawing.Size(75, 23)
        Me.Cmd_GenByte.TabIndex = 221
        Me.Cmd_GenByte.Text = "Gen Byte"
        Me.Cmd_GenByte.UseVisualStyleBackColor = False
        '
        'Cmd_GenFiles
        '
        Me.Cmd_GenFiles.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Cmd_GenFiles.Location = New System.Drawing.Point(6, 49)
        Me.Cmd_GenFiles.Name = "Cmd_GenFiles"
        Me.Cmd_GenFiles.Size = New System.Drawing.Size(75, 23)
        Me.Cmd_GenFiles.TabIndex = 222
        Me.Cmd_GenFiles.Text = "Gen Files"
        Me.Cmd_GenFiles.UseVisualStyleBackColor = False
        '
        'GB_Developer
        '
        Me.GB_Developer.Controls.Add(Me.Cmd_EraseFW)
        Me.GB_Developer.Controls.Add(Me.Cmd_RST)
        Me.GB_Developer.Controls.Add(Me.Cmd_GenByte)
        Me.GB_Developer.Controls.Add(Me.Cmd_GenFiles)
        Me.GB_Developer.Location = New System.Drawing.Point(536, 109)
        Me.GB_Developer.Name = "GB_Developer"
        Me.GB_Developer.Size = New System.Drawing.Size(88, 142)
        Me.GB_Developer.TabIndex = 111
        Me.GB_Developer.TabStop = False
        Me.GB_Developer.Text = "Developer"
        '
        'Cmd_EraseFW
        '
        Me.Cmd_EraseFW.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Cmd_EraseFW.Location = New System.Drawing.Point(7, 107)
        Me.Cmd_EraseFW.Name = "Cmd_EraseFW"
        Me.Cmd_EraseFW.Size = New System.Drawing.Size(75, 23)
        Me.Cmd_EraseFW.TabIndex = 224
        Me.Cmd_EraseFW.Text = "Erase FW"
        Me.Cmd_EraseFW.UseVisualStyleBackColor = False
        '
        'Cmd_RST
        '
        Me.Cmd_RST.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Cmd_RST.Location = New System.Drawing.Point(6, 78)
        Me.Cmd_RST.Name = "Cmd_RST"
        Me.Cmd_RST.Size = New System.Drawing.Size(75, 23)
        Me.Cmd_RST.TabIndex = 223
        Me.Cmd_RST.Text = "*RST"
        Me.Cmd_RST.UseVisualStyleBackColor = False
        '
        'CB_BootloaderMode
        '
        Me.CB_BootloaderMode.AutoSize = True
        Me.CB_BootloaderMode.Location = New System.Drawing.Point(283, 4)
        Me.CB_BootloaderMode.Name = "CB_BootloaderMode"
        Me.CB_BootloaderMode.Size = New System.Drawing.Size(107, 17)
        Me.CB_BootloaderMode.TabIndex = 220
        Me.CB_BootloaderMode.Text = "Application Mode"
        Me.CB_BootloaderMode.UseVisualStyleBackColor = True
        '
        'Cmd_Help
        '
        Me.Cmd_Help.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Cmd_Help.Location = New System.Drawing.Point(364, 232)
        Me.Cmd_Help.Name = "Cmd_Help"
        Me.Cmd_Help.Size = New System.Drawing.Size(75, 23)
        Me.Cmd_Help.TabIndex = 221
        Me.Cmd_Help.Text = "Help"
        Me.Cmd_Help.UseVisualStyleBackColor = False
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(630, 260)
        Me.Controls.Add(Me.Cmd_Help)
        Me.Controls.Add(Me.CB_BootloaderMode)
        Me.Controls.Add(Me.GB_Developer)
        Me.Controls.Add(Me.ListBox_DUT)
        Me.Controls.Add(Me.GB_FW_Upgrade)
        Me.Controls.Add(Me.Cmd_FindDUT)
        Me.Controls.Add(Me.Cmd_Clear_lbl_update)
        Me.Controls.Add(Me.lbl_rev)
        Me.Controls.Add(Me.lbl_update)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "USBTMC Test Accessories Firmware Tool"
        Me.GB_FW_Upgrade.ResumeLayout(False)
        Me.GB_Developer.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl_update As System.Windows.Forms.TextBox
    Friend WithEvents lbl_rev As System.Windows.Forms.Label
    Friend WithEvents Cmd_Upgrade As System.Windows.Forms.Button
    Friend WithEvents Cmd_Clear_lbl_update As System.Windows.Forms.Button
    Friend WithEvents Cmd_FindDUT As System.Windows.Forms.Button
    Friend WithEvents ListBox_DUT As System.Windows.Forms.ListBox
    Friend WithEvents GB_FW_Upgrade As System.Windows.Forms.GroupBox
    Friend WithEvents Cmd_GenByte As System.Windows.Forms.Button
    Friend WithEvents Cmd_GenFiles As System.Windows.Forms.Button
    Friend WithEvents GB_Developer As System.Windows.Forms.GroupBox
    Friend WithEvents Cmd_SystCheck As System.Windows.Forms.Button
    Friend WithEvents CB_BootloaderMode As System.Windows.Forms.CheckBox
    Friend WithEvents Cmd_RST As System.Windows.Forms.Button
    Friend WithEvents Cmd_Help As System.Windows.Forms.Button
    Friend WithEvents Cmd_EraseFW As System.Windows.Forms.Button
End Class
