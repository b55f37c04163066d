Imports System.Reflection

<Collection("Program")>
Public Class ToolsTests
    Private ReadOnly f As ProgramFixture

    Public Sub New(fixture As ProgramFixture)
        f = fixture
    End Sub

    ''' <summary>
    ''' Deleting the tools forces Syst Check to rebuild them from the compiled-in byte strings.
    ''' </summary>
    Private Sub RemoveTools()
        File.Delete(cyfwprog_path)
        File.Delete(CyBootProgrammer_path)
        If Directory.Exists(unzip_location) Then Directory.Delete(unzip_location, True)
    End Sub

    <Fact>
    Public Sub Syst_Check_rebuilds_the_tools_and_takes_the_console_check()
        RemoveTools()
        ' The shared flag is reset so that the click runs the full check rather than counting an
        ' earlier success.
        system_check_ready_status = False
        f.Ui(Sub() f.Main.Cmd_SystCheck.PerformClick())
        Assert.True(File.Exists(cyfwprog_path) And File.Exists(CyBootProgrammer_path) And File.Exists(ConsoleProgramLocation))
        ' "True" is the console's SYST_CHECK reply when both Cypress files are found.
        Assert.EndsWith("True" & vbNewLine, f.Log())
        Assert.True(system_check_ready_status)
        f.Ui(Sub() RunConsoleProgram(ConsoleProgramLocation, "CONSOLE_REV?"))
        Assert.Equal(AssemblyName.GetAssemblyName(ConsoleProgramLocation).Version.ToString(), latest_info)
    End Sub

    <Fact>
    Public Sub A_missing_Cypress_file_fails_the_check()
        f.Ui(Sub() f.Main.Cmd_SystCheck.PerformClick())
        ' The file is deleted after the check has rebuilt it, so the console's own check must
        ' report it missing.
        File.Delete(CyBootProgrammer_path)
        f.Ui(Sub() RunConsoleProgram(ConsoleProgramLocation, "SYST_CHECK"))
        Assert.StartsWith("False", latest_info)
    End Sub

    <Fact>
    Public Sub Gen_Byte_writes_subs_that_give_back_the_same_bytes()
        Const flags = BindingFlags.NonPublic Or BindingFlags.Instance
        ' Gen Byte zips the console from its author's build folder, which only the handler names.
        Dim handler = GetType(frmMain).GetMethod("Cmd_GenByte_Click", flags)
        ' 0x72 is the IL ldstr opcode, and a token whose top byte is 0x70 names a user string, so
        ' each hit is a string literal that the handler loads. The last hit containing a backslash
        ' is taken as the folder.
        Dim il = handler.GetMethodBody().GetILAsByteArray()
        Dim console_folder = Enumerable.Range(0, il.Length - 4).Where(Function(i) il(i) = &H72 AndAlso il(i + 4) = &H70) _
            .Select(Function(i) handler.Module.ResolveString(BitConverter.ToInt32(il, i + 1))).Last(Function(s) s.Contains("\"))
        Directory.CreateDirectory(console_folder)
        File.WriteAllText(Path.Combine(console_folder, "console.exe"), "console")
        Directory.CreateDirectory(Cypress_file_folder)
        ' The values 255 down to 6 make the decimals one, two and three digits long.
        File.WriteAllBytes(cyfwprog_path, Enumerable.Range(0, 250).Select(Function(i) CByte(255 - i)).ToArray())
        File.WriteAllBytes(CyBootProgrammer_path, {67, 89, 0})
        f.Run(f.Main, "Cmd_GenByte_Click", Nothing, EventArgs.Empty)
        For Each tool In {(cyfwprog_path, "cyfwprog_file.txt"), (CyBootProgrammer_path, "CyBootProgrammer_file.txt"), (zip_location, "FX3_FW_Upgrade_Console_zip_file.txt")}
            ' Only the lines of the generated source that assign a string literal are kept, and
            ' the text between the first pair of quotes is the comma-separated decimals.
            Dim storage = File.ReadAllLines(current_dir_path & tool.Item2).Where(Function(l) l.Contains(" = """)) _
                .Select(Function(l) l.Split(""""c)(1)).ToArray()
            ' The bytes are rebuilt with the program's own reconstruct_file, so the test checks
            ' the round trip the program relies on.
            reconstruct_file(storage, "rebuilt")
            Assert.Equal(File.ReadAllBytes(tool.Item1), File.ReadAllBytes("rebuilt"))
        Next
    End Sub

    <Fact>
    Public Sub Gen_Files_writes_the_two_files_and_the_console()
        File.Delete(cyfwprog_def_ext)
        File.Delete(CyBootProgrammer_def_ext)
        ' Deleting the outputs first shows that Gen Files itself writes both files and extracts
        ' the console.
        If Directory.Exists(unzip_location) Then Directory.Delete(unzip_location, True)
        f.Run(f.Main, "Cmd_GenFiles_Click", Nothing, EventArgs.Empty)
        Assert.True(File.Exists(cyfwprog_def_ext) And File.Exists(CyBootProgrammer_def_ext))
        f.Ui(Sub() RunConsoleProgram(ConsoleProgramLocation, "CONSOLE_REV?"))
        ' A non-empty reply shows that the extracted console starts and answers.
        Assert.NotEqual("", latest_info)
    End Sub
End Class
