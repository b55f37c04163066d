Imports FX3FWUpgrade.Tests.ProgramFixture

''' <summary>
''' This class shares the fixture's one program and global state with the other "Program" test
''' classes.
''' </summary>
<Collection("Program")>
Public Class BootloaderModeTests
    Private ReadOnly f As ProgramFixture

    Public Sub New(fixture As ProgramFixture)
        f = fixture
        ' A line with a single field is a boot-mode device, so the bench holds the flash unit and
        ' one boot-mode device.
        f.SetBench(Units(0), Boot_device)
    End Sub

    ''' <summary>Bootloader mode, Find, and the boot-mode device selected.</summary>
    Private Sub SelectBootDevice()
        f.Ui(Sub()
                 ' system_check_ready_status is module state that outlives each test, so Syst
                 ' Check runs only until one check has succeeded.
                 If Not system_check_ready_status Then f.Main.Cmd_SystCheck.PerformClick()
                 f.Main.CB_BootloaderMode.Checked = True
                 f.Main.Cmd_FindDUT.PerformClick()
                 f.Main.ListBox_DUT.SelectedItem = Boot_device
             End Sub)
    End Sub

    <Fact>
    Public Sub Bootloader_mode_finds_the_boot_device_only_when_present()
        ' The checkbox is unchecked first so that checking it raises the change event even if an
        ' earlier test left it checked.
        f.Ui(Sub() f.Main.CB_BootloaderMode.Checked = False)
        f.Ui(Sub() f.Main.CB_BootloaderMode.Checked = True)
        ' The log holds exactly the warning, so switching modes leaves only that line.
        Assert.Equal("Do not connect more than 1 device in bootloader mode!" & vbNewLine, f.Log())
        Assert.Equal("Load", f.Ui(Function() f.Main.Cmd_Upgrade.Text))
        SelectBootDevice()
        Assert.Equal({Boot_device}, f.Listed())
        Assert.True(f.Ui(Function() f.Main.Cmd_Upgrade.Enabled))
        ' The bench now has units but no boot-mode device, so Find in bootloader mode lists
        ' nothing.
        f.SetBench(ProgramFixture.Units)
        f.Ui(Sub() f.Main.Cmd_FindDUT.PerformClick())
        Assert.Equal(0, f.Ui(Function() f.Main.ListBox_DUT.Items.Count))
    End Sub

    <Fact>
    Public Sub Load_to_flash_and_to_RAM_from_the_bootloader_window()
        ' Each tuple holds the bootloader window's button name, the target in the console's reply,
        ' and whether "Programming completed" should follow; loading to RAM expects no such line.
        For Each load In {("Cmd_FLASH", "FLASH", True), ("Cmd_RAM", "RAM", False)}
            SelectBootDevice()
            f.Run(f.Main, "Upgrade_Common_Algorithm", f.Image("load.img", "U7229M"))
            Dim boot = f.Bootloader()
            ' In bootloader mode an accepted image opens the bootloader window and hides the main
            ' one.
            Assert.True(f.Ui(Function() boot.Visible And Not f.Main.Visible))
            f.Ui(Sub()
                     boot.lbl_update.Clear()
                     DirectCast(boot.Controls(load.Item1), Button).PerformClick()
                 End Sub)
            Dim boot_log = f.Ui(Function() boot.lbl_update.Text)
            Assert.Contains("Load to " & load.Item2 & " completed.", boot_log)
            Assert.Equal(load.Item3, boot_log.Contains("Programming completed"))
            Assert.True(f.Ui(Function() f.Main.Visible And Not boot.Visible))
            Assert.EndsWith("Please disconnect and reconnect USB cable." & vbNewLine, f.Log())
        Next
    End Sub

    <Fact>
    Public Sub Load_refuses_a_wrong_image_and_closing_the_window_brings_the_main_one_back()
        SelectBootDevice()
        Dim no_fwid = Path.Combine(f.Folder, "no_fwid.img")
        File.WriteAllText(no_fwid, "CY")
        f.Run(f.Main, "Upgrade_Common_Algorithm", no_fwid)
        Assert.EndsWith("Wrong firmware image file!" & vbNewLine, f.Log())
        Assert.True(f.Ui(Function() f.Main.Visible))
        f.Run(f.Main, "Upgrade_Common_Algorithm", f.Image("load.img", "U7229M"))
        Dim boot = f.Bootloader()
        ' Closing the bootloader window must bring the main window back.
        f.Ui(Sub() boot.Close())
        Assert.True(f.Ui(Function() f.Main.Visible And Not boot.Visible))
    End Sub
End Class
