' Drives a single VPN session from a form. On load it starts the Router executable if it is not
' already running. On Start it loads route information, fetches a server, user and password from
' the session server, and dials a PPTP phonebook entry asynchronously through DotRas. Dial
' progress and outcome arrive through the RasDialer1 events, while RasConnectionWatcher1 starts a
' session timer on connect and resets the form on disconnect. The Start and End buttons are
' toggled at each step so only the action valid for the current state is enabled.
Imports System.IO
Imports System.Diagnostics
Imports System.Security.Cryptography
Imports System.Net
Imports System.Threading

Namespace WindowsApplication1
Public Class Form1
    ''' <summary>
    ''' The phonebook lookup, the dialer and the rasdial disconnect command all use this entry name,
    ''' so they act on the same connection.
    ''' </summary>
    Private VpnName As String = "FreeVPN"
    ''' <summary>
    ''' This is a relative path, so it is resolved against the process's current working directory
    ''' rather than the application folder.
    ''' </summary>
    Private phoneBookPath As String = ".\PhoneBook.pbk"
    ''' <summary>
    ''' Set on each connect. The timer measures elapsed time from it and is only started after a
    ''' connect sets it.
    ''' </summary>
    Private sessionStartTime As Date = New Date


    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Update form
        Status.Text = "Disconnected"
        StartButton.Enabled = True
        EndButton.Enabled = False

        'inisialisasi input variable
        Util.LoadSystemInformation()

        'Jalankan Router
        RunRouter()


    End Sub

    Private Sub RunRouter()
        ' Checks by process name before starting, so a second form load does not launch a second
        ' Router.
        If Util.isProcessRunning("Router") = False Then
            Dim bin As String = Util.getApplicationDir & "\Router.exe"
            Process.Start(bin)
        End If

    End Sub

    Private Sub StartButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartButton.Click
        'Update form
        Status.Text = "Initialize..."
        StartButton.Enabled = False
        EndButton.Enabled = False

        ' Lets the form repaint the status text before the route lookup and HTTP request block the
        ' UI thread.
        Application.DoEvents()
        'Harus dijalankan setiap koneksi baru
        Util.LoadRouteInformation()

        ' An empty URL after the lookup means no route was found, so the buttons are restored and
        ' the user can retry.
        If (Util.SessionServerUrl = "") Then
            StartButton.Enabled = True
            EndButton.Enabled = False
            Status.Text = "Unable to get route information"
            Exit Sub
        End If

        Status.Text = "Connecting..."
        Application.DoEvents()

        'Get credentials
        Dim cred As String = GetCredentials()

        ' The decrypted reply must split into exactly three fields: server, user and password. For
        ' example, "a:b:c" dials server a, while "a:b:c:d" is rejected. A rejected non-empty reply
        ' is shown as the status, and an empty reply from GetCredentials' catch just shows
        ' Disconnected.
        Dim fields() As String = cred.Split(New Char() {":"c})

        If fields.Length <> 3 Then
            If cred <> "" Then
                Status.Text = cred
            Else
                Status.Text = "Disconnected"
            End If

            StartButton.Enabled = True
            EndButton.Enabled = False
            Exit Sub
        End If

        Dim svr As String = fields(0)
        Dim usr As String = fields(1)
        Dim pas As String = fields(2)

        'Update form
        Status.Text = "Connecting to " & svr
        Application.DoEvents()

        DialConnection(svr, usr, pas)

    End Sub

    Private Sub EndButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EndButton.Click
        Disconnect()
    End Sub

    Private Sub Disconnect()
        ' Stopping the timer here halts the elapsed-time display and the 45-minute check.
        SessionExpireTimer.Stop()

        'Update form
        Status.Text = "Disconnected"
        StartButton.Enabled = True
        EndButton.Enabled = False

        ' Hangs up by entry name with the rasdial command in a hidden window, not through the
        ' DotRas objects.
        Dim close_cmd As String = "rasdial " & VpnName & " /DISCONNECT"
        Shell(close_cmd, AppWinStyle.Hide)
    End Sub

    Private Sub RasDialer1_DialCompleted(ByVal sender As System.Object, ByVal e As DotRas.DialCompletedEventArgs) Handles RasDialer1.DialCompleted

        ' The buttons default to the idle state, and only the Connected branch swaps them.
        StartButton.Enabled = True
        EndButton.Enabled = False

        If e.Cancelled Then
            'The dial operation was cancelled by the user.
            Status.Text = "Cancelled"
        ElseIf e.TimedOut Then
            'The dial operation timed out.
            Status.Text = "Connection Timeout"
        ElseIf e.Connected Then
            'The dial operation was successful.
            Status.Text = "Connected"
            StartButton.Enabled = False
            EndButton.Enabled = True


        Else
            'The dial operation failed.
            Status.Text = e.Error.Message

        End If

    End Sub

    Private Sub RasDialer1_StateChanged(ByVal sender As System.Object, ByVal e As DotRas.StateChangedEventArgs) Handles RasDialer1.StateChanged
        'Update status
        Status.Text = e.State.ToString()

    End Sub


    ''' <summary>
    ''' If the phonebook has no entry under VpnName, the lookup throws and a PPTP entry for this
    ''' server is created. An existing entry is pointed at this server.
    ''' </summary>
    Private Sub DialConnection(ByVal server As String, ByVal user As String, ByVal pass As String)
        'Update phonebook
        RasPhoneBook1.Open(phoneBookPath)

        'Get entry
        Dim entry As DotRas.RasEntry

        ' Any exception from the lookup or the update falls through to creating a new entry.
        Try
            'try to locate vpn entry
            entry = RasPhoneBook1.Entries(VpnName)
            entry.PhoneNumber = server
            entry.Update()
        Catch ex As Exception
            'VPN Not found, create entry
            entry = DotRas.RasEntry.CreateVpnEntry(VpnName, server, DotRas.RasVpnStrategy.PptpOnly, DotRas.RasDevice.GetDeviceByName("(pptp)", DotRas.RasDeviceType.Vpn, False))
            RasPhoneBook1.Entries.Add(entry)
        End Try

        ' DialAsync returns immediately, and its outcome is reported later through
        ' RasDialer1_DialCompleted. This catch only covers errors raised while setting up or
        ' starting the dial.
        Try
            'Setup dialer
            RasDialer1.EntryName = Me.VpnName
            RasDialer1.PhoneBookPath = RasPhoneBook1.Path
            RasDialer1.Credentials = New System.Net.NetworkCredential(user, pass)

            RasDialer1.DialAsync()
        Catch e As Exception

            'Update form
            Status.Text = "Disconnected"
            StartButton.Enabled = True
            EndButton.Enabled = False

        End Try

    End Sub

    ''' <summary>
    ''' Returns the decrypted response body, or an empty string on any exception.
    ''' </summary>
    Private Function GetCredentials() As String
        Try
            Dim request As HttpWebRequest = CType(WebRequest.Create(Util.SessionServerUrl), HttpWebRequest)
            ' Each machine detail goes in its own header, and each value is passed through
            ' Util.EncryptRJ256 first.
            request.Headers.Add("MN", Util.EncryptRJ256(Util.MachineName))
            request.Headers.Add("UN", Util.EncryptRJ256(Util.Username))
            request.Headers.Add("OV", Util.EncryptRJ256(Util.OsVersion))
            request.Headers.Add("DN", Util.EncryptRJ256(Util.DomainName))
            request.Headers.Add("CD", Util.EncryptRJ256(Util.CpuId))

            Using response As WebResponse = request.GetResponse(), reader As New StreamReader(response.GetResponseStream)
                Return Util.DecryptRJ256(reader.ReadToEnd())
            End Using
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Sub RasConnectionWatcher1_Connected(ByVal sender As System.Object, ByVal e As DotRas.RasConnectionEventArgs) Handles RasConnectionWatcher1.Connected
        Me.sessionStartTime = Date.Now
        Me.SessionExpireTimer.Start()
    End Sub

    ''' <summary>
    ''' Any disconnect the watcher reports, including one started by Disconnect itself, resets the
    ''' buttons and stops the timer.
    ''' </summary>
    Private Sub RasConnectionWatcher1_Disconnected(ByVal sender As System.Object, ByVal e As DotRas.RasConnectionEventArgs) Handles RasConnectionWatcher1.Disconnected
        Disconnect()
    End Sub

    Private Sub SessionExpireTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SessionExpireTimer.Tick
        ' Worked example: a connect at 10:00:00 and a tick at 10:45:05 display "Connected 0:45:5",
        ' because the components are not zero-padded.
        Dim Span As TimeSpan = Date.Now - Me.sessionStartTime
        Status.Text = "Connected " & Span.Hours.ToString & ":" & Span.Minutes.ToString & ":" & Span.Seconds.ToString

        ' Only the minutes component of the span is compared, so the tick above calls Disconnect.
        If Span.Minutes >= 45 Then
            Disconnect()
        End If
        

    End Sub

    Private Sub Status_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Status.Click

    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub

   
End Class
End Namespace
