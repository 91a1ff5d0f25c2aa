Imports System.IO
Imports System.IO.Compression
Imports Xunit

''' <summary>
''' Tests AutoUpdater from the outside, using a fresh temp folder for each test instance.
''' InfoAddress writes a pipe-separated info file into that folder and returns its file URI, and
''' Start launches external commands without the shell. One test calls CheckUpdate directly against
''' the advertised version 3. The other two run AutoUpdater.exe under mono: one with no argument,
''' and one with an info address whose download is a zip. For the zip run, xdotool presses space in
''' its window, then the test checks that every zipped file, including one in a subfolder, lands
''' beside the copied exe.
''' </summary>
Public Class MainTests

    ReadOnly folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    Private Function InfoAddress(ByVal download As String) As String
        Dim info As String = Path.Combine(folder, "info.txt")
        File.WriteAllText(info, "version|3" & vbCrLf & "download|" & download & vbCrLf & "changelog|file:///changes.txt" & vbCrLf)
        Return New Uri(info).AbsoluteUri
    End Function

    Private Shared Function Start(ByVal command As String, ByVal arguments As String) As Process
        Return Process.Start(New ProcessStartInfo(command, arguments) With {.UseShellExecute = False})
    End Function

    <Fact>
    Public Sub CheckUpdateIsTrueOnlyForAHigherVersion()
        Dim address As String = InfoAddress("file:///update.zip")
        Assert.True(AutoUpdater.Main.CheckUpdate(address, 2))
        Assert.False(AutoUpdater.Main.CheckUpdate(address, 3))
        ' Appending ".missing" points at a file that does not exist, so CheckUpdate must return
        ' False here rather than throw.
        Assert.False(AutoUpdater.Main.CheckUpdate(address & ".missing", 2))
    End Sub

    <Fact>
    Public Sub StartedWithoutAnAddressItCloses()
        ' WaitForExit returns False after 60 seconds, so a process that stays open fails the test.
        Assert.True(Start("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AutoUpdater.exe") & """").WaitForExit(60000))
    End Sub

    <Fact>
    Public Sub StartUpdateCopiesTheZipsFilesAndFoldersBesideTheExe()
        Dim app As String = Directory.CreateDirectory(Path.Combine(folder, "app")).FullName
        ' The updater writes beside its own exe, so it runs from this copy and not from the test's
        ' build folder.
        For Each built As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            File.Copy(built, Path.Combine(app, Path.GetFileName(built)))
        Next
        Dim content As String = Directory.CreateDirectory(Path.Combine(folder, "content")).FullName
        File.WriteAllText(Path.Combine(content, "one.txt"), "1")
        File.WriteAllText(Path.Combine(content, "two.txt"), "2")
        File.WriteAllText(Path.Combine(Directory.CreateDirectory(Path.Combine(content, "sub")).FullName, "three.txt"), "3")
        ZipFile.CreateFromDirectory(content, Path.Combine(folder, "update.zip"))

        Dim updater As Process = Start("mono", """" & Path.Combine(app, "AutoUpdater.exe") & """ " & InfoAddress(New Uri(Path.Combine(folder, "update.zip")).AbsoluteUri))
        ' Takes the first window named Updater found within 60 seconds, focuses it and sends a
        ' space key, so the run needs nobody at the keyboard.
        Start("sh", "-c 'id=$(timeout 60 xdotool search --sync --name Updater | head -n 1); xdotool windowfocus $id; xdotool key --window $id space'").WaitForExit()
        Assert.True(updater.WaitForExit(60000))
        Assert.Equal("1", File.ReadAllText(Path.Combine(app, "one.txt")))
        Assert.Equal("2", File.ReadAllText(Path.Combine(app, "two.txt")))
        Assert.Equal("3", File.ReadAllText(Path.Combine(app, "sub", "three.txt")))
    End Sub

End Class
