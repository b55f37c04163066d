Imports System.IO.Compression
Imports System.IO
Partial Module ProgramBytesStorage
    Public cyfwprog_byte_storage As String()
    Public CyBootProgrammer_byte_storage As String()
    Public FX3_FW_Upgrade_Console_zip_byte_storage As String()

    Public FX3_INSTALL_PATH As String = ""
    Public Cypress_file_folder As String
    Public cyfwprog_path As String 'path for this file (resides in a hidden folder in user folder)
    Public CyBootProgrammer_path As String

    Public default_FX3_INSTALL_PATH As String = "C:\Program Files (x86)\Cypress\EZ-USB FX3 SDK\1.3\"

    'send the bytes at a much slower pace to the EZ-USB-3556-61 to maximize data integrity
    Public cascaded_byte_size As Integer = 100

    Public cyfwprog_def_ext As String = "cyfwprog.exe"
    Public CyBootProgrammer_def_ext As String = "CyBootProgrammer.img"

    ''' <summary>
    ''' Plain concatenation, so current_dir_path must end with a path separator.
    ''' </summary>
    Public zip_location As String = current_dir_path + "FX3_FW_Upgrade_Console.zip"
    ''' <summary>
    ''' Strips the folder and ".zip", so the console unzips into current_dir_path +
    ''' "FX3_FW_Upgrade_Console", beside the archive.
    ''' </summary>
    Public unzip_location As String = current_dir_path + Path.GetFileNameWithoutExtension(zip_location)

End Module
