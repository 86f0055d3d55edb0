Imports System.IO

Public Class SettingsTests
    ''' <summary>
    ''' Each test class instance gets a random name, so each test starts without the file.
    ''' </summary>
    Private ReadOnly sIni As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".ini")

    <Fact>
    Public Sub GetIniItem_IsEmptyForMissingFileSectionOrKey_AndIgnoresCase()
        cSettings.sINI_File = sIni
        ' With no file yet, ReadLines gives an empty list, FindItem finds nothing and the result
        ' is empty.
        Assert.Equal("", cSettings.GetIniItem("ActivityMonitor_Port", "Client"))

        File.WriteAllLines(sIni, {"[Other]", "ActivityMonitor_Server=a", "[client]", "activitymonitor_port = 80"})
        Assert.Equal("", cSettings.GetIniItem("ActivityMonitor_Server", "Client"))
        Assert.Equal("", cSettings.GetIniItem("ActivityMonitor_Port", "Server"))
        ' "[client]" matches Client ignoring case, and both key and value are trimmed around "=".
        Assert.Equal("80", cSettings.GetIniItem("ActivityMonitor_Port", "Client"))
    End Sub

    <Fact>
    Public Sub WriteIniItem_CreatesWhatIsMissing_ReplacesInPlace_KeepsOtherLines()
        cSettings.sINI_File = sIni
        cSettings.bError = False
        cSettings.WriteIniItem("ActivityMonitor_Server", "a", "Client")
        Assert.Equal({"[Client]", "ActivityMonitor_Server=a"}, File.ReadAllLines(sIni))

        File.WriteAllLines(sIni, {"; Kommentar", "[CLIENT]", "ActivityMonitor_Server=a", "Other=1", "", "[Server]", "Port=1"})
        cSettings.WriteIniItem("ActivityMonitor_Server", "b", "Client")
        ' A missing key in an existing section goes after that section's last non-blank line, so
        ' it lands before the blank line.
        cSettings.WriteIniItem("ActivityMonitor_Port", "9297", "Client")
        ' An unknown section is appended, with its key, at the end of the file.
        cSettings.WriteIniItem("Port", "2", "Neu")
        Assert.Equal({"; Kommentar", "[CLIENT]", "ActivityMonitor_Server=b", "Other=1", "ActivityMonitor_Port=9297", "", "[Server]", "Port=1", "[Neu]", "Port=2"},
                     File.ReadAllLines(sIni))
        Assert.False(cSettings.bError)
    End Sub

    <Fact>
    Public Sub WriteIniItem_WhenTheFileCannotBeWritten_SetsBError()
        ' A directory at the INI path makes File.WriteAllLines throw, which WriteIniItem catches.
        Directory.CreateDirectory(sIni)
        cSettings.sINI_File = sIni
        cSettings.bError = False
        cSettings.WriteIniItem("ActivityMonitor_Server", "a", "Client")
        Assert.True(cSettings.bError)
    End Sub
End Class
