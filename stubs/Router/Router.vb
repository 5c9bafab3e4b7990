' Stand-in for the Router program that Free VPN starts beside itself: it stays running while the
' program that started it runs, and does nothing else.
Module Router
    Sub Main()
        Dim parent As String = ParentId()
        Do While ParentId() = parent
            Threading.Thread.Sleep(1000)
        Loop
    End Sub

    ' The parent's process id is the second field after the bracketed name in /proc/self/stat; it
    ' changes when the parent ends and the process is handed to another.
    Private Function ParentId() As String
        Dim stat As String = IO.File.ReadAllText("/proc/self/stat")
        Return stat.Substring(stat.LastIndexOf(")"c) + 2).Split(" "c)(1)
    End Function
End Module
