Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Shows frmMain as the program does: on its own STA message-loop thread, with the application data
''' folder (XDG_CONFIG_HOME under Mono) in a new temporary folder that holds the given TAPI.ini.
''' Returns once the start screen has ended.
''' </summary>
Public Class ShownForm
    Implements IDisposable

    Public ReadOnly IniFile As String
    Private frm As frmMain
    Private ReadOnly thLoop As Thread
    Private ReadOnly stopPeer As Action

    ''' <param name="stopPeer">Ends the peer's side before the window closes, so that no listener thread is left reading.</param>
    Public Sub New(ByVal sServer As String, ByVal iPort As Integer, Optional ByVal stopPeer As Action = Nothing)
        Me.stopPeer = stopPeer
        Dim sAppData As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim created As New ManualResetEvent(False)

        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", sAppData)
        IniFile = Path.Combine(sAppData, "selnoTor", "TAPI.ini")
        If sServer IsNot Nothing Then
            Directory.CreateDirectory(Path.GetDirectoryName(IniFile))
            File.WriteAllText(IniFile, "[Client]" & vbCrLf & "ActivityMonitor_Server=" & sServer & vbCrLf & "ActivityMonitor_Port=" & iPort & vbCrLf)
        End If

        thLoop = New Thread(Sub()
                                frm = New frmMain()
                                AddHandler frm.Load, Sub() created.Set()
                                Application.Run(frm)
                            End Sub)
        thLoop.SetApartmentState(ApartmentState.STA)
        thLoop.IsBackground = True
        thLoop.Start()
        created.WaitOne()
        Assert.True(WaitUntil(Function() Read(Function() frm.butBeenden.Visible)), "start screen did not end")
    End Sub

    Public ReadOnly Property Form As frmMain
        Get
            Return frm
        End Get
    End Property

    Public ReadOnly Property Closed As Boolean
        Get
            Return Not thLoop.IsAlive
        End Get
    End Property

    Public Function Read(Of T)(ByVal f As Func(Of T)) As T
        Return CType(frm.Invoke(f), T)
    End Function

    Public Sub Run(ByVal a As Action)
        frm.Invoke(a)
    End Sub

    Public Function Status() As String
        Return Read(Function() frm.lblStatus.Text)
    End Function

    ''' <summary>Waits until the status text starts with sText; returns the status text then seen.</summary>
    Public Function WaitForStatus(ByVal sText As String) As String
        WaitUntil(Function() Status().StartsWith(sText))
        Return Status()
    End Function

    Public Shared Function WaitUntil(ByVal cond As Func(Of Boolean), Optional ByVal iSeconds As Integer = 15) As Boolean
        Dim dEnd As Date = Date.Now.AddSeconds(iSeconds)
        Do Until cond()
            If Date.Now > dEnd Then Return False
            Thread.Sleep(100)
        Loop
        Return True
    End Function

    ''' <summary>Calls a non-public method of the form or a control, as Windows or the user would trigger it.</summary>
    Public Sub Raise(ByVal target As Object, ByVal sMethod As String, ParamArray args() As Object)
        Dim method As MethodInfo = target.GetType().GetMethod(sMethod, BindingFlags.Instance Or BindingFlags.NonPublic)
        Run(Sub() method.Invoke(target, args))
    End Sub

    ''' <summary>Answers the dialog that the form opens on butBeenden, as its buttons do; returns the dialog's title.</summary>
    Public Function AnswerBeenden(ByVal result As DialogResult) As String
        Dim box As Form = Nothing

        frm.BeginInvoke(New Action(Sub() frm.butBeenden.PerformClick()))
        Assert.True(WaitUntil(Function()
                                  box = Read(Function() Application.OpenForms.OfType(Of Form)().FirstOrDefault(Function(o) o IsNot frm))
                                  Return box IsNot Nothing
                              End Function))
        Dim sTitle As String = box.Text
        box.Invoke(New Action(Sub() box.DialogResult = result))
        Return sTitle
    End Function

    ''' <summary>Closes the window the way the program allows it (title "X"), once no connection is shown.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If stopPeer IsNot Nothing Then stopPeer()
        If Closed Then Return
        WaitUntil(Function() Not Read(Function() frm.lblEvent.Visible), 5)
        Run(Sub()
                frm.Text = "X"
                frm.Close()
            End Sub)
        thLoop.Join(5000)
    End Sub
End Class

''' <summary>A loopback peer whose every line the test reads and answers itself.</summary>
Public Class Peer
    Private ReadOnly listener As New TcpListener(IPAddress.Loopback, 0)
    Private reader As StreamReader
    Private writer As StreamWriter
    Private filler As TcpClient

    ''' <param name="bHold">Fills the accept queue with one connection, so that a connect stays pending until Release.</param>
    Public Sub New(Optional ByVal bHold As Boolean = False)
        If Not bHold Then
            listener.Start()
            Return
        End If
        listener.Start(0)
        filler = New TcpClient("127.0.0.1", Port)
    End Sub

    Public Sub Release()
        filler.Close()
        listener.AcceptTcpClient().Close()
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Public Sub Accept()
        Dim client As TcpClient = listener.AcceptTcpClient()
        client.ReceiveTimeout = 15000
        reader = New StreamReader(client.GetStream())
        writer = New StreamWriter(client.GetStream())
        writer.AutoFlush = True
        listener.Stop()
    End Sub

    Public Function ReadLine() As String
        Return reader.ReadLine()
    End Function

    Public Sub WriteLine(ByVal sLine As String)
        writer.WriteLine(sLine)
    End Sub

    ''' <summary>Answers the registration and the first request for the last activity.</summary>
    Public Sub Register(ByVal sActivity As String)
        Accept()
        Assert.Equal("REGISTER_ACTIVITYMONITOR", ReadLine())
        WriteLine("REGISTER_ACTIVITYMONITOR_OK")
        Assert.Equal("GET_LAST_ACTIVITY", ReadLine())
        WriteLine(sActivity)
    End Sub

    Public Sub Close()
        listener.Stop()
        If writer IsNot Nothing Then writer.Close()
    End Sub
End Class
