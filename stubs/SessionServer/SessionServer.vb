' Stand-in for the route and session server that hands out VPN accounts.
' SessionServer.exe PORT SERVER USER PASSWORD listens on 127.0.0.1:PORT: /route answers the session
' address, /session answers SERVER:USER:PASSWORD encrypted, or an encrypted message when the client's
' machine or user name is missing or does not decrypt.
Module SessionServer
    ' The server's own copy of the key and IV that the client holds.
    Private ReadOnly Key As Byte() = Encoding.ASCII.GetBytes("r7Qx2LmW9vKp4TzN8cYb3HdJ6gFs1EuA")
    Private ReadOnly IV As Byte() = Encoding.ASCII.GetBytes("Z5nB0qXw7RkM2yVc9LtP4hGd8JsE1aUf")

    Sub Main(ByVal args As String())
        Dim root As String = "http://127.0.0.1:" & args(0) & "/"
        Dim listener As New HttpListener()
        listener.Prefixes.Add(root)
        listener.Start()
        Console.WriteLine("Listening on " & root)
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim reply As String = root & "session"
            If context.Request.Url.AbsolutePath = "/session" Then
                Dim facts As String() = Array.ConvertAll({"MN", "UN", "OV", "DN", "CD"}, Function(name) Decrypt(context.Request.Headers(name)))
                Console.WriteLine("Session for " & String.Join(" | ", facts))
                reply = Transform(If(facts(0) = "" OrElse facts(1) = "", "Machine and user name are required",
                                     args(1) & ":" & args(2) & ":" & args(3)), True)
            End If
            Dim data As Byte() = Encoding.UTF8.GetBytes(reply)
            context.Response.OutputStream.Write(data, 0, data.Length)
            context.Response.Close()
        Loop
    End Sub

    ''' <summary>
    ''' The header's text, or "" when it is missing or does not decrypt.
    ''' </summary>
    Private Function Decrypt(ByVal header As String) As String
        Try
            Return Transform(header, False)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Function Transform(ByVal text As String, ByVal encrypt As Boolean) As String
        Using rj As New RijndaelManaged With {.KeySize = 256, .BlockSize = 256, .Mode = CipherMode.CBC, .Key = Key, .IV = IV}
            If encrypt Then
                Dim data As Byte() = Encoding.UTF8.GetBytes(text)
                Return Convert.ToBase64String(rj.CreateEncryptor().TransformFinalBlock(data, 0, data.Length))
            End If
            Dim cipher As Byte() = Convert.FromBase64String(text)
            Return Encoding.UTF8.GetString(rj.CreateDecryptor().TransformFinalBlock(cipher, 0, cipher.Length))
        End Using
    End Function
End Module
