Namespace WindowsApplication1
Module Util
    ''' <summary>
    ''' Each of these shared fields reads "" until LoadSystemInformation or LoadRouteInformation
    ''' fills it, and any caller can overwrite it directly.
    ''' </summary>
    Public MachineName As String = ""
    Public Username As String = ""
    Public OsVersion As String = ""
    Public DomainName As String = ""
    Public CpuId As String = ""
    Public SessionServerUrl As String = ""

    ' Key and IV that the session server shares.
    Private ReadOnly Key As Byte() = Encoding.ASCII.GetBytes("r7Qx2LmW9vKp4TzN8cYb3HdJ6gFs1EuA")
    Private ReadOnly IV As Byte() = Encoding.ASCII.GetBytes("Z5nB0qXw7RkM2yVc9LtP4hGd8JsE1aUf")

    Public Sub LoadSystemInformation()
        MachineName = Environment.MachineName
        Username = Environment.UserName
        OsVersion = Environment.OSVersion.ToString()
        DomainName = Environment.UserDomainName
        ' When PROCESSOR_IDENTIFIER is not set, GetEnvironmentVariable returns Nothing, and If
        ' turns that into "".
        CpuId = If(Environment.GetEnvironmentVariable("PROCESSOR_IDENTIFIER"), "")
    End Sub

    Public Function getApplicationDir() As String
        ' Trimming the trailing separator returns the folder without it, so "C:\App\" becomes
        ' "C:\App".
        Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar)
    End Function

    Public Function isProcessRunning(ByVal name As String) As Boolean
        ' GetProcessesByName matches the process name without its ".exe" extension.
        Return Process.GetProcessesByName(name).Length > 0
    End Function

    ''' <summary>
    ''' Sets SessionServerUrl to the route server's reply, or "" if the request fails.
    ''' </summary>
    Public Sub LoadRouteInformation()
        Try
            Using client As New WebClient()
                ' Trim strips a trailing newline from the reply. A missing RouteServerUrl setting
                ' passes Nothing, and DownloadString then throws, so the Catch below sets "".
                SessionServerUrl = client.DownloadString(ConfigurationManager.AppSettings("RouteServerUrl")).Trim()
            End Using
        Catch ex As Exception
            SessionServerUrl = ""
        End Try
    End Sub

    Private Function Cipher() As RijndaelManaged
        ' A 256-bit block size makes this Rijndael rather than AES. The 32-byte ASCII key and IV
        ' match the 256-bit key and block sizes, and every setting must equal the session server's
        ' for replies to decrypt.
        Return New RijndaelManaged With {.KeySize = 256, .BlockSize = 256, .Mode = CipherMode.CBC, .Key = Key, .IV = IV}
    End Function

    Public Function EncryptRJ256(ByVal text As String) As String
        Dim data As Byte() = Encoding.UTF8.GetBytes(text)
        Using rj As RijndaelManaged = Cipher()
            ' Default PKCS7 padding rounds the output up to whole 32-byte blocks. For example, 5
            ' UTF-8 bytes become 32 cipher bytes, which become 44 Base64 characters.
            Return Convert.ToBase64String(rj.CreateEncryptor().TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function

    ''' <summary>
    ''' Throws when the text is not Base64 of a ciphertext made with this key.
    ''' </summary>
    Public Function DecryptRJ256(ByVal text As String) As String
        Dim data As Byte() = Convert.FromBase64String(text)
        Using rj As RijndaelManaged = Cipher()
            Return Encoding.UTF8.GetString(rj.CreateDecryptor().TransformFinalBlock(data, 0, data.Length))
        End Using
    End Function
End Module
End Namespace
