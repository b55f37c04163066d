' Stand-in bench, shared by the stand-ins for VISA, WMI and the console: the units and boot-mode devices
' that "are connected". One device a line in bench.txt beside the stand-in (the environment variable
' FX3_BENCH names another file): a unit as "VISA resource name,model,boot target" (1 flash, 2 EEPROM),
' a boot-mode device as its device caption. Blank lines and lines starting with # are skipped.
Friend Module Bench
    Public Function Devices() As String()()
        Dim file = Environment.GetEnvironmentVariable("FX3_BENCH")
        If file = "" Then
            file = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "bench.txt")
            ' The console that the program starts reads the same bench.
            Environment.SetEnvironmentVariable("FX3_BENCH", file)
        End If
        Return IO.File.ReadAllLines(file).Where(Function(l) l.Trim() <> "" AndAlso Not l.StartsWith("#")) _
            .Select(Function(l) l.Split(","c).Select(Function(f) f.Trim()).ToArray()).ToArray()
    End Function

    ''' <summary>The unit's fields (name, model, target), or Nothing when the bench lacks it.</summary>
    Public Function Unit(resource_name As String) As String()
        Return Devices().FirstOrDefault(Function(d) d.Length = 3 AndAlso UCase(d(0)) = UCase(resource_name))
    End Function

    Public Function BootDevices() As String()
        Return Devices().Where(Function(d) d.Length = 1).Select(Function(d) d(0)).ToArray()
    End Function
End Module
