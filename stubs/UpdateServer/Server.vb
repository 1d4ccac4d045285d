' Stand-in für den Update-Server von SolsaLin (und für die Seite, die Updater.SearchUpdate zuerst
' prüft). Ein kleiner HTTP-Server nur auf 127.0.0.1: GET mit einem Pfad, der eine Datei seines
' Ordners nennt, liefert diese Datei, jeder andere Pfad eine leere Antwort 200. Auch die absolute
' URL einer Anfrage über einen Proxy (http_proxy) wird verstanden.
' Aufruf: mono UpdateServer.exe [Ordner] [Port]   (Vorgabe: eigener Ordner, 8765)
Public Module Server

    Public Sub Main(ByVal args() As String)
        Dim Ordner As String = If(args.Length > 0, args(0), AppDomain.CurrentDomain.BaseDirectory)
        Dim Port As Integer = If(args.Length > 1, CInt(args(1)), 8765)
        Dim Listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, Port)
        Listener.Start()
        Console.WriteLine("Update-Server-Stand-in auf http://127.0.0.1:" & Port & "/ mit " & IO.Path.GetFullPath(Ordner))
        Do
            Dim Client As Net.Sockets.TcpClient = Listener.AcceptTcpClient()
            Threading.ThreadPool.QueueUserWorkItem(Sub() Bedienen(Client, Ordner))
        Loop
    End Sub

    Private Sub Bedienen(ByVal Client As Net.Sockets.TcpClient, ByVal Ordner As String)
        Using Client
            Try
                Beantworten(Client.GetStream(), Ordner)
            Catch ex As IO.IOException
                ' Client hat abgebrochen, z.B. ein abgebrochener Download
            End Try
        End Using
    End Sub

    Private Sub Beantworten(ByVal Strom As Net.Sockets.NetworkStream, ByVal Ordner As String)
        Dim Leser As New IO.StreamReader(Strom, Text.Encoding.ASCII)
        Dim Anfrage As String = Leser.ReadLine()
        Do While Not String.IsNullOrEmpty(Leser.ReadLine())
        Loop
        If Anfrage Is Nothing Then Exit Sub

        ' "GET /version.txt HTTP/1.1" oder über den Proxy "GET http://host/version.txt HTTP/1.1"
        Dim Url As String = Anfrage.Split(" "c)(1)
        Dim Pfad As String = If(Url.Contains("://"), New Uri(Url).AbsolutePath, Url.Split("?"c)(0))
        Dim Name As String = Uri.UnescapeDataString(Pfad.TrimStart("/"c))
        Dim Datei As String = IO.Path.Combine(Ordner, Name)
        Dim Inhalt() As Byte = New Byte() {}
        If Name <> "" AndAlso Not Name.Contains("/") AndAlso IO.File.Exists(Datei) Then Inhalt = IO.File.ReadAllBytes(Datei)
        Console.WriteLine(Anfrage & " -> " & Inhalt.Length & " Bytes")

        Dim Kopf() As Byte = Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Type: application/octet-stream" & vbCrLf &
                                                         "Content-Length: " & Inhalt.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
        Strom.Write(Kopf, 0, Kopf.Length)
        Strom.Write(Inhalt, 0, Inhalt.Length)
    End Sub

End Module
