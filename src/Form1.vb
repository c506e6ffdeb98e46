Imports System.IO
Imports ComponentAce.Compression.Archiver
Imports ComponentAce.Compression.ZipForge

Public Class Form1
    Public Current As String = System.IO.Directory.GetCurrentDirectory()
    ''' <summary>
    ''' The worker thread is created with the form and runs DownloadUpdate; Form1_Load starts it, so
    ''' checking, installing and launching all happen off the UI thread.
    ''' </summary>
    Public thread As System.Threading.Thread = New System.Threading.Thread(AddressOf DownloadUpdate)

    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        thread.Start()
    End Sub

    Dim CurrentVersion As String
    Public UpdateZip As String
    Private Sub DownloadUpdate()
        Try
            ' Turning off cross-thread checks lets this worker thread assign Label1.Text directly.
            Control.CheckForIllegalCrossThreadCalls = False
            Dim ar As New ZipForge()
            Dim MyWebClient As New System.Net.WebClient()
            Dim StrStartup As String = "http://game-updates.example/updates.html"
            Dim MyFile As String = MyWebClient.DownloadString(New Uri(StrStartup))
            ' The feed is split into entries on the literal four-character delimiter; each entry
            ' is searched below.
            Dim Update() As String = Split(MyFile, "\/\/\/")
            Dim GetCurrentVersion = Current & "\CurrentVersion.txt"
            If (System.IO.File.Exists(GetCurrentVersion)) Then
                Dim objReader As New System.IO.StreamReader(GetCurrentVersion)
                CurrentVersion = objReader.ReadToEnd()
                objReader.Close()
            Else
                MsgBox("Unable to get current version! Please redownload the full game from http://game-downloads.example/")
                Application.Exit()
                Exit Sub
            End If
            Dim TheUpdate() As String

            For index As Integer = 0 To UBound(Update) - 1 Step 1
                ' CurrentVersion + 27 adds numerically, so a file holding "100" makes this look
                ' for "127". The last element is never checked, and a later match overwrites an
                ' earlier one.
                If Update(index).Contains(CurrentVersion + 27) Then
                    ' Each matched entry holds the update name at index 0 and the download URL at
                    ' index 1.
                    TheUpdate = Split(Update(index), "/\/\")
                End If
            Next index
            ' With no matching entry nothing is installed and control jumps straight to starting
            ' the launcher.
            If TheUpdate Is Nothing Then GoTo StartLauncher
            ' The name is used to build file and folder paths, so anything containing a path
            ' separator is refused.
            If TheUpdate(0).IndexOfAny({"\"c, "/"c}) >= 0 Then Throw New IOException("The update's name " & TheUpdate(0) & " is not a file name.")

            Label1.Text = "Downloading Update..."

            UpdateZip = Current & "\Update_" & TheUpdate(0) & ".zip"
            If (System.IO.File.Exists(UpdateZip)) Then
                System.IO.File.Delete(UpdateZip)
            End If
            ' Any leftover zip has already been deleted, so the download writes a fresh file.
            My.Computer.Network.DownloadFile(TheUpdate(1), UpdateZip)
            Label1.Text = "Installing Update..."

            If (System.IO.Directory.Exists(Current & "\Update_" & TheUpdate(0))) Then
                System.IO.Directory.Delete(Current & "\Update_" & TheUpdate(0), True)
            End If
            ' Deleting and recreating the folder means extraction starts empty, without stale
            ' files.
            System.IO.Directory.CreateDirectory(Current & "\Update_" & TheUpdate(0))


            ar.FileName = UpdateZip
            ar.OpenArchive(FileMode.Open)
            ar.BaseDir = Current & "\Update_" & TheUpdate(0)
            Try
                ar.ExtractFiles("*.*")
            Finally
                ar.CloseArchive()
            End Try
            ' Passing True overwrites existing files in the install folder with the extracted
            ' ones.
            My.Computer.FileSystem.CopyDirectory(Current & "\Update_" & TheUpdate(0), Current, True)
            If (System.IO.File.Exists(UpdateZip)) Then
                System.IO.File.Delete(UpdateZip)
            End If

            If (System.IO.Directory.Exists(Current & "\Update_" & TheUpdate(0))) Then
                System.IO.Directory.Delete(Current & "\Update_" & TheUpdate(0), True)
            End If

StartLauncher:
            Dim pWin As New Process()

            ' The Pro launcher is tried first, then the Basic one; if both fail, the error is
            ' ignored and the app still exits.
            Try
                pWin.StartInfo.FileName = Current & "\YGOPRO Dawn of a New Era Launcher Pro.exe"
                pWin.Start()
            Catch
                Try
                    pWin.StartInfo.FileName = Current & "\YGOPRO Dawn of a New Era Launcher Basic.exe"
                    pWin.Start()
                Catch
                End Try
            End Try
            Application.Exit()
        Catch ex As Exception
            MsgBox("Unable to get current version! Please redownload the full game from http://game-downloads.example/" & vbCrLf & ex.Message)
            Application.Exit()
        End Try
    End Sub
End Class
