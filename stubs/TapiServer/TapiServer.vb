' Stand-in für den TAPI-Server (der echte Server steuert Telefonleitungen und wird hier nicht nachgebaut).
' Er spricht nur das Zeilenprotokoll, das frmMain.vb sendet und liest: REGISTER_ACTIVITYMONITOR wird mit
' REGISTER_ACTIVITYMONITOR_OK beantwortet, GET_LAST_ACTIVITY mit der letzten Aktivitätszeile, andere Zeilen
' werden übergangen. Jede Zeile der Standardeingabe wird die letzte Aktivität und geht sofort an alle
' angemeldeten Aktivitätsanzeigen.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class TapiServer
    Private ReadOnly listener As TcpListener
    Private ReadOnly clients As New List(Of TcpClient)
    Private ReadOnly monitors As New List(Of StreamWriter)
    Private sLastActivity As String

    Public ReadOnly Property Port As Integer

    Public Sub New(ByVal iPort As Integer)
        listener = New TcpListener(IPAddress.Loopback, iPort)
        listener.Start()
        Port = CType(listener.LocalEndpoint, IPEndPoint).Port
        Dim th As New Thread(AddressOf AcceptClients)
        th.IsBackground = True
        th.Start()
    End Sub

    Private Sub AcceptClients()
        Try
            Do
                Dim client As TcpClient = listener.AcceptTcpClient()
                SyncLock monitors
                    clients.Add(client)
                End SyncLock
                Dim th As New Thread(Sub() Serve(client))
                th.IsBackground = True
                th.Start()
            Loop
        Catch ' Listener gestoppt
        End Try
    End Sub

    Private Sub Serve(ByVal client As TcpClient)
        Dim writer As New StreamWriter(client.GetStream())
        Dim reader As New StreamReader(client.GetStream())
        Dim sLine As String

        writer.AutoFlush = True
        Try
            sLine = reader.ReadLine()
            Do While sLine IsNot Nothing
                SyncLock monitors
                    If sLine = "REGISTER_ACTIVITYMONITOR" Then
                        writer.WriteLine("REGISTER_ACTIVITYMONITOR_OK")
                        If Not monitors.Contains(writer) Then monitors.Add(writer)
                    ElseIf sLine = "GET_LAST_ACTIVITY" AndAlso sLastActivity IsNot Nothing Then
                        writer.WriteLine(sLastActivity)
                    End If
                End SyncLock
                sLine = reader.ReadLine()
            Loop
        Catch ' Verbindung getrennt
        End Try
        SyncLock monitors
            monitors.Remove(writer)
            clients.Remove(client)
        End SyncLock
        client.Close()
    End Sub

    ''' <summary>
    ''' Macht die Zeile zur letzten Aktivität und sendet sie an alle angemeldeten Aktivitätsanzeigen.
    ''' </summary>
    Public Sub SetActivity(ByVal sLine As String)
        SyncLock monitors
            sLastActivity = sLine
            For Each writer As StreamWriter In monitors.ToArray()
                Try
                    writer.WriteLine(sLine)
                Catch
                    monitors.Remove(writer)
                End Try
            Next
        End SyncLock
    End Sub

    Public Sub [Stop]()
        listener.Stop()
        SyncLock monitors
            For Each client As TcpClient In clients
                client.Close()
            Next
            clients.Clear()
            monitors.Clear()
        End SyncLock
    End Sub
End Class

Module Program
    Sub Main(ByVal args As String())
        Dim server As New TapiServer(If(args.Length > 0, CInt(args(0)), 9297))
        Dim sLine As String

        Console.WriteLine("TAPI-Server (Stand-in) wartet auf 127.0.0.1:" & server.Port)
        sLine = Console.ReadLine()
        Do While sLine IsNot Nothing
            server.SetActivity(sLine)
            sLine = Console.ReadLine()
        Loop
        server.Stop()
    End Sub
End Module
