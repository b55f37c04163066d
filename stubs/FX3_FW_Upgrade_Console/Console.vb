' Stand-in for the companion console FX3_FW_Upgrade_Console, which drives cyfwprog and the unit and can't
' be had here. It takes one command, its fields split by commas, and prints its reply on the last line,
' computed from its inputs and the bench (Bench.vb).
' Image convention of this stand-in: an FX3 boot image starts with the signature "CY"; it carries its
' firmware ID and the model it is for as the ASCII text "FWID=<firmware ID>:<model>" anywhere in it.
Imports System.IO
Imports System.Text.RegularExpressions

Module Commands
    Const default_FX3_INSTALL_PATH = "C:\Program Files (x86)\Cypress\EZ-USB FX3 SDK\1.3\"

    Sub Main(args As String())
        Dim fields = If(args.Length > 0, args(0), "").Split(","c)
        Select Case fields(0)
            Case "CONSOLE_REV?"
                Out(Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString())
            Case "SYST_CHECK"
                Dim install = Trim(Environment.GetEnvironmentVariable("FX3_INSTALL_PATH"))
                If InStr(UCase(install), UCase(default_FX3_INSTALL_PATH)) = 0 Then install = default_FX3_INSTALL_PATH
                Dim missing = {"cyfwprog.exe", "CyBootProgrammer.img"}.Select(Function(f) install & "util\cyfwprog\" & f) _
                    .Where(Function(f) Not File.Exists(f)).ToArray()
                Out(If(missing.Length = 0, "True", "False, missing: " & String.Join("; ", missing)))
            Case "VERIFY_SIGNATURE"
                Out(CStr(Signed(fields(1))))
            Case "FWID"
                Out(Tag(fields(1), 1))
            Case "MODEL_MATCH"
                Out(Model(fields(1)))
            Case "MODEL_MATCH_FWID"
                Dim image_model = Tag(fields(2), 2)
                Out("model_match_fwid_status = " & CStr(image_model <> "" AndAlso UCase(image_model) = UCase(Model(fields(1)))))
            Case "FW_UPGRADE"
                Simulate(fields(2), fields(1), Bench.Unit(fields(1)) IsNot Nothing, "Upgrade completed.")
            Case "FW_LOAD"
                Simulate(fields(2), fields(1), Bench.BootDevices().Length > 0, "Load to " & fields(1) & " completed.")
            Case "BL_STATUS?"
                Out(CStr(Bench.BootDevices().Length > 0))
            Case Else
                Out("Unknown command: " & fields(0))
        End Select
    End Sub

    Private Sub Out(line As String)
        System.Console.WriteLine(line)
    End Sub

    Private Function Signed(image As String) As Boolean
        If Not File.Exists(image) Then Return False
        Dim bytes = File.ReadAllBytes(image)
        Return bytes.Length >= 2 AndAlso bytes(0) = AscW("C"c) AndAlso bytes(1) = AscW("Y"c)
    End Function

    ''' <summary>The image's firmware ID (part 1) or model (part 2); empty when it has none.</summary>
    Private Function Tag(image As String, part As Integer) As String
        If Not File.Exists(image) Then Return ""
        Dim content = System.Text.Encoding.ASCII.GetString(File.ReadAllBytes(image))
        Return Regex.Match(content, "FWID=([\w.-]+):(\w+)").Groups(part).Value
    End Function

    Private Function Model(unit As String) As String
        Dim fields = Bench.Unit(unit)
        Return If(fields Is Nothing, "", fields(1))
    End Function

    ''' <summary>A few seconds of simulated programming, then the result.</summary>
    Private Sub Simulate(image As String, target As String, present As Boolean, done As String)
        Dim fwid = Tag(image, 1)
        If Not Signed(image) OrElse fwid = "" Then
            Out("Failed: " & image & " is not a valid image.")
        ElseIf Not present Then
            Out("Failed: " & target & " is not connected.")
        Else
            Out("Writing " & fwid & " to " & target)
            For block = 1 To 3
                Threading.Thread.Sleep(1000)
                Out("Block " & block & " of 3 written")
            Next
            Out(done)
        End If
    End Sub
End Module
