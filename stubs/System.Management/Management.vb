' Stand-in for WMI (System.Management; Mono's throws NotImplementedException): only the members the
' program calls. For Win32_PnPEntity it lists the bench's devices (Bench.vb): boot-mode devices by their
' caption, units as USBTMC devices. Unsigned, so that it loads from the program's folder under Mono.
Public Class ManagementObjectSearcher
    Private ReadOnly query As String

    Public Sub New(query_string As String)
        query = query_string
    End Sub

    Public Function [Get]() As ManagementObject()
        If InStr(query, "Win32_PnPEntity", CompareMethod.Text) = 0 Then Return {}
        Return Bench.Devices().Select(Function(d) New ManagementObject(If(d.Length = 1, d(0), "USB Test and Measurement Device (IVI)"))).ToArray()
    End Function
End Class

Public Class ManagementObject
    Private ReadOnly caption As String

    Friend Sub New(device_caption As String)
        caption = device_caption
    End Sub

    Default Public ReadOnly Property Item(property_name As String) As Object
        Get
            Return If(property_name = "Caption", caption, Nothing)
        End Get
    End Property
End Class
