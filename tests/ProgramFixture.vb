Imports System.Reflection
Imports System.Threading

''' <summary>
''' Starts the program as its users do, through its entry point on a UI thread of its own, in a fresh folder
''' with a bench of its own; the tests work its forms on that thread.
''' </summary>
Public Class ProgramFixture
    Implements IDisposable

    Public Const Flash_unit = "USB0::0x2A8D::0x1A18::MY01::0::INSTR"   ' a known product ID, in 0x form
    Public Const Eeprom_unit = "USB0::10893::6936::MY02::0::INSTR"     ' 6936 = 0x1B18, known, in decimal
    Public Const Foreign_unit = "USB0::0x2A8D::0x0101::MY03::0::INSTR" ' a product ID not in USB_PID
    Public Const Boot_device = "Cypress FX3 USB BootLoader Device"
    Public Shared ReadOnly Units As String() = {Flash_unit & ",U7229M,1", Eeprom_unit & ",U2S01A,2", Foreign_unit & ",U9999A,1"}

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "fx3-tests-" & Guid.NewGuid().ToString("N"))
    ''' <summary>What the stand-in units received (their standard error).</summary>
    Public ReadOnly UnitLog As New StringWriter
    Public Main As frmMain
    ''' <summary>The log as the start left it.</summary>
    Public ReadOnly StartLog As String
    Private ReadOnly ui_thread As Thread

    Public Sub New()
        Directory.CreateDirectory(Folder)
        Directory.SetCurrentDirectory(Folder)
        Environment.SetEnvironmentVariable("FX3_BENCH", Path.Combine(Folder, "bench.txt"))
        Environment.SetEnvironmentVariable("FX3_INSTALL_PATH", Nothing)
        SetBench(Units)
        Console.SetError(TextWriter.Synchronized(UnitLog))
        Dim shown As New ManualResetEvent(False)
        ui_thread = New Thread(Sub()
                                   ' The main form that the program's start shows: this thread's default instance.
                                   Main = FX3_FW_Upgrade.My.MyProject.Forms.frmMain
                                   AddHandler Main.Shown, Sub() shown.Set()
                                   GetType(frmMain).Assembly.EntryPoint.Invoke(Nothing, {New String() {}})
                               End Sub)
        ui_thread.SetApartmentState(ApartmentState.STA)
        ui_thread.Start()
        shown.WaitOne(60000)
        StartLog = Log()
    End Sub

    Public Sub SetBench(ParamArray devices As String())
        File.WriteAllLines(Path.Combine(Folder, "bench.txt"), devices)
    End Sub

    Public Function Ui(Of T)(work As Func(Of T)) As T
        Return DirectCast(Main.Invoke(work), T)
    End Function

    Public Sub Ui(work As Action)
        Main.Invoke(work)
    End Sub

    ''' <summary>Runs a form's own member on the UI thread, as its button or the program does.</summary>
    Public Sub Run(form As Form, member As String, ParamArray args As Object())
        Ui(Sub() form.GetType().GetMethod(member, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(form, args))
    End Sub

    Public Function Log() As String
        Return Ui(Function() Main.lbl_update.Text)
    End Function

    ''' <summary>The entries of the main window's unit list.</summary>
    Public Function Listed() As String()
        Return Ui(Function() Main.ListBox_DUT.Items.Cast(Of String)().ToArray())
    End Function

    ''' <summary>The bootloader window that the UI thread shows.</summary>
    Public Function Bootloader() As frmBootloader
        Return Ui(Function() Application.OpenForms.OfType(Of frmBootloader)().FirstOrDefault())
    End Function

    ''' <summary>An .img file in the stand-in console's convention, for the model.</summary>
    Public Function Image(name As String, model As String) As String
        Dim file_path = Path.Combine(Folder, name)
        File.WriteAllText(file_path, "CY" & ChrW(&H1C) & ChrW(&HB0) & "FWID=1.02:" & model)
        Return file_path
    End Function

    ''' <summary>Finds the units in application mode and selects one.</summary>
    Public Sub SelectUnit(resource_name As String)
        Ui(Sub()
               Main.CB_BootloaderMode.Checked = False
               If Not system_check_ready_status Then Main.Cmd_SystCheck.PerformClick()
               Main.Cmd_FindDUT.PerformClick()
               Main.ListBox_DUT.SelectedItem = resource_name
           End Sub)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ui(Sub() Main.Close())
        ui_thread.Join(10000)
        Directory.SetCurrentDirectory(Path.GetTempPath())
        Directory.Delete(Folder, True)
    End Sub
End Class

<CollectionDefinition("Program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of ProgramFixture)
End Class
