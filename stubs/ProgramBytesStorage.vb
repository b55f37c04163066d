' Stand-in for the embedded tools, Gen Byte's output that the program compiles in: placeholder bytes for
' cyfwprog.exe and CyBootProgrammer.img, which can't be had here, and the stand-in console, packed in Gen
' Byte's format from the copy that the build places beside the program, so that it stays in step with stubs/.
Imports System.IO
Imports System.IO.Compression

Partial Module ProgramBytesStorage
    Public Sub cyfwprog_byte()
        ReDim cyfwprog_byte_storage(0 To 0)
        cyfwprog_byte_storage(0) = "112,108,97,99,101,104,111,108,100,101,114,32,99,121,102,119,112,114,111,103,46,101,120,101"
    End Sub

    Public Sub CyBootProgrammer_byte()
        ReDim CyBootProgrammer_byte_storage(0 To 0)
        CyBootProgrammer_byte_storage(0) = "67,89,28,176,112,108,97,99,101,104,111,108,100,101,114"
    End Sub

    Public Sub FX3_FW_Upgrade_Console_zip_byte()
        Dim zip As New MemoryStream
        Using archive As New ZipArchive(zip, ZipArchiveMode.Create, True)
            Dim console = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FX3_FW_Upgrade_Console.exe")
            archive.CreateEntryFromFile(console, Path.GetFileName(console))
        End Using
        Dim bytes = zip.ToArray()
        FX3_FW_Upgrade_Console_zip_byte_storage = Enumerable.Range(0, CInt(Math.Ceiling(bytes.Length / cascaded_byte_size))) _
            .Select(Function(i) String.Join(",", bytes.Skip(i * cascaded_byte_size).Take(cascaded_byte_size))).ToArray()
    End Sub
End Module
