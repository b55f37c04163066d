Imports FX3FWUpgrade.Tests.ProgramFixture

''' <summary>
''' Every class in the "Program" collection shares one ProgramFixture, and xUnit runs a collection's
''' tests one after another. So the one running program and the module's public state, such as
''' DUT_select and system_check_ready_status, carry over from test to test.
''' </summary>
<Collection("Program")>
Public Class ApplicationModeTests
    Private ReadOnly f As ProgramFixture

    ''' <summary>
    ''' xUnit builds this class anew for each test, so each test starts with the three-unit bench.
    ''' The unit log is emptied, which means UnitLog assertions see only this test's traffic.
    ''' </summary>
    Public Sub New(fixture As ProgramFixture)
        f = fixture
        f.SetBench(Units)
        f.UnitLog.GetStringBuilder().Clear()
    End Sub

    <Fact>
    Public Sub Start_shows_the_revisions_and_Find_lists_the_known_units()
        Dim version = FileVersionInfo.GetVersionInfo(Application.ExecutablePath)
        Assert.EndsWith("(" & version.ProductName & ")", f.Ui(Function() f.Main.Text))
        Assert.Equal("Rev: " & version.FileVersion, f.Ui(Function() f.Main.lbl_rev.Text))
        Assert.StartsWith("Console revision: ", f.StartLog)
        f.Ui(Sub() f.Main.Cmd_FindDUT.PerformClick())
        ' Foreign_unit is left out because 0x0101 is not among the known product IDs. Eeprom_unit
        ' is listed although its vendor and product IDs are written in decimal (6936 = 0x1B18).
        Assert.Equal({Flash_unit, Eeprom_unit}, f.Listed())
    End Sub

    <Fact>
    Public Sub Find_skips_a_unit_whose_product_ID_is_unknown()
        ' Units(2) is Foreign_unit alone, so Find lists nothing and the bootloader-mode checkbox
        ' stays usable.
        f.SetBench(Units(2))
        f.Ui(Sub() f.Main.Cmd_FindDUT.PerformClick())
        Assert.Empty(f.Listed())
        Assert.True(f.Ui(Function() f.Main.CB_BootloaderMode.Enabled))
    End Sub

    <Fact>
    Public Sub Clear_empties_the_log()
        ' The line is added and Clear is pressed in one invoke on the UI thread, so no other
        ' update can slip in between.
        f.Ui(Sub()
                 f.Main.lbl_update_common("line")
                 f.Main.Cmd_Clear_lbl_update.PerformClick()
             End Sub)
        Assert.Equal("", f.Log())
        Assert.False(f.Ui(Function() f.Main.Cmd_Clear_lbl_update.Enabled))
    End Sub

    <Fact>
    Public Sub Selecting_a_unit_clears_it_and_a_unit_that_is_gone_drops_out()
        f.SelectUnit(Flash_unit)
        Assert.Contains(Flash_unit & " <- *cls" & Environment.NewLine & Flash_unit & " <- syst:err?", f.UnitLog.ToString())
        Assert.True(f.Ui(Function() f.Main.Cmd_Upgrade.Enabled))
        ' Only the flash unit remains, so opening the EEPROM unit fails, the list is rebuilt
        ' without it, and no unit stays selected.
        f.SetBench(Units(0))
        f.Ui(Sub() f.Main.ListBox_DUT.SelectedItem = Eeprom_unit)
        Assert.Equal({Flash_unit}, f.Listed())
        Assert.False(DUT_select)
    End Sub

    <Fact>
    Public Sub Upgrade_programs_flash_and_EEPROM_units_with_progress()
        ' Each tuple holds the unit, the model its image must carry, and the target word that the
        ' log names.
        For Each unit In {(Flash_unit, "U7229M", "FLASH"), (Eeprom_unit, "U2S01A", "EEPROM")}
            f.SelectUnit(unit.Item1)
            f.Ui(Sub() f.Main.Cmd_Clear_lbl_update.PerformClick())
            f.Run(f.Main, "Upgrade_Common_Algorithm", f.Image(unit.Item2 & ".img", unit.Item2))
            Dim log = f.Log()
            Assert.Contains("Writing codes to " & unit.Item3 & "...", log)
            Assert.Contains("Programming in progress... (0%)", log)
            Assert.Contains("Upgrade completed.", log)
            Assert.Contains("Programming completed", log)
        Next
    End Sub

    <Fact>
    Public Sub Upgrade_refuses_a_wrong_file_a_wrong_image_and_an_unknown_target()
        ' The added unit has a known product ID (0x1C18) but boot target 3, which is neither flash
        ' (1) nor EEPROM (2).
        f.SetBench(Units(0), "USB0::0x2A8D::0x1C18::MY04::0::INSTR,U2S02A,3")
        f.SelectUnit(Flash_unit)
        ' The .bin extension is refused before the file is used, so the file need not exist.
        f.Run(f.Main, "Upgrade_Common_Algorithm", Path.Combine(f.Folder, "U7229M.bin"))
        Assert.EndsWith("Wrong file type!" & vbNewLine, f.Log())
        ' A U2S01A image offered to the U7229M unit fails the model check.
        f.Run(f.Main, "Upgrade_Common_Algorithm", f.Image("U2S01A.img", "U2S01A"))
        Assert.EndsWith("Wrong firmware image file!" & vbNewLine, f.Log())
        f.SelectUnit("USB0::0x2A8D::0x1C18::MY04::0::INSTR")
        f.Run(f.Main, "Upgrade_Common_Algorithm", f.Image("U2S02A.img", "U2S02A"))
        Assert.EndsWith("Target not supported!" & vbNewLine, f.Log())
    End Sub

    <Fact>
    Public Sub RST_and_Erase_reach_the_unit_and_drop_the_selection()
        ' Each job pairs a click handler with the commands the unit log must end with; Erase sends
        ' three commands in this order.
        For Each job In {("Cmd_RST_Click", " <- *rst"), ("Cmd_EraseFW_Click", " <- diag:boot:conf" & Environment.NewLine & Flash_unit & " <- serv:conf:boot" & Environment.NewLine & Flash_unit & " <- *rst")}
            f.SelectUnit(Flash_unit)
            f.Run(f.Main, job.Item1, Nothing, EventArgs.Empty)
            Assert.EndsWith(Flash_unit & job.Item2 & Environment.NewLine, f.UnitLog.ToString())
            Assert.False(DUT_select)
            Assert.Equal("", DUT_selection_info)
        Next
    End Sub

    <Fact>
    Public Sub A_device_change_keeps_a_present_unit_and_clears_a_gone_one()
        ' 0x219 is WM_DEVICECHANGE, sent here with no window handle or parameters.
        Dim device_change = Message.Create(IntPtr.Zero, &H219, IntPtr.Zero, IntPtr.Zero)
        f.SelectUnit(Flash_unit)
        f.UnitLog.GetStringBuilder().Clear()
        f.Run(f.Main, "WndProc", device_change)
        Assert.Equal(Flash_unit, DUT_selection_info)
        ' The session held open for the selected unit is closed when a device change, another selection or Find replaces it.
        f.Ui(Sub() f.Main.ListBox_DUT.SelectedItem = Eeprom_unit)
        f.SelectUnit(Flash_unit)
        ' Splitting on a word gives one more piece than the word occurs, so equal counts mean
        ' equally many sessions opened and closed.
        Dim count = Function(word As String) f.UnitLog.ToString().Split({word}, StringSplitOptions.None).Length
        Assert.Equal(count(" opened"), count(" closed"))
        ' With the flash unit gone, the next device change must clear the selection and list only
        ' the EEPROM unit.
        f.SetBench(Units(1))
        f.Run(f.Main, "WndProc", device_change)
        Assert.Equal("", DUT_selection_info)
        Assert.Equal({Eeprom_unit}, f.Listed())
    End Sub
End Class
