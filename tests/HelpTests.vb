Imports System.IO

Public Class HelpTests
    <Fact>
    Public Sub AboutShowsTheVersion()
        Program.Reset()
        Dim main = Program.Start()
        main.mnuAbout.PerformClick()
        Dim about = Global.NeighborhoodDatabase.My.MyProject.Forms.AboutForm
        ' DoEvents lets the About form show before its visibility is checked.
        Application.DoEvents()
        Assert.True(about.Visible)
        Assert.Equal("Version " & Global.NeighborhoodDatabase.My.MyProject.Application.Info.Version.ToString(), about.LabelVersion.Text)
        about.OKButton.PerformClick()
        ' The Close behind OK is expected to dispose the form.
        Assert.True(about.IsDisposed)
        main.btnClose.PerformClick()
    End Sub

    <Fact>
    Public Sub HelpOpensTheHelpPage()
        Program.Reset()
        Dim recorder = Path.Combine(Program.Folder, "Recorder.test")
        Directory.CreateDirectory(recorder)
        File.Delete(Path.Combine(recorder, "opened"))
        ' The fake xdg-open, put first on PATH below, writes its arguments to opened.new and then
        ' renames it, so the poll never reads a half-written file.
        File.WriteAllText(Path.Combine(recorder, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$@"" > """ & recorder & "/opened.new"" && mv """ & recorder & "/opened.new"" """ & recorder & "/opened""" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(recorder, "xdg-open")).WaitForExit()
        Dim searchPath = Environment.GetEnvironmentVariable("PATH")
        ' PATH is joined with a colon, as on Linux, and is restored in Finally even if a click
        ' throws.
        Environment.SetEnvironmentVariable("PATH", recorder & ":" & searchPath)
        Try
            Dim main = Program.Start()
            main.HelpToolStripMenuItem.PerformClick()
            main.btnClose.PerformClick()
        Finally
            Environment.SetEnvironmentVariable("PATH", searchPath)
        End Try
        Dim wait = Stopwatch.StartNew()
        ' The opener runs as a separate process, so the test polls for up to five seconds.
        Do Until File.Exists(Path.Combine(recorder, "opened")) OrElse wait.ElapsedMilliseconds > 5000
            Threading.Thread.Sleep(50)
        Loop
        Assert.Equal(Path.Combine(Program.Folder, "HelpFile.htm"), File.ReadAllText(Path.Combine(recorder, "opened")).Trim())
        Assert.Empty(Program.Messages)
    End Sub

    <Fact>
    Public Sub LogFileShowsTheLogInNotepad()
        Program.Reset()
        ' Without a log the menu only shows a message, as the last test expects, so a record is
        ' stored first, which is expected to write one.
        Program.Store("A")
        Dim main = Program.Start()
        main.LogFileToolStripMenuItem.PerformClick()
        main.btnClose.PerformClick()
        Dim wait = Stopwatch.StartNew()
        Dim notepad As String = Nothing
        Do Until notepad IsNot Nothing OrElse wait.ElapsedMilliseconds > 5000
            ' Looks through Linux's /proc for a numbered process whose command line names
            ' NotePad.exe.
            notepad = Directory.GetDirectories("/proc").Select(Function(folder) Path.GetFileName(folder)).Where(Function(id) id.All(AddressOf Char.IsDigit)).
                FirstOrDefault(Function(id) CommandLine(id).Contains("NotePad.exe"))
            Threading.Thread.Sleep(50)
        Loop
        Assert.NotNull(notepad)
        Dim command = CommandLine(notepad)
        ' The Notepad window is killed so that it does not outlive the test.
        Process.GetProcessById(CInt(notepad)).Kill()
        Assert.Matches("Windows.NotePad\.exe .*Data.Neigh\.Log$", command)
    End Sub

    Private Function CommandLine(ProcessId As String) As String
        Try
            ' /proc separates arguments with nulls; a process that ends while it is being read
            ' makes the read throw, which counts as no command line.
            Return File.ReadAllText("/proc/" & ProcessId & "/cmdline").Replace(vbNullChar, " ").Trim()
        Catch ex As IOException
            Return ""
        End Try
    End Function

    <Fact>
    Public Sub LogFileWithoutALogSaysSo()
        Program.Reset()
        Dim main = Program.Start()
        main.LogFileToolStripMenuItem.PerformClick()
        main.btnClose.PerformClick()
        Assert.Single(Program.Messages)
        Assert.Matches("^Could not open file '.*Data.Neigh\.Log' in Notepad$", Program.Messages(0))
    End Sub
End Class
