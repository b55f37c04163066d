' Stand-in for the VISA COM library (Ivi.Visa.Interop), which can't be had here, and for the USBTMC
' units behind it: only the members the program calls. The units are simulated from the bench (Bench.vb),
' read anew at each call, so a unit taken off the bench is gone; every command a unit receives, and each
' session opened and closed, is written to standard error.
Imports System.Runtime.InteropServices

Public Enum AccessMode
    NO_LOCK = 0
End Enum

Public Class ResourceManager
    ''' <summary>The bench's units whose names match the VISA expression (? one character, * any run).</summary>
    Public Function FindRsrc(expression As String) As String()
        Return Bench.Devices().Where(Function(d) d.Length = 3 AndAlso UCase(d(0)) Like UCase(expression)) _
            .Select(Function(d) d(0)).ToArray()
    End Function

    Public Function Open(resource_name As String, Optional mode As AccessMode = AccessMode.NO_LOCK,
                         Optional open_timeout As Integer = 2000, Optional option_string As String = "") As Session
        If Bench.Unit(resource_name) Is Nothing Then Throw New COMException("VI_ERROR_RSRC_NFOUND: " & resource_name & " is not present.")
        Console.Error.WriteLine(resource_name & " opened")
        Return New Session(resource_name)
    End Function
End Class

Public Class FormattedIO488
    Public Property IO As Session

    Public Sub WriteString(data As String, Optional flush_and_end As Boolean = True)
        IO.Write(data)
    End Sub

    Public Function ReadString() As String
        Return IO.Read()
    End Function
End Class

''' <summary>A session with one simulated unit: it answers the queries that the program sends.</summary>
Public Class Session
    Private ReadOnly errors As New Queue(Of String), replies As New Queue(Of String)
    Private closed As Boolean

    Public ReadOnly Property ResourceName As String
    Public Property Timeout As Integer = 2000

    Friend Sub New(resource_name As String)
        ResourceName = resource_name
    End Sub

    Friend Sub Write(command As String)
        Console.Error.WriteLine(ResourceName & " <- " & command)
        Dim unit = Bench.Unit(ResourceName)
        If unit Is Nothing Then Throw New COMException("VI_ERROR_CONN_LOST: " & ResourceName & " is gone.")
        Select Case LCase(Trim(command))
            Case "*cls" : errors.Clear()
            Case "syst:err?" : replies.Enqueue(If(errors.Count > 0, errors.Dequeue(), "+0,""No error"""))
            Case "diag:variable? 99" : replies.Enqueue(unit(2))
            Case "*rst", "diag:boot:conf", "serv:conf:boot"
            Case Else : errors.Enqueue("-113,""Undefined header""")
        End Select
    End Sub

    Friend Function Read() As String
        If replies.Count = 0 Then Throw New COMException("VI_ERROR_TMO: nothing to read within " & Timeout & " ms.")
        Return replies.Dequeue() & vbLf
    End Function

    Public Sub Close()
        If Not closed Then Console.Error.WriteLine(ResourceName & " closed")
        closed = True
    End Sub
End Class
