' Runs with stubs/ on PATH and MONO_IOMAP=all, as the README's test command sets them. Each test starts
' from no phonebook and no FreeVPN connection.
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' This is the same temp-folder list that the DotRas stub's Connections module reads and
    ''' writes. Connected checks it for the FreeVPN entry.
    ''' </summary>
    Private ReadOnly ConnectionList As String = Path.Combine(Path.GetTempPath(), "rasdial.connections")
    Private ReadOnly form As Form1
    Private server As Process

    Public Sub New()
        File.Delete("PhoneBook.pbk")
        ' Hanging up FreeVPN and waiting for rasdial to exit ensures the form is built only once
        ' no connection is left from an earlier test.
        Process.Start("rasdial", "FreeVPN /DISCONNECT").WaitForExit()
        form = New Form1()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        ' Killing the session server frees its port, so the next test's server can bind to the
        ' same RouteServerUrl port.
        If server IsNot Nothing Then server.Kill()
    End Sub

    Private Sub Open()
        form.Show()
        ' DoEvents processes the messages that showing the form queued, so the assertions see the
        ' state after load.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Starts the session server stand-in on the route server's port and waits until it listens.
    ''' </summary>
    Private Sub StartServer(ByVal account As String)
        ' The earlier server still holds the port, so the code waits for it to exit before
        ' starting the new one.
        If server IsNot Nothing Then server.Kill() : server.WaitForExit()
        Dim port As Integer = New Uri(ConfigurationManager.AppSettings("RouteServerUrl")).Port
        ' The account string becomes arguments 1 to 3, SERVER USER PASSWORD. A VB literal """"
        ' yields "", which the command line parses as an empty password argument.
        server = Process.Start(New ProcessStartInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SessionServer.exe"), port & " " & account) With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        ' The server prints its "Listening on" line only after listener.Start, so reading one line
        ' blocks until requests can be served.
        server.StandardOutput.ReadLine()
    End Sub

    Private Function WaitFor(ByVal done As Func(Of Boolean)) As Boolean
        Dim deadline As Date = Date.Now.AddSeconds(10)
        ' The loop polls every 20 ms for up to 10 seconds. It pumps messages so that callbacks
        ' posted through SynchronizingObject, and the form's timers, run on this thread. The final
        ' done() call re-checks after the deadline.
        Do Until done() OrElse Date.Now > deadline
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Return done()
    End Function

    Private Function Connected() As Boolean
        Return File.ReadAllLines(ConnectionList).Contains("FreeVPN")
    End Function

    Private Sub Connect()
        Open()
        StartServer("127.0.0.1 vpnuser secret")
        form.StartButton.PerformClick()
        Assert.True(WaitFor(Function() form.Status.Text = "Connected"), form.Status.Text)
    End Sub

    Private Shared Function Routers() As Integer
        Dim count As Integer = 0
        ' Each /proc folder with a cmdline naming Router.exe is counted. Folders without a cmdline
        ' file, or whose process has ended, raise IOException and are skipped.
        For Each folder As String In Directory.GetDirectories("/proc")
            Try
                If File.ReadAllText(folder & "/cmdline").Contains("Router.exe") Then count += 1
            Catch ex As IOException
            End Try
        Next
        Return count
    End Function

    <Fact>
    Public Sub StartShowsDisconnectedAndStartsRouter()
        Dim before As Integer = Routers()
        Open()
        Assert.Equal("Disconnected", form.Status.Text)
        Assert.True(form.StartButton.Enabled)
        Assert.False(form.EndButton.Enabled)
        Assert.Equal(Environment.UserName, Util.Username)
        ' Router.exe starts alongside the form and may appear a little later, so the count is
        ' polled.
        Assert.True(WaitFor(Function() Routers() > before))
    End Sub

    <Fact>
    Public Sub ConnectDialsTheServersAccount()
        ' A failed dial leaves the entry made for another server; the next reply's server replaces it.
        Open()
        StartServer("localhost vpnuser """"")
        form.StartButton.PerformClick()
        Assert.True(WaitFor(Function() form.StartButton.Enabled))
        Connect()
        Assert.False(form.StartButton.Enabled)
        Assert.True(form.EndButton.Enabled)
        Assert.True(Connected())
        Dim book As String = File.ReadAllText("PhoneBook.pbk")
        Assert.Contains("[FreeVPN]", book)
        Assert.Contains("PhoneNumber=127.0.0.1", book)
        Assert.DoesNotContain("localhost", book)
    End Sub

    <Fact>
    Public Sub ConnectShowsWhyItFails()
        Open()
        ' No server is listening, so the route request fails. The status is checked at once,
        ' without WaitFor.
        form.StartButton.PerformClick()
        Assert.Equal("Unable to get route information", form.Status.Text)

        StartServer("127.0.0.1 vpnuser secret")
        ' An empty user name makes the session server send back its encrypted "Machine and user
        ' name are required" message instead of an account.
        Util.Username = ""
        form.StartButton.PerformClick()
        Assert.Equal("Machine and user name are required", form.Status.Text)
        Assert.True(form.StartButton.Enabled)

        ' This restores Username from Environment so that the next request carries both names
        ' again.
        Util.LoadSystemInformation()
        StartServer("127.0.0.1 vpnuser """"")
        form.StartButton.PerformClick()
        ' The dial result arrives later through DialCompleted, so the status is polled.
        Assert.True(WaitFor(Function() form.Status.Text = "The user name or the password is missing."), form.Status.Text)
        Assert.True(form.StartButton.Enabled)
        Assert.False(Connected())
    End Sub

    <Fact>
    Public Sub DisconnectButtonHangsUp()
        Connect()
        form.EndButton.PerformClick()
        Assert.Equal("Disconnected", form.Status.Text)
        Assert.True(form.StartButton.Enabled)
        Assert.False(form.EndButton.Enabled)
        Assert.True(WaitFor(Function() Not Connected()))
    End Sub

    <Fact>
    Public Sub ConnectionDroppedOutsideShowsDisconnected()
        Connect()
        ' A "Connected 0:0:" status shows the elapsed-time display has started ticking.
        Assert.True(WaitFor(Function() form.Status.Text.StartsWith("Connected 0:0:")), form.Status.Text)
        ' The hang-up happens outside the form, which only learns of it when the watcher next
        ' polls the list, about once a second.
        Process.Start("rasdial", "FreeVPN /DISCONNECT").WaitForExit()
        Assert.True(WaitFor(Function() form.Status.Text = "Disconnected"), form.Status.Text)
        Assert.True(form.StartButton.Enabled)
        Assert.False(form.EndButton.Enabled)
    End Sub

    <Fact>
    Public Sub SessionEndsAfter45Minutes()
        Connect()
        Assert.True(WaitFor(Function() form.Status.Text.StartsWith("Connected 0:0:")), form.Status.Text)
        ' Moving the private start time back 45 minutes lets the next timer tick end the session
        ' without waiting in real time.
        GetType(Form1).GetField("sessionStartTime", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, Date.Now.AddMinutes(-45))
        Assert.True(WaitFor(Function() form.Status.Text = "Disconnected"), form.Status.Text)
        Assert.False(form.SessionExpireTimer.Enabled)
        Assert.True(WaitFor(Function() Not Connected()))
    End Sub
End Class
