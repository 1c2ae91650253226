' Stand-in for the mod's download site (www.downloads.example): serves the files of a folder by
' the request's path, and 404 for what the folder lacks. The installer reaches it through
' http_proxy, so it takes proxied requests for any host name.
' Usage: mono Site.exe FOLDER PORT
Public Module Site

    Sub Main(ByVal args() As String)
        Start(args(0), CInt(args(1)))
        Console.WriteLine("site stand-in: serving " & args(0) & " on port " & args(1))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    Public Function Start(ByVal folder As String, ByVal port As Integer) As Net.HttpListener
        Dim listener As New Net.HttpListener()
        listener.Prefixes.Add("http://*:" & port & "/")
        listener.Start()
        Dim serving As New Threading.Thread(Sub() Serve(listener, folder)) With {.IsBackground = True}
        serving.Start()
        Return listener
    End Function

    Private Sub Serve(ByVal listener As Net.HttpListener, ByVal folder As String)
        Do While listener.IsListening
            Dim context As Net.HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As Exception
                Exit Do
            End Try
            Dim file As String = IO.Path.Combine(folder, Uri.UnescapeDataString(context.Request.Url.AbsolutePath).TrimStart("/"c))
            Try
                If IO.File.Exists(file) Then
                    Dim data() As Byte = IO.File.ReadAllBytes(file)
                    context.Response.ContentLength64 = data.Length
                    context.Response.OutputStream.Write(data, 0, data.Length)
                Else
                    context.Response.StatusCode = 404
                End If
                context.Response.Close()
            Catch ex As Exception
                Console.WriteLine("site stand-in: " & ex.Message)
            End Try
        Loop
    End Sub

End Module
