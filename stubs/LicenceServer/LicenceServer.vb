' Stand-in for the licence server (not the real one): the HTTP workflow that the login menu posts
' its JSON requests to. It always refuses, answering every request with {"result":"0"}, and prints
' each request's body so that a run can see what the program sent.
' Usage: mono LicenceServer.exe PORT (it listens on http://127.0.0.1:PORT/)
Module LicenceServer

    Sub Main(ByVal args As String())
        Dim prefix As String = "http://127.0.0.1:" & args(0) & "/"
        Dim listener As New HttpListener()
        listener.Prefixes.Add(prefix)
        listener.Start()
        Console.WriteLine("Listening on " & prefix)
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Using reader As New StreamReader(context.Request.InputStream, Encoding.UTF8)
                Console.WriteLine(reader.ReadToEnd())
            End Using
            Dim answer As Byte() = Encoding.UTF8.GetBytes("{""result"":""0""}")
            context.Response.ContentType = "application/json"
            context.Response.ContentLength64 = answer.Length
            context.Response.OutputStream.Write(answer, 0, answer.Length)
            context.Response.Close()
        Loop
    End Sub

End Module
