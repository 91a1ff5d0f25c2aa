Imports System.IO
Imports System.IO.Compression

Public Class Main

    ''' <summary>
    ''' Filled from the "version" line of the info file; the text after the bar is implicitly
    ''' converted to Integer.
    ''' </summary>
    Dim Version As Integer = 0
    Dim Download As String = ""
    Dim ChangeLog As String = ""

    Private Sub Main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ButtonStart.BringToFront()
        Dim args() As String = Environment.GetCommandLineArgs()
        ' Two arguments means the executable path plus one info-file URL; any other count closes
        ' the form without updating.
        If args.Count = 2 Then
            Dim Info() As String = GetUpdateInfo(args.Last()).Split(vbNewLine)
            For Each l As String In Info
                ' Keys are matched case-insensitively and the value is the last bar-separated
                ' piece, so "Version | 3" sets Version to 3; a repeated key keeps its last line.
                ' Trim strips leftover line-break characters.
                If l.Split("|").First().Trim().ToLower() = "version" Then Version = l.Split("|").Last().Trim()
                If l.Split("|").First().Trim().ToLower() = "download" Then Download = l.Split("|").Last().Trim()
                If l.Split("|").First().Trim().ToLower() = "changelog" Then ChangeLog = l.Split("|").Last().Trim()
            Next
        Else
            Me.Close()
        End If
    End Sub

    Private Shared Function GetUpdateInfo(ByVal Url As String) As String
        Using client As New Net.WebClient(), reader As New StreamReader(client.OpenRead(Url))
            Return reader.ReadToEnd()
        End Using
    End Function

    ''' <summary>
    ''' Shared check against the same info-file format: any download or parse exception yields
    ''' False. It returns True only when the remote version is strictly greater, e.g. 5 against 4;
    ''' equal versions or a missing key (InfoVersion 0) give False.
    ''' </summary>
    Public Shared Function CheckUpdate(ByVal Url As String, ByVal Version As Integer) As Boolean
        Try
            Dim Info As String = GetUpdateInfo(Url)
            Dim InfoVersion As Integer = 0
            For Each l As String In Info.Split(vbNewLine)
                If l.Split("|").First().Trim().ToLower() = "version" Then InfoVersion = l.Split("|").Last().Trim()
            Next
            Return (InfoVersion > Version)
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub ButtonInfo_Click(sender As Object, e As EventArgs) Handles ButtonInfo.Click
        ' ChangeLog stays empty when the info file had no "changelog" line.
        System.Diagnostics.Process.Start(ChangeLog)
    End Sub

    ''' <summary>
    ''' Runs once per click: download, extract to a temp folder, then copy over the application
    ''' folder. The button is hidden so the sequence cannot be started twice.
    ''' </summary>
    Private Async Sub Start() Handles ButtonStart.Click
        Try
            ButtonStart.Visible = False

            LabelStatus.Text = "Downloading update files..."
            ProgressBar1.Value = 5
            Await Task.Delay(250)

            ' Fixed names under the temp folder, so each run reuses and clears the same paths.
            Dim zipFilePath As String = Path.GetTempPath() & "autoupdate.zip"
            Dim zipdir As String = Path.GetTempPath() & "extract"

            If My.Computer.FileSystem.FileExists(zipFilePath) Then My.Computer.FileSystem.DeleteFile(zipFilePath)

            My.Computer.Network.DownloadFile(Download, zipFilePath)

            ' Clearing the old extract folder keeps stale files from a previous run out of the
            ' copy step.
            If My.Computer.FileSystem.DirectoryExists(zipdir) Then
                My.Computer.FileSystem.DeleteDirectory(zipdir, FileIO.DeleteDirectoryOption.DeleteAllContents)
            End If

            My.Computer.FileSystem.CreateDirectory(zipdir)

            LabelStatus.Text = "Extracting update files..."
            ProgressBar1.Value = 25
            Await Task.Delay(500)

            Dim index As Integer = 0
            Dim count As Integer = 0
            Dim extractRoot As String = Path.GetFullPath(zipdir)
            ' The trailing separator keeps the prefix test below from accepting a sibling such as
            ' "extract2".
            If Not extractRoot.EndsWith(Path.DirectorySeparatorChar.ToString()) Then extractRoot &= Path.DirectorySeparatorChar
            Using archive As ZipArchive = ZipFile.OpenRead(zipFilePath)
                count = archive.Entries.Count
                For Each entry As ZipArchiveEntry In archive.Entries
                    LabelStatus.Text = "Extracting " & entry.FullName & "..."
                    ' Maps extraction onto 25–45%: with 4 entries, index 2 gives 25 + 40/4 = 35.
                    ProgressBar1.Value = CInt(25.0 + (20 * index) / count)

                    Dim entryPath As String = Path.GetFullPath(Path.Combine(extractRoot, entry.FullName))
                    ' An entry resolving outside the extract folder aborts the whole update
                    ' through the Catch below.
                    If Not entryPath.StartsWith(extractRoot, StringComparison.OrdinalIgnoreCase) Then
                        Throw New IOException("Archive entry is outside the extraction folder: " & entry.FullName)
                    End If

                    Directory.CreateDirectory(Path.GetDirectoryName(entryPath))
                    ' Entries with an empty Name are folder entries; only their directory is
                    ' created.
                    If entry.Name <> "" Then entry.ExtractToFile(entryPath, True)

                    index += 1
                    Await Task.Delay(100)
                Next
            End Using

            ProgressBar1.Value = 45

            Dim files As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(zipdir, FileIO.SearchOption.SearchAllSubDirectories)
            index = 0
            count = files.Count
            For Each file As String In files
                ' Removing the extract root leaves the relative path, so subfolders are recreated
                ' under the startup folder.
                Dim filename As String = file.Substring(extractRoot.Length)
                LabelStatus.Text = "Copying " & filename & "..."
                ' Copying fills 45–95%, then jumps to 100.
                ProgressBar1.Value = CInt(45.0 + (50 * index) / count)
                Dim targetPath As String = Path.Combine(Application.StartupPath, filename)
                My.Computer.FileSystem.CopyFile(file, targetPath, True)
                index += 1
                Await Task.Delay(100)
            Next

            ProgressBar1.Value = 100
            LabelStatus.Text = "Finished update."
            Await Task.Delay(2000)

            ' The form closes only on success; after an error it stays open with the button
            ' hidden.
            Me.Close()

        Catch ex As Exception
            MsgBox("An error occurred when trying to update.", MsgBoxStyle.Exclamation)
        End Try
    End Sub

End Class
