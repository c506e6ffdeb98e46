' Stand-in for the game's update server: UpdateServer.exe FOLDER PORT answers each GET on PORT,
' for any host (the updater reaches it through http_proxy), with the file of FOLDER that the path names.
Imports System.IO
Imports System.Net

Public Module UpdateServer
    Public Sub Main(ByVal args() As String)
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://+:" & args(1) & "/")
        listener.Start()
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Dim file As String = Path.Combine(args(0), Uri.UnescapeDataString(context.Request.Url.AbsolutePath.TrimStart("/"c)))
            If IO.File.Exists(file) Then
                Dim data() As Byte = IO.File.ReadAllBytes(file)
                context.Response.ContentLength64 = data.Length
                context.Response.OutputStream.Write(data, 0, data.Length)
            Else
                context.Response.StatusCode = 404
            End If
            context.Response.Close()
        Loop
    End Sub
End Module
