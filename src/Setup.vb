Imports System.IO
''' <summary>
''' The state and the helpers that frmMain and frmBootloader share.
''' </summary>
Module Setup
    Public current_dir_path As String = CurDir() & Path.DirectorySeparatorChar

    ''' <summary>The console's last reply line (trimmed) and its whole output.</summary>
    Public latest_info As String = "", latest_info2 As String = ""

    Public DUT_select As Boolean = False
    Public DUT_selection_info As String = ""
    Public find_DUT_status As Boolean = False
    Public system_check_ready_status As Boolean = False
    Public fw_img_file_path As String = ""
    Public target_device As String = ""
    Public exit_immediate As Boolean = False
    Public programming_time_ready As Boolean = False
    Public estimated_programming_time As Integer = 0
    Public delay_cosmetic As Integer = 0
    ' Seconds that a programming run is expected to take.
    Public programming_time_default_FLASH As Integer = 60
    Public programming_time_default_EEPROM As Integer = 30

    ' USB product IDs of each product family (placeholders: the first commit did not carry the real ones).
    Public USB_PID As UInt16()
    Public USB_Klondike2 As UInt16() = {&H1A18}
    Public USB_Siren2 As UInt16() = {&H1B18}
    Public USB_Pegasus4 As UInt16() = {&H1C18}
    Public USB_Siren3_Amp1 As UInt16() = {&H1D18}
    Public USB_Siren3_Amp2 As UInt16() = {&H1E18}
    Public USB_Patriot As UInt16() = {&H1F18}

    Public frmMain_help As String =
        "Find: lists the connected units (in bootloader mode, the boot-mode device)." & vbNewLine &
        "Select a unit in the list, then Upgrade: choose an .img file to program into it." & vbNewLine &
        "Syst Check: rebuilds missing programming tools and checks them." & vbNewLine &
        "Application/Bootloader Mode: switches between units running firmware and a unit in boot mode; " &
        "in bootloader mode, Load opens the bootloader window." & vbNewLine &
        "Clear: empties the log."
    Public frmBootloader_help As String =
        "Choose where the image file is loaded:" & vbNewLine &
        "I2C EEPROM or SPI Flash: programmed, kept after a power cycle." & vbNewLine &
        "RAM: runs at once, lost at power off." & vbNewLine &
        "Closing this window returns to the main window."

    Public ReadOnly Property ConsoleProgramLocation As String
        Get
            Return Path.Combine(unzip_location, "FX3_FW_Upgrade_Console.exe")
        End Get
    End Property

    ''' <summary>
    ''' Runs the console with the command as one argument and waits for it; its reply goes to the log.
    ''' </summary>
    Public Sub RunConsoleProgram(location As String, command As String)
        latest_info = ""
        latest_info2 = ""
        If Not File.Exists(location) Then
            Common_Update("console not found (" & location & "); Syst Check rebuilds it")
            Exit Sub
        End If
        Dim info As New ProcessStartInfo(location, dq_str(command)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .CreateNoWindow = True}
        Using console_process = Process.Start(info)
            Dim output = console_process.StandardOutput.ReadToEndAsync()
            Do Until output.IsCompleted
                Wait(0.05)
            Loop
            console_process.WaitForExit()
            latest_info2 = output.Result
        End Using
        Dim lines = latest_info2.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        If lines.Length > 0 Then latest_info = Trim(lines(lines.Length - 1))
        Common_Update(latest_info)
    End Sub

    ''' <summary>
    ''' Appends to the log of the window in front: frmMain's, unless it is hidden behind a visible
    ''' frmBootloader. The forms are those that the UI thread shows; other threads hand the text over.
    ''' </summary>
    Public Sub Common_Update(text As String)
        Dim main As frmMain = If(Application.OpenForms.OfType(Of frmMain)().FirstOrDefault(), frmMain)
        Dim front As Object = main
        If Not main.Visible Then
            Dim boot = Application.OpenForms.OfType(Of frmBootloader)().FirstOrDefault()
            If boot IsNot Nothing AndAlso boot.Visible Then front = boot
        End If
        If front.InvokeRequired Then
            front.BeginInvoke(New MethodInvoker(Sub() front.lbl_update_common(text)))
        Else
            front.lbl_update_common(text)
        End If
    End Sub

    ''' <summary>Waits; on the UI thread, the windows keep painting and handed-over updates run.</summary>
    Public Sub Wait(seconds As Double)
        Dim until = Now.AddSeconds(seconds)
        Do
            If Not Threading.Thread.CurrentThread.IsThreadPoolThread Then Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While Now < until
    End Sub

    Public Function Hex2Dec(hex As String) As String
        Return CStr(Convert.ToInt64(hex, 16))
    End Function

    Public Function dq_str(text As String) As String
        Return Chr(34) & text & Chr(34)
    End Function

    ''' <summary>Closes the windows that show the text file (an editor holding it open).</summary>
    Public Sub CloseTxt(filename As String)
        For Each viewer In Process.GetProcesses()
            Try
                If InStr(viewer.MainWindowTitle, filename, CompareMethod.Text) > 0 Then viewer.CloseMainWindow()
            Catch
            End Try
        Next
    End Sub

    ''' <summary>Writes back the bytes that Gen Byte's strings of comma-separated decimals hold.</summary>
    Public Sub reconstruct_file(storage As String(), file_path As String)
        File.WriteAllBytes(file_path, String.Join(",", storage).Split(","c).Select(Function(b) CByte(b)).ToArray())
    End Sub

    Public Sub Construct_cyfwprog()
        Directory.CreateDirectory(Cypress_file_folder)
        cyfwprog_byte()
        reconstruct_file(cyfwprog_byte_storage, cyfwprog_path)
    End Sub

    Public Sub Construct_CyBootProgrammer()
        Directory.CreateDirectory(Cypress_file_folder)
        CyBootProgrammer_byte()
        reconstruct_file(CyBootProgrammer_byte_storage, CyBootProgrammer_path)
    End Sub

    Public Sub Construct_FX3_FW_Upgrade_Console()
        FX3_FW_Upgrade_Console_zip_byte()
        reconstruct_file(FX3_FW_Upgrade_Console_zip_byte_storage, zip_location)
        If Directory.Exists(unzip_location) Then Directory.Delete(unzip_location, True)
        Compression.ZipFile.ExtractToDirectory(zip_location, unzip_location)
    End Sub
End Module
