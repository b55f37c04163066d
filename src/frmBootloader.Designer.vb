<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBootloader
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBootloader))
		Me.Cmd_EEPROM = New System.Windows.Forms.Button()
		Me.Cmd_FLASH = New System.Windows.Forms.Button()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Cmd_RAM = New System.Windows.Forms.Button()
		Me.lbl_update = New System.Windows.Forms.TextBox()
		Me.Cmd_Help = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'Cmd_EEPROM
		'
		Me.Cmd_EEPROM.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Cmd_EEPROM.Location = New System.Drawing.Point(6, 233)
		Me.Cmd_EEPROM.Name = "Cmd_EEPROM"
		Me.Cmd_EEPROM.Size = New System.Drawing.Size(82, 23)
		Me.Cmd_EEPROM.TabIndex = 0
		Me.Cmd_EEPROM.Text = "I2C EEPROM"
		Me.Cmd_EEPROM.UseVisualStyleBackColor = False
		'
		'Cmd_FLASH
		'
		Me.Cmd_FLASH.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Cmd_FLASH.Location = New System.Drawing.Point(6, 262)
		Me.Cmd_FLASH.Name = "Cmd_FLASH"
		Me.Cmd_FLASH.Size = New System.Drawing.Size(82, 23)
		Me.Cmd_FLASH.TabIndex = 1
		Me.Cmd_FLASH.Text = "SPI Flash"
		Me.Cmd_FLASH.UseVisualStyleBackColor = False
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.Location = New System.Drawing.Point(6, 217)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(86, 13)
		Me.Label1.TabIndex = 2
		Me.Label1.Text = "Program location"
		'
		'Cmd_RAM
		'
		Me.Cmd_RAM.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Cmd_RAM.Location = New System.Drawing.Point(6, 291)
		Me.Cmd_RAM.Name = "Cmd_RAM"
		Me.Cmd_RAM.Size = New System.Drawing.Size(82, 23)
		Me.Cmd_RAM.TabIndex = 3
		Me.Cmd_RAM.Text = "RAM"
		Me.Cmd_RAM.UseVisualStyleBackColor = False
		'
		'lbl_update
		'
		Me.lbl_update.BackColor = System.Drawing.SystemColors.Control
		Me.lbl_update.Enabled = False
		Me.lbl_update.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lbl_update.Location = New System.Drawing.Point(6, 12)
		Me.lbl_update.Multiline = True
		Me.lbl_update.Name = "lbl_update"
		Me.lbl_update.Size = New System.Drawing.Size(247, 199)
		Me.lbl_update.TabIndex = 4
		'
		'Cmd_Help
		'
		Me.Cmd_Help.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Cmd_Help.Location = New System.Drawing.Point(171, 233)
		Me.Cmd_Help.Name = "Cmd_Help"
		Me.Cmd_Help.Size = New System.Drawing.Size(82, 23)
		Me.Cmd_Help.TabIndex = 5
		Me.Cmd_Help.Text = "Help"
		Me.Cmd_Help.UseVisualStyleBackColor = False
		'
		'frmBootloader
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.Color.White
		Me.ClientSize = New System.Drawing.Size(259, 318)
		Me.Controls.Add(Me.Cmd_Help)
		Me.Controls.Add(Me.lbl_update)
		Me.Controls.Add(Me.Cmd_RAM)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.Cmd_FLASH)
		Me.Controls.Add(Me.Cmd_EEPROM)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmBootloader"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Bootloader Firmware Tool"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents Cmd_EEPROM As Button
	Friend WithEvents Cmd_FLASH As Button
	Friend WithEvents Label1 As Label
	Friend WithEvents Cmd_RAM As Button
	Friend WithEvents lbl_update As TextBox
	Friend WithEvents Cmd_Help As Button
End Class
