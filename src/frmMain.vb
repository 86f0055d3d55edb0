' Main window of a tray utility that keeps a TCP connection to a TAPI activity server and shows
' the last reported telephony activity. On first activation it reads the server and port from an
' INI file and starts InitListener on a background thread. InitListener connects, performs the
' REGISTER handshake, starts Listen on a second thread and requests the last activity. Listen
' turns each received line into label text through RefreshInfoText and reconnects when the stream
' fails. Worker threads change controls only through Invoke, and bOnShutdown and bEinstellungen
' tell them whether to stay quiet or reconnect.
Imports System.Threading
Imports System.Net.Sockets
Imports System.IO

Partial Public Class frmMain
    Const bMaskInternalNumber As Boolean = False ' Nebenstellen-Nummer 

    ''' <summary>
    ''' Hint texts appended to connection error messages in InitListener.
    ''' </summary>
    Const sHinweisPort As String = "Bitte überprüfen Sie die Port-Einstellung."
    Const sHinweisEinstellungen As String = "Die TAPI-Aktivitätsanzeige muss aktiviert sein (TAPI-Einstellungen)."
    Private bDoShutDown As Boolean
    ''' <summary>
    ''' The connection objects are shared by the UI thread and both worker threads, and each
    ''' reconnect path closes and replaces them.
    ''' </summary>
    Private stream As NetworkStream
    Private streamw As StreamWriter
    Private streamr As StreamReader
    Private client As TcpClient
    ''' <summary>
    ''' Created at construction and first started in frmMain_Activated; each reconnect path assigns
    ''' a new thread, because a finished Thread cannot be restarted.
    ''' </summary>
    Private thInitListener As New Thread(AddressOf InitListener)
    Private thListen As Thread
    Private sTAPIServer As String = ""
    Private sPort As String = ""
    ''' <summary>
    ''' True while the server/port editor is open; it disables the connect button and stops Listen
    ''' from reconnecting after an error.
    ''' </summary>
    Private bEinstellungen As Boolean
    ''' <summary>
    ''' True while the exit confirmation is shown, so FormClosing brings the window forward instead
    ''' of hiding it.
    ''' </summary>
    Private bExitQuestion As Boolean

    Private Const WM_QUERYENDSESSION As Integer = &H11
    Private Const WM_SETTEXT As Integer = &HC
    ''' <summary>
    ''' Set on session end or confirmed exit; InitListener, Listen's error handler,
    ''' CheckConnectedClient and WndProc check it so nothing reconnects or updates the UI during
    ''' teardown.
    ''' </summary>
    Private bOnShutdown As Boolean = False

    Private Sub frmMain_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Static, so the setup below runs on the first visible activation only; later activations
        ' return at once.
        Static bActivated As Boolean

        If Not Visible Then
            Exit Sub
        End If
        If bActivated Then
            Exit Sub
        End If
        bActivated = True
        Activate()
        BringToFront()
        Me.TopMost = True
        ' Einstellungen über die Datei TAPI.ini lesen
        ReadSettings()
        ' Starts the first connection attempt. The 3-second sleep blocks the UI thread, so the
        ' worker's Invoke calls are only processed afterwards or during DoEvents.
        thInitListener.Start()
        Application.DoEvents()
        Thread.Sleep(3000)
        ' Opacity 0 hides the window while the tray icon is shown and the layout is rebuilt;
        ' ShowForm restores it to 1 at the end.
        Opacity = 0
        ni.Visible = True
        lblBorder.Visible = False
        lblStatus.Visible = True
        lblBottom.Visible = True
        lblBottom.BringToFront()

        butVerbinden.Visible = True
        butEinstellungen.Visible = True
        butBeenden.Visible = True
        butVerbinden.BringToFront()
        butEinstellungen.BringToFront()
        butBeenden.BringToFront()

        ' Mitteilungslabel sichtbar machen, Statuslabel anpassen, Formulareigenschaften anpassen
        SetEventLabelVisible(True)
        ' The event labels are made visible only so their stacked positions can be measured; the
        ' form height is the bottom of lblEventError plus the footer height plus a 10-pixel
        ' margin.
        Height = lblEventError.Top + lblEventError.Height + lblBottom.Height + 10
        lblStatus.Height = lblBottom.Top - lblStatus.Top
        CenterToScreen()

        ' Mitteilungslabel verstecken
        SetEventLabelVisible(False)

        ' Fenster anzeigen
        ShowForm()
    End Sub

    ''' <summary>
    ''' Runs on a worker thread, so every control change goes through Invoke. Each path ends at
    ''' INITEND, which enables the buttons again.
    ''' </summary>
    Private Sub InitListener()
        If bOnShutdown Then
            Return
        End If

        ' A missing server or port skips the connection attempt and only shows which value is
        ' missing.
        If (sTAPIServer = "") Or (sPort = "") Then
            Invoke(Sub() SetEventLabelVisible(False))

            If (sTAPIServer = "") Then
                Invoke(Sub() SetStatusText("Kein TAPI-Server angegeben."))
            Else
                Invoke(Sub() SetStatusText("Kein Port angegeben."))
            End If
            GoTo INITEND
        End If

        Try
            Invoke(Sub() SetStatusText("Verbindung zu " & sTAPIServer & " wird hergestellt..."))
            Invoke(Sub() SetButtonVerbindenEnabled(False))
            Invoke(Sub() SetButtonEinstellungenEnabled(False))
            client = New TcpClient()
            ' CInt succeeds here because txtPort accepts only digits and validation replaces an
            ' empty value.
            client.Connect(sTAPIServer, CInt(sPort))

            If client.Connected Then
                stream = client.GetStream()
                streamw = New StreamWriter(stream)
                streamr = New StreamReader(stream)

                ' If the handshake fails or times out, the writer, reader and client are closed
                ' and cleared so the next attempt starts without them.
                If Not Register() Then
                    Invoke(Sub() SetEventLabelVisible(False))
                    Invoke(Sub() SetStatusText("Verbindung mit " & sTAPIServer & " fehlgeschlagen." & vbCrLf & vbCrLf & sHinweisPort))
                    If streamw IsNot Nothing Then
                        Try
                            streamw.Close()
                        Catch
                        End Try
                        streamw = Nothing
                    End If
                    If streamr IsNot Nothing Then
                        Try
                            streamr.Close()
                        Catch
                        End Try
                        streamr = Nothing
                    End If
                    If client IsNot Nothing Then
                        Try
                            client.Close()
                        Catch
                        End Try
                        client = Nothing
                    End If
                    GoTo INITEND
                End If

                ' Listen reads on its own thread from here on. After a one-second pause the status
                ' text is cleared and GET_LAST_ACTIVITY is sent; its reply arrives through Listen.
                thListen = New Thread(AddressOf Me.Listen)
                thListen.Start()
                Thread.Sleep(1000)

                Invoke(Sub() SetStatusText(""))
                Invoke(Sub() SetEventLabelVisible(True))
                GetActivityInfo()
            Else
                Invoke(Sub() SetEventLabelVisible(False))
                Invoke(Sub() SetStatusText("Verbindung mit " & sTAPIServer & " fehlgeschlagen."))
            End If
        Catch ex As SocketException
            Invoke(Sub() SetEventLabelVisible(False))

            ' HostNotFound gets its own message; every other socket error shows the port and
            ' settings hints.
            If ex.ErrorCode = SocketError.HostNotFound Then
                Invoke(Sub() SetStatusText("Verbindung mit " & sTAPIServer & " fehlgeschlagen." & vbCrLf & vbCrLf & "Der angegebene TAPI-Server ist unbekannt."))
            Else
                Invoke(Sub() SetStatusText("Verbindung mit " & sTAPIServer & " fehlgeschlagen." & vbCrLf & vbCrLf & sHinweisPort & vbCrLf & sHinweisEinstellungen))
            End If
        End Try
' All paths meet here; SetButtonVerbindenEnabled still keeps the connect button disabled while
' connected or while the settings editor is open.
INITEND:
        Invoke(Sub() SetButtonVerbindenEnabled(True))
        Invoke(Sub() SetButtonEinstellungenEnabled(True))
    End Sub

    ''' <summary>
    ''' The connect button is enabled only when the settings editor is closed and the event labels
    ''' are hidden, which means there is no active connection.
    ''' </summary>
    Private Sub SetButtonVerbindenEnabled(ByVal bEnable As Boolean)
        If bEinstellungen Then
            butVerbinden.Enabled = False
            Exit Sub
        End If

        If bEnable Then
            butVerbinden.Enabled = Not lblEvent.Visible
            Exit Sub
        End If
        butVerbinden.Enabled = False
    End Sub

    Private Sub SetButtonEinstellungenEnabled(ByVal bEnable As Boolean)
        butEinstellungen.Enabled = bEnable
    End Sub

    ''' <summary>
    ''' Stacks the event rows below lblStatus: icon 30 pixels lower, text 2 pixels below the icon,
    ''' then the divider, the last-error row and the error text, each placed from the bottom of the
    ''' row above.
    ''' </summary>
    Private Sub SetEventLabelVisible(ByVal bVisible As Boolean)
        lblEventIcon.Visible = bVisible
        lblEventIcon.Top = lblStatus.Top + 30
        lblEventIcon.BringToFront()
        lblEvent.Visible = bVisible
        lblEvent.Top = lblEventIcon.Top + 2
        lblEvent.BringToFront()
        lblLineError.Visible = bVisible
        lblLineError.Top = lblEvent.Top + lblEvent.Height + 4
        lblLineError.BringToFront()
        lblLastError.Visible = bVisible
        lblLastError.Top = lblLineError.Top + 4
        lblLastError.BringToFront()
        lblEventErrorIcon.Visible = bVisible
        lblEventErrorIcon.Top = lblLastError.Top + lblLastError.Height + 4
        lblEventErrorIcon.BringToFront()

        lblEventError.Visible = bVisible
        lblEventError.Top = lblEventErrorIcon.Top + 2
        lblEventError.BringToFront()

        lblInternalNumber.Visible = bVisible
        lblInternalNumber.BringToFront()

        ' The lower rows are placed again after the visibility changes, starting from lblEvent's
        ' current height.
        lblLineError.Top = lblEvent.Top + lblEvent.Height + 4
        lblLastError.Top = lblLineError.Top + 4
        lblEventErrorIcon.Top = lblLastError.Top + lblLastError.Height + 4
        lblEventError.Top = lblEventErrorIcon.Top + 2

    End Sub

    ''' <summary>
    ''' Worker-thread read loop. In VB a Nothing string equals "", so an empty line and end of
    ''' stream both take the else branch.
    ''' </summary>
    Private Sub Listen()
        ' Static, so the flag survives across later Listen threads; it marks that data has arrived
        ' since the last disconnect message.
        Static bActive As Boolean
        Dim AccessData As String

        Try
            Do While client.Connected
                AccessData = streamr.ReadLine()
                If AccessData <> "" Then
                    bActive = True
                    Invoke(Sub() RefreshInfoText(AccessData))
                Else
                    ' The disconnect message is shown only once after data has flowed; idle empty
                    ' reads only wait a second.
                    If bActive Then
                        'Verbindung getrennt:
                        bActive = False
                        Invoke(Sub() SetEventLabelVisible(False))
                        Invoke(Sub() SetButtonVerbindenEnabled(True))
                        Invoke(Sub() SetStatusText("Verbindung mit " & sTAPIServer & " getrennt."))
                        ' Closing ends this loop and lets CheckConnectedClient see the connection as lost.
                        client.Close()
                    End If

                    Application.DoEvents()
                    Thread.Sleep(1000)
                End If
            Loop
        Catch
            ' Closing the streams during exit makes ReadLine throw; bOnShutdown makes that end the
            ' thread silently.
            If bOnShutdown Then
                Exit Sub
            End If
            Invoke(Sub() SetEventLabelVisible(False))
            Invoke(Sub() SetButtonVerbindenEnabled(True))
            Invoke(Sub() SetStatusText("Verbindung mit " & sTAPIServer & " getrennt."))

            ' While the settings editor is open, the apply path in butBeenden_Click does the
            ' reconnect itself, so no new attempt is started here.
            If Not bEinstellungen Then
                Try
                    streamw.Close()
                Catch
                End Try
                Try
                    streamr.Close()
                Catch
                End Try
                Try
                    client.Close()
                Catch
                End Try
                client = New TcpClient
                thInitListener = New Thread(AddressOf InitListener)
                thInitListener.Start()

            End If
        End Try
    End Sub

    Private Sub SetStatusText(ByVal sStatusText As String)

        lblStatus.Text = sStatusText

    End Sub

    ''' <summary>
    ''' Parses a pipe-separated server line: 0 activity, 1 extension, 2 event icon index, 3 and 4
    ''' event text lines, 5 error icon index, 6 and 7 error text lines. Empty activity or extension
    ''' fields are shown as "-".
    ''' </summary>
    Private Sub RefreshInfoText(ByVal sActivityInfo As String)

        Dim sActivityInfoArr() As String
        Dim sActivity As String
        Dim sInternalNumber As String

        sActivityInfoArr = sActivityInfo.Split("|"c)
        sActivity = sActivityInfoArr(0)
        If (sActivity = "") Then
            sActivity = "-"
        End If

        lblStatus.Text = "letzte Aktivität: " & sActivity

        ' Beschriftung für Telefonnummer anpassen:
        sInternalNumber = sActivityInfoArr(1)
        If (sInternalNumber = "") Then
            sInternalNumber = "-"
        End If

        lblInternalNumber.Text = "Nebenstelle: " & sInternalNumber
        ' Right-aligns the extension label with the divider line.
        lblInternalNumber.Left = lblLineError.Right - lblInternalNumber.Width

        ' A line with only two fields, such as "Anruf|21", updates the status and extension and
        ' leaves the event rows unchanged.
        If sActivityInfoArr.Length <= 2 Then
            Exit Sub
        End If

        lblEventIcon.ImageIndex = CInt(sActivityInfoArr(2))
        lblEvent.Text = sActivityInfoArr(3) & vbCrLf & sActivityInfoArr(4)

        ' Five fields such as "A|21|1|B|C" have no error part, so icon 0 and "Keine Probleme" are
        ' shown; eight fields fill the error row from fields 5 to 7.
        If sActivityInfoArr.Length <= 5 Then
            'Prüfen, dass auch Fehlertext übermittelt wurde:
            lblEventErrorIcon.ImageIndex = 0
            lblEventError.Text = "Keine Probleme"
        Else
            lblEventErrorIcon.ImageIndex = CInt(sActivityInfoArr(5))
            lblEventError.Text = sActivityInfoArr(6) & vbCrLf & sActivityInfoArr(7)

        End If

    End Sub

    ''' <summary>
    ''' When bOnShutdown is set, every message goes straight to the base class, so the shutdown and
    ''' "X" handling below runs at most until shutdown starts.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If bOnShutdown Then
            MyBase.WndProc(m)
            Exit Sub
        End If
        ' WM_QUERYENDSESSION (&H11) arrives when the Windows session ends. bOnShutdown is set
        ' first so FormClosing and the worker threads do not block the close, then the process
        ' exits.
        If m.Msg = WM_QUERYENDSESSION Then
            'Herunterfahren
            bOnShutdown = True
            MyBase.WndProc(m)
            Me.Close()
            Application.Exit()
            ' Under Mono a tray icon left to its finalizer at process end hangs or crashes the exit.
            ni.Dispose()
            End
        ElseIf m.Msg = WM_SETTEXT Then
            ' Meldung zum Beenden
            MyBase.WndProc(m)
            ' Another process can close the form by setting the window title to "X"; FormClosing
            ' lets the close go through for that title.
            If Me.Text = "X" Then
                Me.Close()
            End If
        Else
            MyBase.WndProc(m)
        End If

    End Sub

    ''' <summary>
    ''' Sends REGISTER_ACTIVITYMONITOR and returns True only if the first reply line is exactly
    ''' REGISTER_ACTIVITYMONITOR_OK. A write failure, a timeout or any other answer returns False.
    ''' </summary>
    Private Function Register() As Boolean

        Dim answer As String

        Try
            If streamw IsNot Nothing Then
                streamw.WriteLine("REGISTER_ACTIVITYMONITOR")
                streamw.Flush()
            End If

            ' A server that accepts but never answers would hold the connect thread for good.
            stream.ReadTimeout = 10000
            answer = streamr.ReadLine()
            ' Listen must block without a time limit between events, so the timeout applies only
            ' to the handshake.
            stream.ReadTimeout = Timeout.Infinite
            If answer = "REGISTER_ACTIVITYMONITOR_OK" Then
                Return True
            End If
        Catch
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Write errors are ignored; a broken connection is detected by Listen or CheckConnectedClient.
    ''' </summary>
    Private Sub GetActivityInfo()

        Try
            If streamw IsNot Nothing Then
                streamw.WriteLine("GET_LAST_ACTIVITY")
                streamw.Flush()
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' A tray click refreshes the activity when connected, or starts a reconnect if not, and then
    ''' shows the window.
    ''' </summary>
    Private Sub ni_Click(sender As Object, e As System.EventArgs) Handles ni.Click

        If CheckConnectedClient() Then
            GetActivityInfo()
        End If
        ShowForm()
        GC.Collect()
        GC.WaitForPendingFinalizers()

    End Sub

    ''' <summary>
    ''' Returns True only with a live connection. Otherwise it closes the old objects and starts a
    ''' new InitListener unless one is still running.
    ''' </summary>
    Private Function CheckConnectedClient() As Boolean

        If bOnShutdown Then
            Return False
        End If

        Dim bConnected As Boolean
        Try
            ' A client that is Nothing throws here and is treated as disconnected.
            bConnected = client.Connected
        Catch
            bConnected = False
        End Try

        If Not bConnected Then
            ' A connection attempt still running is left to finish; closing the client under it
            ' would fail it and start a second one.
            If thInitListener.IsAlive Then
                Return False
            End If
            If streamw IsNot Nothing Then
                streamw.Close()
            End If
            If streamr IsNot Nothing Then
                streamr.Close()
            End If
            If client IsNot Nothing Then
                client.Close()
            End If
            thInitListener = New Thread(AddressOf InitListener)
            thInitListener.Start()

            Return False

        End If
        ' Called on the UI thread, so Invoke runs the update directly.
        Invoke(Sub() SetButtonEinstellungenEnabled(True))

        Return True

    End Function

    ''' <summary>
    ''' This button has two roles: with the settings editor open it reads "Übernehmen" and applies
    ''' the new server and port; otherwise it ends the program after confirmation.
    ''' </summary>
    Private Sub butBeenden_Click(sender As System.Object, e As System.EventArgs) Handles butBeenden.Click

        Dim iResult As DialogResult

        If bEinstellungen Then
            lblTAPIServer.Visible = False
            txtTAPIServer.Visible = False
            sTAPIServer = txtTAPIServer.Text.Trim()
            lblPort.Visible = False
            txtPort.Visible = False
            sPort = txtPort.Text.Trim()

            butEinstellungen.Enabled = False
            butEinstellungen.Text = "&Einstellungen"
            butBeenden.Text = "&Beenden"

            ' Only after a successful save is the connection closed. The listener is waited for,
            ' and only then is a single new InitListener started. bEinstellungen stays True while
            ' waiting so Listen's error handler does not reconnect as well.
            If SaveSettings() Then

                If streamw IsNot Nothing Then
                    streamw.Close()
                End If
                If streamr IsNot Nothing Then
                    streamr.Close()
                End If
                If client IsNot Nothing Then
                    client.Close()
                End If
                ' Listen's error handler calls Invoke, which needs the UI thread to process
                ' messages; DoEvents in the wait loop lets those calls finish instead of
                ' deadlocking.
                If thListen IsNot Nothing Then
                    Do Until Not thListen.IsAlive
                        Application.DoEvents()
                        Thread.Sleep(500)
                    Loop
                End If

                client = New TcpClient
                thInitListener = New Thread(AddressOf Me.InitListener)
                thInitListener.Start()
            Else
                butEinstellungen.Enabled = True
            End If

            bEinstellungen = False

        Else
            bExitQuestion = True
            iResult = MessageBox.Show("selnoTor TAPI-Aktivitätsanzeige wirklich beenden?", "TAPI-Aktivitätsanzeige beenden", _
                                      MessageBoxButtons.YesNo, _
                                      MessageBoxIcon.Question, _
                                      MessageBoxDefaultButton.Button2)

            If iResult = DialogResult.Yes Then
                ' bOnShutdown makes the worker threads end quietly once their streams are closed.
                ' Removing the FormClosing handler stops Close from being cancelled and turned
                ' into hiding.
                bOnShutdown = True
                RemoveHandler Me.FormClosing, AddressOf Me.frmMain_FormClosing

                Try
                    streamw.Close()
                Catch
                End Try
                Try
                    streamr.Close()
                Catch
                End Try
                Try
                    client.Close()
                Catch
                End Try
                streamw = Nothing
                streamr = Nothing
                client = Nothing

                ' Both worker threads are waited for with DoEvents, so their pending Invoke calls
                ' can still finish before the form closes.
                If thListen IsNot Nothing Then
                    Do Until Not thListen.IsAlive
                        Application.DoEvents()
                        Thread.Sleep(500)
                    Loop
                End If
                If thInitListener IsNot Nothing Then
                    Do Until Not thInitListener.IsAlive
                        Application.DoEvents()
                        Thread.Sleep(500)
                    Loop
                End If

                ni.Dispose()
                Me.Close()
            End If

            bExitQuestion = False
        End If

    End Sub

    ''' <summary>
    ''' Makes the window visible again after it was hidden with Opacity 0 and the tool-window
    ''' border.
    ''' </summary>
    Private Sub ShowForm()

        Me.TopMost = True
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
        Me.ShowIcon = True
        Me.Opacity = 1
        Me.BringToFront()
        Me.Activate()

    End Sub

    ''' <summary>
    ''' Toggles the settings editor. Cancelling puts the saved server and port back into the text
    ''' boxes, so the edits are discarded.
    ''' </summary>
    Private Sub butEinstellungen_Click(sender As System.Object, e As System.EventArgs) Handles butEinstellungen.Click
        If Not bEinstellungen Then
            ' Einstellungen anzeigen:
            bEinstellungen = True
            lblTAPIServer.Visible = True
            lblTAPIServer.BringToFront()
            txtTAPIServer.Visible = True
            txtTAPIServer.BringToFront()
            lblPort.Visible = True
            lblPort.BringToFront()
            txtPort.Visible = True
            txtPort.BringToFront()

            butEinstellungen.Text = "&Abbrechnen"
            butBeenden.Text = "Ü&bernehmen"

            butVerbinden.Enabled = False
        Else
            bEinstellungen = False
            lblTAPIServer.Visible = False
            txtTAPIServer.Visible = False
            txtTAPIServer.Text = sTAPIServer
            lblPort.Visible = False
            txtPort.Visible = False
            txtPort.Text = sPort
            butEinstellungen.Text = "&Einstellungen"
            butBeenden.Text = "&Beenden"

            butVerbinden.Enabled = Not lblEvent.Visible
        End If
    End Sub

    ''' <summary>
    ''' Server and port come from the "Client" section of TAPI.ini in the application data path; an
    ''' empty port becomes 9297.
    ''' </summary>
    Private Sub ReadSettings()
        cSettings.sINI_File = cSettings.GetAppDataPath() & "TAPI.ini"
        txtTAPIServer.Text = cSettings.GetIniItem("ActivityMonitor_Server", "Client")
        txtPort.Text = cSettings.GetIniItem("ActivityMonitor_Port", "Client")

        If txtPort.Text = "" Then
            txtPort.Text = "9297" ' Standardwert für Port-Einstellung der TAPI-Aktivitätsanzeige
        End If

        sTAPIServer = txtTAPIServer.Text
        sPort = txtPort.Text

    End Sub

    ''' <summary>
    ''' cSettings.bError is reset first and checked after both writes, so a failure in either write
    ''' returns False.
    ''' </summary>
    Private Function SaveSettings() As Boolean
        cSettings.sINI_File = cSettings.GetAppDataPath() & "TAPI.ini"

        cSettings.bError = False
        cSettings.WriteIniItem("ActivityMonitor_Server", txtTAPIServer.Text, "Client")
        cSettings.WriteIniItem("ActivityMonitor_Port", txtPort.Text, "Client")

        If cSettings.bError Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Only digits and backspace (8) are accepted, and a digit is refused once the unselected text
    ''' has more than 3 characters. With "929" the fourth digit is accepted; with "9297" a fifth is
    ''' refused, so the port has at most 4 digits.
    ''' </summary>
    Private Sub txtPort_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtPort.KeyPress
        Dim i As Integer

        i = Asc(e.KeyChar)

        If i >= 48 And i <= 57 Then
            If (txtPort.Text.Length - txtPort.SelectionLength) > 3 Then e.Handled = True
        ElseIf i <> 8 Then
            e.Handled = True
        End If

    End Sub


    ''' <summary>
    ''' The title set here must not be "X", because WndProc and FormClosing treat that title as a
    ''' close request.
    ''' </summary>
    Public Sub New()

        InitializeComponent()
        Me.Text = "selnoTor TAPI-Aktivitätsanzeige"

    End Sub

    ''' <summary>
    ''' Any close other than the "X" title, or an exit that has removed this handler, is cancelled.
    ''' The window then hides to the tray, unless the settings editor or the exit question is open,
    ''' in which case it is brought to the front.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.Text <> "X" Then
            e.Cancel = True
            If Not bDoShutDown And Not bEinstellungen And Not bExitQuestion Then
                Me.Opacity = 0
                Me.FormBorderStyle = Windows.Forms.FormBorderStyle.SizableToolWindow
                Me.TopMost = False
            Else
                Me.BringToFront()
                Me.Activate()
                Me.TopMost = True
            End If
        Else
            ' The tray icon is disposed on the real close so it does not stay in the notification
            ' area.
            ni.Dispose()
        End If
    End Sub

    Private Sub butVerbinden_Click(sender As System.Object, e As System.EventArgs) Handles butVerbinden.Click
        If CheckConnectedClient() Then
            GetActivityInfo()
        End If
    End Sub

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim fvi As FileVersionInfo
        Dim sVersion As String = " [unbekannt]"

        Try
            fvi = FileVersionInfo.GetVersionInfo(Application.ExecutablePath)
            ' Shows only the major and minor product version, for example "3.2"; if reading fails,
            ' " [unbekannt]" stays.
            sVersion = fvi.ProductMajorPart & "." & fvi.ProductMinorPart
        Catch
        End Try

        lblVersion.Text = "Version " & sVersion & "  © 1997-2022 selnoTor software GmbH"
    End Sub

    ''' <summary>
    ''' An empty port becomes 9297. CInt normalises the text, so "0080" becomes "80", and a port of
    ''' 0 becomes 1.
    ''' </summary>
    Private Sub txtPort_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtPort.Validating
        If sender.Text = "" Then sender.Text = "9297"
        sender.Text = CInt(sender.Text)
        If sender.Text = "0" Then sender.Text = "1"
    End Sub

End Class
