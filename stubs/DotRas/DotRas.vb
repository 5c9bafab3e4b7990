' Stand-in for the DotRas library (not served by NuGet) over Windows' remote access service, with only
' the members that Free VPN uses. A phonebook is a text file of [entry] sections; the active
' connections are the list that stubs/rasdial keeps in $TMPDIR/rasdial.connections.

Public Enum RasVpnStrategy
    PptpOnly = 1
End Enum

Public Enum RasDeviceType
    Vpn
End Enum

Public Enum RasConnectionState
    OpenPort
    PortOpened
    ConnectDevice
    DeviceConnected
    Authenticate
    Authenticated
    Connected
End Enum

Public Class RasDevice
    Friend Name As String

    Public Shared Function GetDeviceByName(ByVal name As String, ByVal deviceType As RasDeviceType, ByVal exactMatchOnly As Boolean) As RasDevice
        ' This stub always returns a device with the given name and ignores the type and match
        ' flag. DotRas searches the installed devices and returns null when none matches.
        Return New RasDevice With {.Name = name}
    End Function
End Class

Public Class RasEntry
    Friend Name, Device, BookPath As String
    Friend VpnStrategy As RasVpnStrategy
    Public Property PhoneNumber As String

    Public Shared Function CreateVpnEntry(ByVal name As String, ByVal serverAddress As String, ByVal strategy As RasVpnStrategy, ByVal device As RasDevice) As RasEntry
        Return New RasEntry With {.Name = name, .PhoneNumber = serverAddress, .VpnStrategy = strategy, .Device = device.Name}
    End Function

    ''' <summary>
    ''' Writes PhoneNumber into the entry's section of the phonebook it was read from.
    ''' </summary>
    Public Function Update() As Boolean
        ' This stub writes back only the PhoneNumber line and always returns True. DotRas saves
        ' every property of the entry.
        Dim inside As Boolean = False
        Dim lines As String() = File.ReadAllLines(BookPath)
        For i As Integer = 0 To lines.Length - 1
            If lines(i).StartsWith("[") Then inside = (lines(i) = "[" & Name & "]")
            If inside AndAlso lines(i).StartsWith("PhoneNumber=") Then lines(i) = "PhoneNumber=" & PhoneNumber
        Next
        File.WriteAllText(BookPath, String.Join(vbCrLf, lines) & vbCrLf)
        Return True
    End Function
End Class

Public Class RasEapOptions
    Private ReadOnly flags As Boolean()

    Public Sub New(ParamArray flags As Boolean())
        ' The flags are stored but never read, so they do not affect the stub's dialing as DotRas
        ' options do.
        Me.flags = flags
    End Sub
End Class

Public Class RasDialOptions
    Private ReadOnly flags As Boolean()

    Public Sub New(ParamArray flags As Boolean())
        Me.flags = flags
    End Sub
End Class

Friend Module Connections
    Friend ReadOnly ListPath As String = Path.Combine(Path.GetTempPath(), "rasdial.connections")

    Friend Function Active() As List(Of String)
        If Not File.Exists(ListPath) Then Return New List(Of String)
        Return File.ReadAllLines(ListPath).Where(Function(line) line <> "").ToList()
    End Function
End Module

Public Class RasPhoneBook
    Inherits Component

    Public ReadOnly Property Path As String
    Public ReadOnly Property Entries As RasEntryCollection

    Public Sub New(ByVal container As IContainer)
        container.Add(Me)
        Entries = New RasEntryCollection(Me)
    End Sub

    Public Sub Open(ByVal phoneBookPath As String)
        _Path = IO.Path.GetFullPath(phoneBookPath.Replace("\"c, IO.Path.DirectorySeparatorChar))
        If Not File.Exists(Path) Then File.WriteAllText(Path, "")
    End Sub
End Class

Public Class RasEntryCollection
    Private ReadOnly book As RasPhoneBook

    Friend Sub New(ByVal book As RasPhoneBook)
        Me.book = book
    End Sub

    Default Public ReadOnly Property Item(ByVal name As String) As RasEntry
        Get
            Dim number As String = FindPhoneNumber(book.Path, name)
            If number Is Nothing Then Throw New KeyNotFoundException("The phonebook holds no entry " & name & ".")
            Return New RasEntry With {.Name = name, .PhoneNumber = number, .BookPath = book.Path}
        End Get
    End Property

    Public Sub Add(ByVal entry As RasEntry)
        File.AppendAllText(book.Path, "[" & entry.Name & "]" & vbCrLf & "MEDIA=rastapi" & vbCrLf & "Device=" & entry.Device & vbCrLf &
                           "VpnStrategy=" & CInt(entry.VpnStrategy) & vbCrLf & "PhoneNumber=" & entry.PhoneNumber & vbCrLf)
    End Sub

    ''' <summary>
    ''' The PhoneNumber of the entry's section, or Nothing when the file has no such section with one.
    ''' </summary>
    Friend Shared Function FindPhoneNumber(ByVal bookPath As String, ByVal name As String) As String
        If Not File.Exists(bookPath) Then Return Nothing
        Dim inside As Boolean = False
        For Each line As String In File.ReadAllLines(bookPath)
            If line.StartsWith("[") Then inside = (line = "[" & name & "]")
            If inside AndAlso line.StartsWith("PhoneNumber=") AndAlso line.Length > 12 Then Return line.Substring(12)
        Next
        Return Nothing
    End Function
End Class

Public Class StateChangedEventArgs
    Inherits EventArgs

    Public ReadOnly Property State As RasConnectionState

    Friend Sub New(ByVal state As RasConnectionState)
        Me.State = state
    End Sub
End Class

Public Class DialCompletedEventArgs
    Inherits AsyncCompletedEventArgs

    ''' <summary>
    ''' TimedOut is never set here, so it is always False.
    ''' </summary>
    Public ReadOnly Property TimedOut As Boolean
    Public ReadOnly Property Connected As Boolean

    Friend Sub New(ByVal failure As Exception)
        MyBase.New(failure, False, Nothing)
        Connected = failure Is Nothing
    End Sub
End Class

Public Class RasDialer
    Inherits Component

    Public Event StateChanged As EventHandler(Of StateChangedEventArgs)
    Public Event DialCompleted As EventHandler(Of DialCompletedEventArgs)

    Public Property EntryName As String
    Public Property PhoneBookPath As String
    Public Property Credentials As NetworkCredential
    Public Property EapOptions As RasEapOptions
    Public Property Options As RasDialOptions
    Public Property SynchronizingObject As ISynchronizeInvoke

    Public Sub New(ByVal container As IContainer)
        container.Add(Me)
    End Sub

    ''' <summary>
    ''' Returns at once; each step and then the result are raised through SynchronizingObject.
    ''' </summary>
    Public Sub DialAsync()
        Dim name As String = EntryName, book As String = PhoneBookPath, given As NetworkCredential = Credentials
        ' No real dial happens. The worker only checks the phonebook entry and credentials and
        ' then appends the name to the connection list. DotRas dials through the remote access
        ' service.
        ThreadPool.QueueUserWorkItem(Sub(state) Dial(name, book, given))
    End Sub

    Private Sub Dial(ByVal name As String, ByVal book As String, ByVal given As NetworkCredential)
        Dim failure As Exception = Nothing
        Report(RasConnectionState.OpenPort, RasConnectionState.PortOpened, RasConnectionState.ConnectDevice)
        If RasEntryCollection.FindPhoneNumber(book, name) Is Nothing Then
            failure = New Exception("The phonebook holds no entry " & name & ".")
        ElseIf given Is Nothing OrElse given.UserName = "" OrElse given.Password = "" Then
            Report(RasConnectionState.DeviceConnected, RasConnectionState.Authenticate)
            failure = New Exception("The user name or the password is missing.")
        Else
            Report(RasConnectionState.DeviceConnected, RasConnectionState.Authenticate, RasConnectionState.Authenticated, RasConnectionState.Connected)
            If Not Connections.Active().Contains(name) Then File.AppendAllText(Connections.ListPath, name & vbLf)
        End If
        Post(Sub() RaiseEvent DialCompleted(Me, New DialCompletedEventArgs(failure)))
    End Sub

    Private Sub Report(ParamArray states As RasConnectionState())
        For Each state As RasConnectionState In states
            Post(Sub() RaiseEvent StateChanged(Me, New StateChangedEventArgs(state)))
        Next
    End Sub

    Private Sub Post(ByVal raise As Action)
        If SynchronizingObject Is Nothing Then raise() Else SynchronizingObject.BeginInvoke(raise, Nothing)
    End Sub
End Class

Public Class RasConnectionEventArgs
    Inherits EventArgs
End Class

''' <summary>
''' Checks the list of active connections once a second while EnableRaisingEvents.
''' </summary>
Public Class RasConnectionWatcher
    Inherits Component
    Implements ISupportInitialize

    Public Event Connected As EventHandler(Of RasConnectionEventArgs)
    Public Event Disconnected As EventHandler(Of RasConnectionEventArgs)

    ''' <summary>
    ''' Handle is never read in this stub. In DotRas it selects the single connection to watch.
    ''' </summary>
    Public Property Handle As Object
    Private ReadOnly poll As New Timers.Timer(1000)
    Private known As List(Of String) = Connections.Active()

    Public Sub New(ByVal container As IContainer)
        container.Add(Me)
        AddHandler poll.Elapsed, AddressOf Check
    End Sub

    Public Property EnableRaisingEvents As Boolean
        Get
            Return poll.Enabled
        End Get
        Set(ByVal value As Boolean)
            poll.Enabled = value
        End Set
    End Property

    Public Property SynchronizingObject As ISynchronizeInvoke
        Get
            Return poll.SynchronizingObject
        End Get
        Set(ByVal value As ISynchronizeInvoke)
            poll.SynchronizingObject = value
        End Set
    End Property

    Private Sub Check(ByVal sender As Object, ByVal e As Timers.ElapsedEventArgs)
        Dim active As List(Of String) = Connections.Active()
        For Each name As String In active.Except(known)
            ' These event arguments carry no connection. DotRas arguments name the connection that
            ' changed.
            RaiseEvent Connected(Me, New RasConnectionEventArgs())
        Next
        For Each name As String In known.Except(active)
            RaiseEvent Disconnected(Me, New RasConnectionEventArgs())
        Next
        known = active
    End Sub

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then poll.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
