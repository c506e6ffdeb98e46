Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Xunit

' Serves, through the update server stand-in, a list with the entries 27 and 28 and their zips.
Public Class UpdateServerFixture
    Public Sub New()
        Dim folder As String = UpdateJobTests.NewTempFolder()
        ' The list names two entries, 27 and 28, each with a zip URL on a host that need not
        ' exist. The zips below are stored under the last path segment of those URLs, which is all
        ' the server looks at.
        File.WriteAllText(Path.Combine(folder, "updates.html"),
            "27/\/\http://game-updates.example/Update_27.zip\/\/\/28/\/\http://game-updates.example/Update_28.zip\/\/\/")
        MakeZip(Path.Combine(folder, "Update_27.zip"), "from27.txt", "27")
        ' Update_28 overwrites CurrentVersion.txt with 29 and adds a file in a subfolder, so the
        ' tests can see both an overwrite and the creation of a folder.
        MakeZip(Path.Combine(folder, "Update_28.zip"), "CurrentVersion.txt", "29", "data/new.txt", "28")
        ' Binding to port 0 lets the system pick a free port; the listener is stopped at once so
        ' the server can take that port.
        Dim free As New TcpListener(IPAddress.Loopback, 0)
        free.Start()
        Dim port As String = CType(free.LocalEndpoint, IPEndPoint).Port.ToString()
        free.Stop()
        ' Main never returns, so it runs on a background thread to keep it from holding the test
        ' process open.
        Dim server As New Thread(Sub() UpdateServer.Main({folder, port})) With {.IsBackground = True}
        server.Start()
        ' Polls up to 50 times, 100 ms apart, until the server accepts a connection, so the first
        ' test does not race the server's startup.
        For tries As Integer = 1 To 50
            Try
                Using New TcpClient("127.0.0.1", CInt(port))
                End Using
                Exit For
            Catch ex As SocketException
                Thread.Sleep(100)
            End Try
        Next
        ' The variable is process-wide, so the updater's requests to the example host are sent to
        ' the local server.
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & port)
    End Sub

    ' Writes a zip holding each name of the list with the text that follows it.
    Private Shared Sub MakeZip(ByVal zip As String, ByVal ParamArray namesAndTexts() As String)
        Using archive As ZipArchive = ZipFile.Open(zip, ZipArchiveMode.Create)
            ' The arguments come in name and text pairs.
            For i As Integer = 0 To namesAndTexts.Length - 1 Step 2
                Using writer As New StreamWriter(archive.CreateEntry(namesAndTexts(i)).Open())
                    writer.Write(namesAndTexts(i + 1))
                End Using
            Next
        End Using
    End Sub
End Class

''' <summary>
''' The class fixture starts one server and shares it across all three tests.
''' </summary>
Public Class UpdateJobTests
    Implements IClassFixture(Of UpdateServerFixture)

    <Fact>
    Public Sub InstallsTheUpdateOfCurrentVersionPlus27AndCleansUp()
        Dim game As String = NewTempFolder()
        File.WriteAllText(Path.Combine(game, "CurrentVersion.txt"), "1")
        ' Starting from version 1, only Update_28's files appear. So the test expects the entry
        ' equal to the version plus 27 to be installed, and the downloaded zip and its folder to
        ' be removed.
        Assert.Equal(0, RunUpdater(game))
        Assert.Equal("29", File.ReadAllText(Path.Combine(game, "CurrentVersion.txt")))
        Assert.Equal("28", File.ReadAllText(Path.Combine(game, "data", "new.txt")))
        Assert.False(File.Exists(Path.Combine(game, "from27.txt")))
        Assert.False(File.Exists(Path.Combine(game, "Update_28.zip")))
        Assert.False(Directory.Exists(Path.Combine(game, "Update_28")))
    End Sub

    <Fact>
    Public Sub WithoutCurrentVersionSaysSoAndInstallsNothing()
        Dim game As String = NewTempFolder()
        ' Exactly one message box is shown, and nothing is written to the game folder.
        Assert.Equal(1, RunUpdater(game))
        Assert.Empty(Directory.GetFileSystemEntries(game))
    End Sub

    <Fact>
    Public Sub WhenAlreadyCurrentInstallsNothingAndShowsNoError()
        Dim game As String = NewTempFolder()
        File.WriteAllText(Path.Combine(game, "CurrentVersion.txt"), "2")
        Assert.Equal(0, RunUpdater(game))
        ' Version 2 has no entry 29 in the list, so only the version file remains.
        Assert.Equal({Path.Combine(game, "CurrentVersion.txt")}, Directory.GetFileSystemEntries(game))
    End Sub

    Friend Shared Function NewTempFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Function

    ' Runs the updater's window in the game folder until its thread ends, closing each message box it shows; returns how many.
    Private Shared Function RunUpdater(ByVal game As String) As Integer
        ' The updater runs with the game folder as its current directory, where it finds
        ' CurrentVersion.txt.
        Directory.SetCurrentDirectory(game)
        Dim updater As New Auto_Updater.Form1()
        Dim shown As Integer = 0
        Using closer As New Windows.Forms.Timer() With {.Interval = 200}
            AddHandler closer.Tick, Sub()
                                        ' ToList copies the forms first, because closing one
                                        ' changes Application.OpenForms during the loop.
                                        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot updater).ToList()
                                            box.Close()
                                            shown += 1
                                        Next
                                    End Sub
            closer.Start()
            Application.Run(updater)
        End Using
        ' Application.Run returns when the window closes. Joining also waits for the updater's
        ' work thread to finish before the folder is checked.
        updater.thread.Join()
        Return shown
    End Function
End Class
