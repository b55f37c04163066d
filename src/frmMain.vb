''' <summary>
''' Finds USB test instruments, lets the user pick one, and drives an external console program
''' through Setup.RunConsoleProgram to check and write a firmware image, reading each reply back
''' from latest_info. Find_DUT_common fills ListBox_DUT, either from VISA resources whose product ID
''' is in USB_PID or, in bootloader mode, from device captions read through WMI. Selecting an entry
''' opens a session in instrument and sets DUT_select and DUT_selection_info, which the upgrade,
''' reset and erase handlers require. For an upgrade, ThreadProcSafe and Run_cyfwprog run in
''' parallel and talk only through the shared flags programming_time_ready and exit_immediate and
''' the value delay_cosmetic. WndProc checks on message &amp;H219 that the selected instrument is
''' still present, and Comm_Btn_Ctrl disables the buttons around each long operation.
''' </summary>
Public Class frmMain
    ''' <summary>
    ''' VISA resource manager, created anew on every search and presence check; selecting a list
    ''' entry opens its session through this object, so a search must have run first.
    ''' </summary>
    Private ioMgr As Ivi.Visa.Interop.ResourceManager
    ''' <summary>
    ''' Formatted I/O wrapper whose IO holds the session to the selected instrument; it is replaced
    ''' by a new object after Close_instrument_session each time a session is opened.
    ''' </summary>
    Private instrument As Ivi.Visa.Interop.FormattedIO488

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim user = System.Security.Principal.WindowsIdentity.GetCurrent()
        Dim principal As New System.Security.Principal.WindowsPrincipal(user)
        Dim IsAdmin As Boolean = principal.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)
        Dim FX3_container As String = Trim(System.Environment.GetEnvironmentVariable("FX3_INSTALL_PATH"))
        ' A VB String compared with Nothing is also equal when it is empty, so an unset variable
        ' and a blank one both take this branch.
        If FX3_container = Nothing Then
            ' Only an administrator writes the user-level variable, but this run uses the default
            ' path either way.
            If IsAdmin Then System.Environment.SetEnvironmentVariable("FX3_INSTALL_PATH", default_FX3_INSTALL_PATH, EnvironmentVariableTarget.User)
            FX3_INSTALL_PATH = default_FX3_INSTALL_PATH
        Else
            ' A stored value is kept only if it contains the default path, ignoring case; any
            ' other value is replaced by the default.
            If InStr(UCase(FX3_container), UCase(default_FX3_INSTALL_PATH)) > 0 Then
                FX3_INSTALL_PATH = FX3_container
            Else
                If IsAdmin Then System.Environment.SetEnvironmentVariable("FX3_INSTALL_PATH", default_FX3_INSTALL_PATH, EnvironmentVariableTarget.User)
                FX3_INSTALL_PATH = default_FX3_INSTALL_PATH
            End If
        End If
        ' The paths are joined without a separator, so FX3_INSTALL_PATH has to end with a
        ' backslash to form a folder path.
        Cypress_file_folder = FX3_INSTALL_PATH & "util\cyfwprog\"
        cyfwprog_path = Cypress_file_folder & cyfwprog_def_ext
        CyBootProgrammer_path = Cypress_file_folder & CyBootProgrammer_def_ext

        ' All product ID families are flattened into USB_PID, the one list that both search loops
        ' match resource strings against.
        Dim PIDs As New List(Of UInt16)
        PIDs.AddRange(USB_Klondike2)
        PIDs.AddRange(USB_Siren2)
        PIDs.AddRange(USB_Pegasus4)
        PIDs.AddRange(USB_Siren3_Amp1)
        PIDs.AddRange(USB_Siren3_Amp2)
        PIDs.AddRange(USB_Patriot)
        USB_PID = PIDs.ToArray
        CB_BootloaderMode.Checked = False
        Cmd_Upgrade.Enabled = False
        lbl_update_clear()
        GB_Developer.Visible = False
        Dim myFileVersionInfo As FileVersionInfo
        myFileVersionInfo = FileVersionInfo.GetVersionInfo(Application.ExecutablePath)
        lbl_rev.Text = "Rev: " & myFileVersionInfo.FileVersion
        Me.Text = Me.Text & " (" & myFileVersionInfo.ProductName & ")"
        Setup.RunConsoleProgram(Setup.ConsoleProgramLocation, "CONSOLE_REV?")
        ' lbl_update was cleared above, so the prefix is put before whatever text the revision
        ' query left in it.
        lbl_update.Text = "Console revision: " & lbl_update.Text
        Me.CenterToScreen()
        Me.Cmd_FindDUT.Select()
    End Sub

    ''' <summary>
    ''' Called with False before a long operation and True after it. Upgrade also needs a selected
    ''' device, reset and erase stay off in bootloader mode, and Clear stays off while the log is
    ''' empty.
    ''' </summary>
    Private Sub Comm_Btn_Ctrl(Control_Logic As Boolean)
        If lbl_update.Text = "" Then Cmd_Clear_lbl_update.Enabled = False Else Cmd_Clear_lbl_update.Enabled = Control_Logic
        Cmd_Upgrade.Enabled = Control_Logic And DUT_select
        Cmd_SystCheck.Enabled = Control_Logic
        CB_BootloaderMode.Enabled = Control_Logic
        Cmd_RST.Enabled = Control_Logic And Not CB_BootloaderMode.Checked
        Cmd_EraseFW.Enabled = Control_Logic And Not CB_BootloaderMode.Checked
    End Sub

    Public Sub lbl_update_common(input As String)
        lbl_update.AppendText(input & vbNewLine)
        Cmd_Clear_lbl_update.Enabled = True
    End Sub

    Private Sub Cmd_Upgrade_Click(sender As Object, e As EventArgs) Handles Cmd_Upgrade.Click
        Const Filter = "IMG Files|*.img"
        Dim OpenFileDialog As New OpenFileDialog
        ' Does nothing until a list entry has been selected.
        If (DUT_select = False) Or DUT_selection_info = "" Then Exit Sub
        ' PerformClick runs the system check handler at once, before the file dialog opens.
        If system_check_ready_status = False Then Cmd_SystCheck.PerformClick()
        OpenFileDialog.Filter = Filter
        If OpenFileDialog.ShowDialog() = DialogResult.OK Then Upgrade_Common_Algorithm(OpenFileDialog.FileName)
    End Sub

    ''' <summary>
    ''' Runs on a worker thread beside ThreadProcSafe. It sets exit_immediate before
    ''' programming_time_ready, and the progress loop tests exit_immediate first, so a failed run is
    ''' reported as a halt rather than as completed.
    ''' </summary>
    Private Sub Run_cyfwprog()
        Setup.RunConsoleProgram(Setup.ConsoleProgramLocation, "FW_UPGRADE" & "," & DUT_selection_info & "," & fw_img_file_path)
        ' Any reply other than this exact text counts as a failure.
        If latest_info <> "Upgrade completed." Then exit_immediate = True
        programming_time_ready = True
    End Sub

    Private Sub Upgrade_Common_Algorithm(file_loc As String)
        ' The test is a substring test, so ".img" anywhere in the path passes, as in "a.img.bak".
        If InStr(file_loc, ".img") > 0 Then
            ' From here on, a failing statement is skipped and the next one runs. For example, if
            ' the read below fails, target keeps its value 99 and the upgrade stops with "Target
            ' not supported!".
            On Error Resume Next
            fw_img_file_path = file_loc
            Setup.RunConsoleProgram(Setup.ConsoleProgramLocation, "VERIFY_SIGNATURE," & fw_img_file_path)
            ' InStr returns 0 when "True" is absent, so the method then returns without any
            ' message.
            If InStr(latest_info, "True") < 1 Then Exit Sub

            If Not CB_BootloaderMode.Checked Then
                Setup.RunConsoleProgram(Setup.ConsoleProgramLocation, "MODEL_MATCH_FWID," & DUT_selection_info & "," & fw_img_file_path)
                ' A nonzero position counts as True. DoEvents here only lets the form repaint
                ' between console calls.
                If InStr(latest_info, "model_match_fwid_status = True") Then
                    Application.DoEvents()
                Else
                    lbl_update_common("Wrong firmware image file!")
                    Exit Sub
                End If
                Setup.RunConsoleProgram(Setup.ConsoleProgramLocation, "MODEL_MATCH," & DUT_selection_info)
                ' A reply that contains either model code selects FLASH without asking the
                ' instrument. Any other model is asked over the open session.
                If InStr(latest_info, "U7229M") Or InStr(latest_info, "U7229G") Then
                    estimated_programming_time = programming_time_default_FLASH
                    target_device = "FLASH"
                Else
                    Dim target = 99
                    ' Needs the session that list selection opened. The reply is converted to an
                    ' integer when it is assigned to target.
                    instrument.WriteString("diag:variable? 99", True)
                    target = instrument.ReadString()
                    ' A value of 1 selects FLASH and 2 selects EEPROM. Any other value, including
                    ' an unchanged 99, stops the upgrade.
                    If target = 1 Then
                        estimated_programming_time = programming_time_default_FLASH
                        target_device = "FLASH"
                    Else
                        If target = 2 Then
                            estimated_programming_time = programming_time_default_EEPROM
                            target_device = "EEPROM"
                        Else
                            lbl_update_common("Target not supported!")
                            Exit Sub
                        End If
                    End If
                End If

                ' Reset before every run, and before either action starts, so that a flag left set by
                ' an earlier run cannot end the progress loop on its first step, and a halt that
                ' Run_cyfwprog sets at once is not lost.
                programming_time_ready = False
                exit_immediate = False
                ' ThreadProcSafe waits this long before its first message and shortens its loop by
                ' the same amount, then sets the value back to 0.
                delay_cosmetic = 1
                ' Parallel.Invoke returns only after both actions finish, so the status checks
                ' below run after programming, and the calling UI thread is blocked until then.
                Parallel.Invoke(AddressOf ThreadProcSafe, AddressOf Run_cyfwprog)

                Setup.Common_Update(latest_info2)
                Setup.RunConsoleProgram(Setup.ConsoleProgramLocation, "BL_STATUS?")
                ' The "True" check ignores case. A positive reply means the device is still in
                ' bootloader mode, so the user is told to replug the cable.
                If InStr(UCase(latest_info), UCase("True"), CompareMethod.Text) > 0 Then Setup.Common_Update("Please disconnect and reconnect USB cable.") Else CB_BootloaderMode.Checked = False
            Else
                ' In bootloader mode the image is only checked for an FWID. A non-empty reply
                ' hides this form and leaves frmBootloader to carry on.
                frmBootloader.Visible = True
                Setup.RunConsoleProgram(Setup.ConsoleProgramLocation, "FWID," & fw_img_file_path)
                If latest_info <> "" Then
                    frmBootloader.Visible = True
                    Me.Visible = False
                Else
                    frmBootloader.Visible = False
                    lbl_update_common("Wrong firmware image file!")
                End If
            End If
        Else
            lbl_update_common("Wrong file type!")
        End If
    End Sub

    Private Sub Cmd_Clear_lbl_update_Click(sender As Object, e As EventArgs) Handles Cmd_Clear_lbl_update.Click
        lbl_update_clear()
    End Sub

    Private Sub lbl_update_clear()
        lbl_update.Text = ""
        Cmd_Clear_lbl_update.Enabled = False
    End Sub

    ''' <summary>
    ''' The buttons stay disabled while the list is rebuilt, so no command can run against a device
    ''' that is being re-enumerated.
    ''' </summary>
    Private Sub Cmd_FindDUT_Click(sender As Object, e As EventArgs) Handles Cmd_FindDUT.Click
        lbl_update_clear()
        Comm_Btn_Ctrl(False)
        Find_DUT_common()
        Comm_Btn_Ctrl(True)
    End Sub

    Private Sub Find_DUT_common()
        find_DUT_status = False
        If CB_BootloaderMode.Checked = False Then
            ListBox_DUT.Items.Clear()
            ' The old session is closed before ioMgr and instrument are replaced, so it is not
            ' left open.
            Close_instrument_session()
            ioMgr = New Ivi.Visa.Interop.ResourceManager
            instrument = New Ivi.Visa.Interop.FormattedIO488
            Dim viName = ioMgr.FindRsrc("USB?*::INSTR")
            Dim i As Integer, j As Integer, Active_Loc As String
            For i = 0 To viName.Length - 1
                For j = 0 To USB_PID.Length - 1
                    ' The product ID can appear between "::" separators either in decimal or as
                    ' "0x" plus four uppercase hex digits. For example, 4660 matches "::4660::" or
                    ' "::0x1234::".
                    If InStr(viName(i), "::" & USB_PID(j) & "::") > 1 Or InStr(viName(i), "::" & "0x" & USB_PID(j).ToString("X4") & "::") > 1 Then
                        Try
                            Active_Loc = ""
                            ' Each match is opened briefly with a 2000 ms timeout to confirm that
                            ' it responds, then closed; a failure just skips that resource. A
                            ' resource that matches several USB_PID entries is listed once for
                            ' each match.
                            instrument.IO = ioMgr.Open(viName(i), Ivi.Visa.Interop.AccessMode.NO_LOCK, 2000)
                            Active_Loc = instrument.IO.ResourceName
                            If Active_Loc <> "" Then
                                ListBox_DUT.Items.Add(instrument.IO.ResourceName)
                                find_DUT_status = True
                            End If
                            instrument.IO.Close()
                        Catch
                        End Try
                    End If
                Next
            Next
        Else
            ListBox_DUT.Items.Clear()
            ' Bootloader devices are found by WMI caption, and either caption adds one fixed
            ' entry, so at most one bootloader device is listed.
            If DetectDevice("Cypress FX3 USB BootLoader Device") Or DetectDevice("Cypress SD3 USB Boot Device") Then
                ListBox_DUT.Items.Add("Cypress FX3 USB BootLoader Device")
                find_DUT_status = True
            End If
        End If
        If find_DUT_status = False Then CB_BootloaderMode.Enabled = True
    End Sub

    Private Sub ListBox_DUT_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox_DUT.SelectedIndexChanged
        ' Any error jumps to err_ex, which drops the selection and searches again.
        On Error GoTo err_ex
        Close_instrument_session()
        instrument = New Ivi.Visa.Interop.FormattedIO488
        If ListBox_DUT.Text <> "" Then
            DUT_selection_info = ListBox_DUT.Text
            If CB_BootloaderMode.Checked = False Then
                instrument.IO = ioMgr.Open(DUT_selection_info, Ivi.Visa.Interop.AccessMode.NO_LOCK, 2000)
                ' Reads and writes get 10000 ms, while opening the session used 2000 ms.
                instrument.IO.Timeout = 10000
                Comm_Btn_Ctrl(False)
                ' After *cls, the error queue is drained by asking syst:err? until a reply has "No
                ' error" past its first character or is empty. For example, +0,"No error" has it
                ' at position 5.
                instrument.WriteString("*cls", True)
                Dim latest_dut_info As String
                While True
                    instrument.WriteString("syst:err?", True)
                    latest_dut_info = instrument.ReadString()
                    If InStr(latest_dut_info, "No error") > 1 Or latest_dut_info = Nothing Or latest_dut_info = "" Then Exit While
                End While
                DUT_select = True
                ' Field 2 of a resource string such as "USB0::0x1234::0x5678::SN::INSTR" is
                ' "0x5678". After "0x" is cut off, the digits "5678" go to Hex2Dec.
                Dim temp_string_container = Split(DUT_selection_info, "::")
                latest_dut_info = temp_string_container(2)
                If InStr(latest_dut_info, "0x") >= 1 Then
                    latest_dut_info = Mid(latest_dut_info, 3)
                    latest_dut_info = Hex2Dec(latest_dut_info)
                End If
                Comm_Btn_Ctrl(True)
            Else
                Comm_Btn_Ctrl(False)
                DUT_select = True
                Comm_Btn_Ctrl(True)
            End If
        End If
        Exit Sub
' Reached through On Error: the selection is cleared, the code waits, and the search runs again.
err_ex:
        Comm_Btn_Ctrl(False)
        DUT_select = False
        DUT_selection_info = ""
        ListBox_DUT.Items.Clear()
        Wait(1)
        Find_DUT_common()
    End Sub

    ''' <summary>
    ''' Developer tool that turns the two helper programs and a zipped console build into generated
    ''' source text, using fixed folders.
    ''' </summary>
    Private Sub Cmd_GenByte_Click(sender As Object, e As EventArgs) Handles Cmd_GenByte.Click
        Dim file_loc$ = "C:\Program Files (x86)\Cypress\EZ-USB FX3 SDK\1.3\util\cyfwprog\"
        GenByteCommon(file_loc & cyfwprog_def_ext, "cyfwprog_file", "cyfwprog_byte()")
        GenByteCommon(file_loc & CyBootProgrammer_def_ext, "CyBootProgrammer_file", "CyBootProgrammer_byte()")
        file_loc = "D:\Keysight\Development\VB\USBTMC_Firmware_Tool\FX3_FW_Upgrade_Console\bin\x86\Release\net9.0-windows"
        ' ZipFile.CreateFromDirectory throws if the target file already exists, so any earlier zip
        ' is deleted first.
        If My.Computer.FileSystem.FileExists(zip_location) Then My.Computer.FileSystem.DeleteFile(zip_location)
        System.IO.Compression.ZipFile.CreateFromDirectory(file_loc, zip_location)
        GenByteCommon(zip_location, "FX3_FW_Upgrade_Console_zip_file", "FX3_FW_Upgrade_Console_zip_byte()")
    End Sub

    ''' <summary>
    ''' Reads the whole file and writes a text file with a VB Sub. The Sub fills
    ''' &lt;name&gt;_storage with chunks of up to cascaded_byte_size decimal byte values, joined by
    ''' commas and quoted by dq_str. For example, 10 bytes with a chunk size of 4 give a ReDim of (0
    ''' To 2) and chunks of 4, 4 and 2 values.
    ''' </summary>
    Private Sub GenByteCommon(fileloc As String, outputfilename As String, vb_sub_title As String)
        Dim filename = outputfilename & ".txt"
        Dim file_loc = current_dir_path & filename, line_input As String
        Dim i As Integer, j As Integer
        ' Cuts off the trailing "()", so "cyfwprog_byte()" names the array cyfwprog_byte_storage,
        ' the name that Cmd_GenFiles_Click reads.
        Dim name As String = Mid(vb_sub_title, 1, vb_sub_title.Length - 2)
        Dim commonFileStream As New System.IO.FileStream(fileloc, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        ' Length is a Long, so a file larger than Integer.MaxValue bytes overflows this
        ' conversion. An empty file gives an empty array and a Sub that holds only a ReDim to -1.
        Dim commonFileSize As Integer = commonFileStream.Length
        Dim commonFileBytes(commonFileSize - 1) As Byte
        commonFileStream.Read(commonFileBytes, 0, commonFileSize)
        commonFileStream.Close()
        If My.Computer.FileSystem.FileExists(file_loc) Then CloseTxt(filename)
        Dim bytes_to_write = commonFileSize
        ' File number 2 is opened for output, so an existing file of that name is overwritten.
        FileOpen(2, file_loc, OpenMode.Output)
        PrintLine(2, "Public Sub " & vb_sub_title)
        line_input = "ReDim " & name & "_storage(0 To " & CInt(Math.Ceiling(commonFileSize / cascaded_byte_size)) - 1 & ")"
        PrintLine(2, line_input)
        For i = 0 To CInt(Math.Ceiling(commonFileSize / cascaded_byte_size)) - 1
            line_input = ""
            If bytes_to_write > 0 Then
                ' The upper bound is capped by the bytes still left, so the last chunk may be
                ' shorter than the others.
                For j = 0 To Math.Min(cascaded_byte_size - 1, bytes_to_write - 1)
                    line_input &= commonFileBytes(i * cascaded_byte_size + j) & ","
                Next
                ' Drops the trailing comma.
                line_input = Mid(line_input, 1, line_input.Length - 1)
                line_input = name & "_storage(" & i & ")" & " = " & dq_str(line_input)
                PrintLine(2, line_input)
                bytes_to_write -= Math.Min(cascaded_byte_size, bytes_to_write)
            End If
        Next
        PrintLine(2, "End Sub")
        FileClose(2)
    End Sub

    ''' <summary>
    ''' Reverses the GenByte step: it calls the generated Subs to fill the storage arrays and writes
    ''' the files back out.
    ''' </summary>
    Private Sub Cmd_GenFiles_Click(sender As Object, e As EventArgs) Handles Cmd_GenFiles.Click
        cyfwprog_byte()
        reconstruct_file(cyfwprog_byte_storage, cyfwprog_def_ext)
        CyBootProgrammer_byte()
        reconstruct_file(CyBootProgrammer_byte_storage, CyBootProgrammer_def_ext)
        If My.Computer.FileSystem.FileExists(ConsoleProgramLocation) Then My.Computer.FileSystem.DeleteFile(ConsoleProgramLocation)
        Construct_FX3_FW_Upgrade_Console()
    End Sub

    ''' <summary>
    ''' On message &amp;H219, and only while a device is selected in application mode, the VISA
    ''' resources are scanned again to see whether the selected one is still there. Every message is
    ''' still passed on to the base class.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        Dim DUT_present = False
        If m.Msg = &H219 Then
            If DUT_selection_info <> "" Then
                If CB_BootloaderMode.Checked = False Then
                    Close_instrument_session()
                    ioMgr = New Ivi.Visa.Interop.ResourceManager
                    instrument = New Ivi.Visa.Interop.FormattedIO488
                    Dim viName = ioMgr.FindRsrc("USB?*::INSTR")
                    Dim i As Integer, j As Integer, Active_Loc As String
                    For i = 0 To viName.Length - 1
                        For j = 0 To USB_PID.Length - 1
                            If InStr(viName(i), "::" & USB_PID(j) & "::") > 1 Or InStr(viName(i), "::" & "0x" & USB_PID(j).ToString("X4") & "::") > 1 Then
                                Try
                                    Active_Loc = ""
                                    instrument.IO = ioMgr.Open(viName(i), Ivi.Visa.Interop.AccessMode.NO_LOCK, 2000)
                                    Active_Loc = instrument.IO.ResourceName
                                    If Active_Loc <> "" Then
                                        ' The resource name must match exactly. Exit For leaves
                                        ' only the product ID loop, and the scan goes on through
                                        ' the remaining resources.
                                        If Active_Loc = DUT_selection_info Then
                                            DUT_present = True
                                            instrument.IO.Close()
                                            Exit For
                                        End If
                                    End If
                                    instrument.IO.Close()
                                Catch
                                End Try
                            End If
                        Next
                    Next
                    If DUT_present = True Then
                        ' The session was closed and instrument replaced by a new object above, so
                        ' the session has to be reopened before later writes.
                        instrument.IO = ioMgr.Open(DUT_selection_info, Ivi.Visa.Interop.AccessMode.NO_LOCK, 2000)
                        instrument.IO.Timeout = 10000
                    Else
                        ' The selected device has gone, so the selection and log are cleared and
                        ' the list is rebuilt, as err_ex does.
                        Comm_Btn_Ctrl(False)
                        DUT_select = False
                        lbl_update_clear()
                        DUT_selection_info = ""
                        ListBox_DUT.Items.Clear()
                        Wait(1)
                        Find_DUT_common()
                    End If
                End If
            End If
        End If
        MyBase.WndProc(m)
    End Sub

    Private Sub Cmd_SystCheck_Click(sender As Object, e As EventArgs) Handles Cmd_SystCheck.Click
        ' Any missing helper file or console folder is rebuilt from the stored bytes before the
        ' console is asked to run the check.
        If IO.File.Exists(cyfwprog_path) = False Then Construct_cyfwprog()
        If IO.File.Exists(CyBootProgrammer_path) = False Then Construct_CyBootProgrammer()
        If IO.Directory.Exists(unzip_location) = False Then Construct_FX3_FW_Upgrade_Console()
        Comm_Btn_Ctrl(False)
        Setup.RunConsoleProgram(Setup.ConsoleProgramLocation, "SYST_CHECK")
        ' The flag is only ever set to True here and never cleared, so after one pass
        ' Cmd_Upgrade_Click skips the check.
        If InStr(UCase(latest_info), UCase("True"), CompareMethod.Text) > 0 Then system_check_ready_status = True
        Comm_Btn_Ctrl(True)
    End Sub

    ''' <summary>
    ''' Closes the session that instrument holds before instrument is replaced. A session that is
    ''' already closed, or none, is let be.
    ''' </summary>
    Private Sub Close_instrument_session()
        Try
            If instrument IsNot Nothing AndAlso instrument.IO IsNot Nothing Then instrument.IO.Close()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Searches every Plug and Play entity through WMI for a caption that contains DeviceName,
    ''' ignoring case. A missing caption never matches, and any exception makes the result False.
    ''' </summary>
    Public Function DetectDevice(DeviceName As String) As Boolean
        Try
            Dim searchQuery As New Management.ManagementObjectSearcher("SELECT * From Win32_PnPEntity")
            For Each queryObj As Management.ManagementObject In searchQuery.Get()
                Dim Device As String = queryObj("Caption")
                If InStr(Device, DeviceName, CompareMethod.Text) > 0 Then
                    Return True
                End If
            Next
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Switching modes discards the list and the selection. Reset and erase are hidden in
    ''' bootloader mode, and Upgrade becomes Load.
    ''' </summary>
    Private Sub CB_BootloaderMode_CheckedChanged(sender As Object, e As EventArgs) Handles CB_BootloaderMode.CheckedChanged
        ListBox_DUT.Items.Clear()
        DUT_selection_info = ""
        DUT_select = False
        Cmd_Upgrade.Enabled = False
        If CB_BootloaderMode.Checked Then
            CB_BootloaderMode.Text = "Bootloader Mode"
            Cmd_Upgrade.Text = "Load"
            lbl_update_clear()
            lbl_update_common("Do not connect more than 1 device in bootloader mode!")
        Else
            CB_BootloaderMode.Text = "Application Mode"
            Cmd_Upgrade.Text = "Upgrade"
            lbl_update_clear()
        End If
        Cmd_RST.Visible = Not CB_BootloaderMode.Checked
        Cmd_EraseFW.Visible = Not CB_BootloaderMode.Checked
        Me.Cmd_FindDUT.Select()
    End Sub

    Private Sub Cmd_RST_Click(sender As Object, e As EventArgs) Handles Cmd_RST.Click
        If Not CB_BootloaderMode.Checked Then
            Comm_Btn_Ctrl(False)
            If DUT_select And DUT_selection_info <> "" Then
                ' After the reset, the selection is cleared, so Comm_Btn_Ctrl leaves Upgrade
                ' disabled until an entry is selected again.
                instrument.WriteString("*rst", True)
                Wait(1)
                DUT_select = False
                DUT_selection_info = ""
            End If
            Comm_Btn_Ctrl(True)
        End If
    End Sub

    Private Sub Cmd_Help_Click(sender As Object, e As EventArgs) Handles Cmd_Help.Click
        MsgBox(frmMain_help, vbOKOnly, "Info")
    End Sub

    Private Sub Cmd_EraseFW_Click(sender As Object, e As EventArgs) Handles Cmd_EraseFW.Click
        If Not CB_BootloaderMode.Checked Then
            Comm_Btn_Ctrl(False)
            If DUT_select And DUT_selection_info <> "" Then
                ' Sends both boot configuration commands, then resets, and clears the selection
                ' the same way as Cmd_RST_Click.
                instrument.WriteString("diag:boot:conf", True)
                instrument.WriteString("serv:conf:boot", True)
                instrument.WriteString("*rst", True)
                Wait(1)
                DUT_select = False
                DUT_selection_info = ""
            End If
            Comm_Btn_Ctrl(True)
        End If
    End Sub

    ''' <summary>
    ''' Progress display that runs beside Run_cyfwprog. Each pass tests exit_immediate, then
    ''' programming_time_ready, then reports i / estimated_programming_time as a percentage and
    ''' waits. For example, with an estimate of 60 and a delay of 1, i runs from 0 to 59 and shows
    ''' 50% at i = 30. The "completed" branch inside the loop is reached only when delay_cosmetic is
    ''' 0.
    ''' </summary>
    Public Sub ThreadProcSafe()
        Wait(delay_cosmetic)
        Common_Update("Writing codes to " & target_device & "...")
        Common_Update("Do not disconnect USB cable.")
        Dim i As Integer, msg As String, percentage As Double
        For i = 0 To estimated_programming_time - delay_cosmetic
            If exit_immediate Then
                Common_Update("Programming halt")
                Exit For
            End If
            If programming_time_ready Then
                msg = "Programming completed"
                Common_Update(msg)
                Exit For
            Else
                If i <> estimated_programming_time Then
                    msg = "Programming in progress"
                    percentage = i / estimated_programming_time * 100
                    msg = msg & "... (" & Math.Round(percentage, 0) & "%)"
                Else
                    msg = "Programming completed"
                End If
                Common_Update(msg)
                Wait(1)
            End If
        Next
        ' Cleared here; Upgrade_Common_Algorithm sets it back to 1 before each run.
        delay_cosmetic = 0
    End Sub
End Class
