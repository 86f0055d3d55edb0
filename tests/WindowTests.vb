Imports System.ComponentModel
Imports System.Diagnostics
Imports System.IO
Imports System.Threading

''' <summary>
''' These tests cover the window's own behaviour: settings mode, the port field, the tray icon,
''' hiding on close and the two ways the program ends.
''' </summary>
Public Class WindowTests
    ''' <summary>
    ''' These are Windows message numbers; WM_QUERYENDSESSION is Friend because the SessionEnd
    ''' module sends it too.
    ''' </summary>
    Private Const WM_SETTEXT As Integer = &HC
    Friend Const WM_QUERYENDSESSION As Integer = &H11

    <Fact>
    Public Sub Settings_ShowCancelAndApply_WriteTheIniAndReconnect()
        Dim server As New TapiServer(0)
        server.SetActivity("A|1")

        ' No INI is written, so the server reaches the form only through the settings applied
        ' below.
        Using f As New ShownForm(Nothing, 0, AddressOf server.Stop)
            f.Run(Sub() f.Form.butEinstellungen.PerformClick())
            Assert.True(f.Read(Function() f.Form.txtTAPIServer.Visible AndAlso f.Form.txtPort.Visible AndAlso Not f.Form.butVerbinden.Enabled))
            Assert.Equal("&Abbrechnen|Ü&bernehmen", f.Read(Function() f.Form.butEinstellungen.Text & "|" & f.Form.butBeenden.Text))

            ' Cancelling discards the typed server and restores an empty server and the default
            ' port.
            f.Run(Sub()
                      f.Form.txtTAPIServer.Text = "verworfen"
                      f.Form.butEinstellungen.PerformClick()
                  End Sub)
            Assert.False(f.Read(Function() f.Form.txtTAPIServer.Visible OrElse f.Form.txtPort.Visible))
            Assert.Equal("|9297", f.Read(Function() f.Form.txtTAPIServer.Text & "|" & f.Form.txtPort.Text))
            Assert.Equal("&Einstellungen|&Beenden", f.Read(Function() f.Form.butEinstellungen.Text & "|" & f.Form.butBeenden.Text))

            ' A single Run call makes opening settings, typing and applying happen in this order
            ' on the form's thread.
            f.Run(Sub()
                      f.Form.butEinstellungen.PerformClick()
                      f.Form.txtTAPIServer.Text = " 127.0.0.1 "
                      f.Form.txtPort.Text = CStr(server.Port)
                      f.Form.butBeenden.PerformClick()
                  End Sub)
            Assert.Equal("letzte Aktivität: A", f.WaitForStatus("letzte"))
            ' cSettings is a module with a shared file path, so pointing it at the form's INI
            ' reads back what the form saved.
            cSettings.sINI_File = f.IniFile
            Assert.Equal("127.0.0.1", cSettings.GetIniItem("ActivityMonitor_Server", "Client"))
            Assert.Equal(CStr(server.Port), cSettings.GetIniItem("ActivityMonitor_Port", "Client"))
        End Using
    End Sub

    <Fact>
    Public Sub Settings_FailedSave_KeepsTheConnection_AndSettingsOpenAgain()
        Dim server As New TapiServer(0)
        server.SetActivity("A|1")

        Using f As New ShownForm("127.0.0.1", server.Port, AddressOf server.Stop)
            f.WaitForStatus("letzte Aktivität: A")
            ' Replacing the INI with a directory makes saving fail, as in SettingsTests.
            File.Delete(f.IniFile)
            Directory.CreateDirectory(f.IniFile)
            f.Run(Sub()
                      f.Form.butEinstellungen.PerformClick()
                      f.Form.txtPort.Text = "1"
                      f.Form.butBeenden.PerformClick()
                  End Sub)
            ' After the failed save, the settings button is usable and the existing connection
            ' still delivers lines.
            Assert.True(f.Read(Function() f.Form.butEinstellungen.Enabled))

            server.SetActivity("B|2")
            Assert.Equal("letzte Aktivität: B", f.WaitForStatus("letzte Aktivität: B"))
            f.Run(Sub() f.Form.butEinstellungen.PerformClick())
            Assert.True(f.Read(Function() f.Form.txtPort.Visible))
        End Using
    End Sub

    <Fact>
    Public Sub PortField_TakesAtMostFourDigits_AndIsNormalizedOnLeaving()
        Using f As New ShownForm(Nothing, 0)
            ' Taken sets the text and caret, raises OnKeyPress on the form's thread, and reports
            ' whether the key was let through (not Handled).
            Dim Taken = Function(sText As String, c As Char, bSelectAll As Boolean) As Boolean
                            Dim e As New KeyPressEventArgs(c)
                            f.Run(Sub()
                                      f.Form.txtPort.Text = sText
                                      If bSelectAll Then f.Form.txtPort.SelectAll() Else f.Form.txtPort.Select(sText.Length, 0)
                                  End Sub)
                            f.Raise(f.Form.txtPort, "OnKeyPress", e)
                            Return Not e.Handled
                        End Function
            Assert.True(Taken("929", "7"c, False))
            ' With the caret after "9297", a fifth digit is refused, but with all text selected
            ' the same digit is taken.
            Assert.False(Taken("9297", "1"c, False))
            Assert.True(Taken("9297", "1"c, True))
            ' ChrW(8) is Backspace, accepted even at four digits, while a letter is refused.
            Assert.True(Taken("9297", ChrW(8), False))
            Assert.False(Taken("", "a"c, False))

            Dim Left = Function(sText As String) As String
                           f.Run(Sub() f.Form.txtPort.Text = sText)
                           f.Raise(f.Form.txtPort, "OnValidating", New CancelEventArgs())
                           Return f.Read(Function() f.Form.txtPort.Text)
                       End Function
            ' An empty field becomes the default 9297, leading zeros are dropped, and "0" is
            ' expected as "1".
            Assert.Equal("9297", Left(""))
            Assert.Equal("80", Left("0080"))
            Assert.Equal("1", Left("0"))
        End Using
    End Sub

    <Fact>
    Public Sub TrayClick_BringsTheWindowForward_AndAsksForTheLastActivity()
        ' The held peer's accept queue is full, so the form's first connect stays pending until
        ' Release.
        Dim peer As New Peer(bHold:=True)

        Using f As New ShownForm("127.0.0.1", peer.Port, AddressOf peer.Close)
            ' A click while the first connect is pending leaves that attempt running.
            f.Raise(f.Form.ni, "OnClick", EventArgs.Empty)
            ' The pause gives the tray click time to act, and the status must still show the
            ' pending attempt.
            Thread.Sleep(1000)
            Assert.Equal("Verbindung zu 127.0.0.1 wird hergestellt...", f.Status())
            ' Release frees the queue slot, so Register can accept the form's connect.
            peer.Release()
            peer.Register("A|1")
            f.WaitForStatus("letzte Aktivität: A")
            ' Close only hides the window, which shows as Opacity 0.
            f.Run(Sub() f.Form.Close())
            Assert.Equal(0.0, f.Read(Function() f.Form.Opacity))

            f.Raise(f.Form.ni, "OnClick", EventArgs.Empty)
            Assert.Equal(1.0, f.Read(Function() f.Form.Opacity))
            ' The tray click itself sends GET_LAST_ACTIVITY, which is answered here by hand.
            Assert.Equal("GET_LAST_ACTIVITY", peer.ReadLine())
            peer.WriteLine("B|2")
            Assert.Equal("letzte Aktivität: B", f.WaitForStatus("letzte Aktivität: B"))
        End Using
    End Sub

    <Fact>
    Public Sub Close_HidesTheWindow_ButNotWhileSettingsAreOpen_AndTitleXCloses()
        Using f As New ShownForm(Nothing, 0)
            f.Run(Sub()
                      f.Form.butEinstellungen.PerformClick()
                      f.Form.Close()
                  End Sub)
            Assert.Equal(1.0, f.Read(Function() f.Form.Opacity))

            ' This click leaves settings again, so this Close hides the window while the message
            ' loop keeps running.
            f.Run(Sub()
                      f.Form.butEinstellungen.PerformClick()
                      f.Form.Close()
                  End Sub)
            Assert.Equal(0.0, f.Read(Function() f.Form.Opacity))
            Assert.Equal(FormBorderStyle.SizableToolWindow, f.Read(Function() f.Form.FormBorderStyle))
            Assert.False(f.Closed)

            f.Run(Sub() f.Form.Text = "X")
            ' Setting the title may already end the loop; if it has not, WndProc gets the
            ' WM_SETTEXT directly.
            If Not f.Closed Then f.Raise(f.Form, "WndProc", Message.Create(f.Form.Handle, WM_SETTEXT, IntPtr.Zero, IntPtr.Zero))
            Assert.True(ShownForm.WaitUntil(Function() f.Closed))
        End Using
    End Sub

    ''' <summary>The session end ends the whole program, so it runs in a child process (see SessionEnd.Main).</summary>
    <Fact>
    Public Sub SessionEnd_EndsTheProgram()
        ' The test assembly itself runs under mono as its own program, and the exit code tells
        ' whether the form ended the process.
        Dim child As Process = Process.Start(New ProcessStartInfo("mono", """" & New Uri(GetType(WindowTests).Assembly.CodeBase).LocalPath & """") With {.UseShellExecute = False})
        Assert.True(child.WaitForExit(20000))
        Assert.Equal(0, child.ExitCode)
    End Sub

    <Fact>
    Public Sub Beenden_AsksFirst_NoKeepsAll_YesClosesTheConnectionAndEnds()
        Dim peer As New Peer()

        Using f As New ShownForm("127.0.0.1", peer.Port, AddressOf peer.Close)
            peer.Register("A|1")
            f.WaitForStatus("letzte Aktivität: A")

            Assert.Equal("TAPI-Aktivitätsanzeige beenden", f.AnswerBeenden(DialogResult.No))
            peer.WriteLine("B|2")
            Assert.Equal("letzte Aktivität: B", f.WaitForStatus("letzte Aktivität: B"))

            f.AnswerBeenden(DialogResult.Yes)
            ' Nothing means the peer's stream ended, so the form closed its connection after Yes.
            Assert.Null(peer.ReadLine())
            Assert.True(ShownForm.WaitUntil(Function() f.Closed))
        End Using
    End Sub
End Class

''' <summary>
''' The child process of SessionEnd_EndsTheProgram: shows frmMain and hands it WM_QUERYENDSESSION as Windows
''' does at the end of the session. The program ends the process itself (exit code 0); 1 means it did not.
''' </summary>
Module SessionEnd
    Sub Main()
        Using f As New ShownForm(Nothing, 0)
            ' Both message parameters are zero, and the program is expected to end the process
            ' while handling this message.
            f.Raise(f.Form, "WndProc", Message.Create(f.Form.Handle, WindowTests.WM_QUERYENDSESSION, IntPtr.Zero, IntPtr.Zero))
        End Using
        Environment.Exit(1)
    End Sub
End Module
