''' <summary>
''' Loads a firmware image to a chosen target (EEPROM, FLASH or RAM) through a console program. Each
''' button sets the shared target and timing state, then calls BL_Common. BL_Common locks the
''' buttons, runs the load, unlocks them, asks for bootloader status, then hides this form. A user
''' close hides the form and returns to frmMain.
''' </summary>
Public Class frmBootloader
    Private Sub frmBootloader_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only a user close is turned into hiding; other close reasons go ahead normally.
        If e.CloseReason = CloseReason.UserClosing Then
            Me.Visible = False
            frmMain.Visible = True
            frmMain.lbl_update.ScrollToCaret()
            frmMain.Cmd_FindDUT.Select()
        End If
    End Sub

    Private Sub BL_Common()
        Comm_Btn_Ctrl(False)
        ' This is reset first so that it only turns True after this run's Run_cyfwprog returns.
        programming_time_ready = False
        exit_immediate = False

        If target_device <> "RAM" Then
            ' Parallel.Invoke blocks until both actions finish, so the buttons come back only
            ' after the load ends.
            Parallel.Invoke(AddressOf frmMain.ThreadProcSafe, AddressOf Run_cyfwprog)
        Else
            Run_cyfwprog()
        End If

        Comm_Btn_Ctrl(True)
        frmMain.Visible = True
        frmMain.lbl_update.ScrollToCaret()
        RunConsoleProgram(ConsoleProgramLocation, "BL_STATUS?")

        ' A case-insensitive "True" anywhere in latest_info, for example "TRUE", asks for a cable
        ' reconnect; otherwise the bootloader-mode box is cleared.
        If InStr(UCase(latest_info), UCase("True"), CompareMethod.Text) > 0 Then
            Common_Update("Please disconnect and reconnect USB cable.")
        Else
            frmMain.CB_BootloaderMode.Checked = False
        End If

        Me.Visible = False
    End Sub
    Private Sub Run_cyfwprog()
        ' For example, the FLASH button sends "FW_LOAD,FLASH," followed by the image path.
        RunConsoleProgram(ConsoleProgramLocation, "FW_LOAD," & target_device & "," & fw_img_file_path)
        programming_time_ready = True
    End Sub
    Private Sub Cmd_EEPROM_Click(sender As Object, e As EventArgs) Handles Cmd_EEPROM.Click
        estimated_programming_time = programming_time_default_EEPROM
        target_device = "EEPROM"
        BL_Common()
    End Sub

    Private Sub Cmd_FLASH_Click(sender As Object, e As EventArgs) Handles Cmd_FLASH.Click
        estimated_programming_time = programming_time_default_FLASH
        target_device = "FLASH"
        BL_Common()
    End Sub

    Private Sub Cmd_RAM_Click(sender As Object, e As EventArgs) Handles Cmd_RAM.Click
        ' RAM sets no estimated_programming_time and clears the DUT selection before loading.
        DUT_select = False
        DUT_selection_info = ""
        frmMain.CB_BootloaderMode.Checked = False
        target_device = "RAM"
        BL_Common()
    End Sub

    Public Sub lbl_update_common(input As String)
        lbl_update.AppendText(input + vbNewLine)
    End Sub

    Private Sub Comm_Btn_Ctrl(Control_Logic As Boolean)
        Cmd_EEPROM.Enabled = Control_Logic
        Cmd_FLASH.Enabled = Control_Logic
        Cmd_RAM.Enabled = Control_Logic
    End Sub

    Private Sub Cmd_Help_Click(sender As Object, e As EventArgs) Handles Cmd_Help.Click
        MsgBox(frmBootloader_help, , "Info")
    End Sub

    Private Sub frmBootloader_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        CenterToScreen()
    End Sub
End Class
