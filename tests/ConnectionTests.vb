Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Each test starts frmMain through ShownForm against a TapiServer or a hand-driven Peer on
''' loopback, then reads the status line and labels.
''' </summary>
Public Class ConnectionTests
    Private Const sHinweisPort As String = "Bitte überprüfen Sie die Port-Einstellung."

    <Fact>
    Public Sub Start_ConnectsRegistersAndShowsTheLastActivity()
        ' Port 0 lets the system pick a free loopback port, and server.Port reads back the port
        ' actually bound.
        Dim server As New TapiServer(0)
        ' This is set before the form connects, so it answers the form's GET_LAST_ACTIVITY; its
        ' eight fields are the status, extension, event icon, two event lines, error icon and two
        ' error lines.
        server.SetActivity("Anruf von 0301234|21|1|Eingehender Anruf|0301234 Max Muster|2|Leitung 2 gestört|seit 10:00")

        Using f As New ShownForm("127.0.0.1", server.Port, AddressOf server.Stop)
            ' WaitForStatus gives up after 15 seconds but still returns the current text, so a
            ' timeout fails here showing the status actually seen.
            Assert.Equal("letzte Aktivität: Anruf von 0301234", f.WaitForStatus("letzte"))
            Assert.Equal("Nebenstelle: 21", f.Read(Function() f.Form.lblInternalNumber.Text))
            Assert.Equal(1, f.Read(Function() f.Form.lblEventIcon.ImageIndex))
            Assert.Equal("Eingehender Anruf" & vbCrLf & "0301234 Max Muster", f.Read(Function() f.Form.lblEvent.Text))
            Assert.Equal(2, f.Read(Function() f.Form.lblEventErrorIcon.ImageIndex))
            Assert.Equal("Leitung 2 gestört" & vbCrLf & "seit 10:00", f.Read(Function() f.Form.lblEventError.Text))
            Assert.True(f.Read(Function() f.Form.lblEvent.Visible AndAlso Not f.Form.butVerbinden.Enabled))
        End Using
    End Sub

    ''' <summary>A line sent later replaces what is shown: five fields show "Keine Probleme", two only status and extension.</summary>
    <Fact>
    Public Sub LaterLines_ReplaceWhatIsShown_ByTheirNumberOfFields()
        Dim server As New TapiServer(0)
        server.SetActivity("A|1|2|E1|E2|2|F1|F2")

        Using f As New ShownForm("127.0.0.1", server.Port, AddressOf server.Stop)
            ' Waiting for the first line means the form is registered, and SetActivity pushes only
            ' to registered monitors, so the later lines reach it.
            f.WaitForStatus("letzte Aktivität: A")
            ' With five fields, the error part is expected to reset to icon 0 and "Keine
            ' Probleme".
            server.SetActivity("Anruf an 0307777|22|0|Ausgehender Anruf|0307777 Erika")
            Assert.Equal("letzte Aktivität: Anruf an 0307777", f.WaitForStatus("letzte Aktivität: Anruf"))
            Assert.Equal("Nebenstelle: 22", f.Read(Function() f.Form.lblInternalNumber.Text))
            Assert.Equal(0, f.Read(Function() f.Form.lblEventIcon.ImageIndex))
            Assert.Equal("Ausgehender Anruf" & vbCrLf & "0307777 Erika", f.Read(Function() f.Form.lblEvent.Text))
            Assert.Equal(0, f.Read(Function() f.Form.lblEventErrorIcon.ImageIndex))
            Assert.Equal("Keine Probleme", f.Read(Function() f.Form.lblEventError.Text))

            ' "|" splits into two empty fields, both shown as "-", while the event text from the
            ' previous line stays.
            server.SetActivity("|")
            Assert.Equal("letzte Aktivität: -", f.WaitForStatus("letzte Aktivität: -"))
            Assert.Equal("Nebenstelle: -", f.Read(Function() f.Form.lblInternalNumber.Text))
            Assert.Equal("Ausgehender Anruf" & vbCrLf & "0307777 Erika", f.Read(Function() f.Form.lblEvent.Text))
        End Using
    End Sub

    <Fact>
    Public Sub ConnectionErrors_AreShownInTheStatus()
        ' Binding port 0 and stopping again yields a port that was just free and now has no
        ' listener, so the connect is refused.
        Dim free As New TcpListener(IPAddress.Loopback, 0)
        free.Start()
        Dim iFreePort As Integer = CType(free.LocalEndpoint, IPEndPoint).Port
        free.Stop()
        Using f As New ShownForm("127.0.0.1", iFreePort)
            Assert.Equal("Verbindung mit 127.0.0.1 fehlgeschlagen." & vbCrLf & vbCrLf & sHinweisPort & vbCrLf &
                         "Die TAPI-Aktivitätsanzeige muss aktiviert sein (TAPI-Einstellungen).", f.WaitForStatus("Verbindung mit"))
        End Using

        ' The peer answers the registration with "FEHLER" instead of REGISTER_ACTIVITYMONITOR_OK,
        ' and the expected message then lacks the activity-monitor hint.
        Dim peer As New Peer()
        Using f As New ShownForm("127.0.0.1", peer.Port, AddressOf peer.Close)
            peer.Accept()
            Assert.Equal("REGISTER_ACTIVITYMONITOR", peer.ReadLine())
            peer.WriteLine("FEHLER")
            Assert.Equal("Verbindung mit 127.0.0.1 fehlgeschlagen." & vbCrLf & vbCrLf & sHinweisPort, f.WaitForStatus("Verbindung mit"))
        End Using

        ' The .invalid top-level domain is reserved and never resolves, so the name lookup fails
        ' and no port hint is expected.
        Using f As New ShownForm("unbekannt.invalid", 9297)
            Assert.Equal("Verbindung mit unbekannt.invalid fehlgeschlagen." & vbCrLf & vbCrLf & "Der angegebene TAPI-Server ist unbekannt.",
                         f.WaitForStatus("Verbindung mit"))
        End Using
    End Sub

    <Fact>
    Public Sub ServerGone_ShowsGetrennt_AndVerbindenReconnectsOnceItIsBack()
        Dim server As New TapiServer(0)
        Dim iPort As Integer = server.Port
        server.SetActivity("A|1")

        ' A lambda is used rather than AddressOf because it reads the variable server when Dispose
        ' runs, so it stops the instance created further down, not the first one.
        Using f As New ShownForm("127.0.0.1", iPort, Sub() server.Stop())
            f.WaitForStatus("letzte Aktivität: A")
            server.Stop()
            Assert.Equal("Verbindung mit 127.0.0.1 getrennt.", f.WaitForStatus("Verbindung mit"))
            Assert.True(f.Read(Function() f.Form.butVerbinden.Enabled))

            ' Listening again on the same port lets the server and port the form already holds
            ' reach the new server.
            server = New TapiServer(iPort)
            server.SetActivity("B|2")
            f.Run(Sub() f.Form.butVerbinden.PerformClick())
            Assert.Equal("letzte Aktivität: B", f.WaitForStatus("letzte"))
        End Using
    End Sub
End Class
