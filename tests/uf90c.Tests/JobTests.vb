Imports uf90c.Module1

' Module1 keeps its state in globals, so no two tests run at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' One test a job of uf90c (see README), run through uf90c.exe as a user starts it, or through
' Module1.RunCC as Main calls it where a window is looked at.
Public Class JobTests
    ' the folder of uf90c.exe as the build leaves it beside the tests: messages file, uf90c.pl, uf90cc\
    Private Shared ReadOnly Bin As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub New()
        Directory.CreateDirectory(Dir & "/TORNERIO")
    End Sub

    ' Starts uf90c.exe with its local INI, user folder and temporary files in this test's folder,
    ' the stand-in Notepad on PATH and this folder's editor as the one it opens files with.
    ' False when it has not ended within a minute.
    Private Function Run(ini As String, ParamArray args() As String) As Boolean
        File.WriteAllText(Dir & "/TORNERIO/uf90c.ini", ini.Replace(vbLf, vbCrLf))
        Dim info As New ProcessStartInfo(Bin & "/uf90c.exe", String.Join(" ", args.Select(Function(a) """" & a & """")))
        info.UseShellExecute = False
        info.EnvironmentVariables("ProgramData") = Dir
        info.EnvironmentVariables("appdata") = Dir
        info.EnvironmentVariables("VISUAL") = Dir & "/editor"
        info.EnvironmentVariables("PATH") = Path.GetFullPath(Bin & "/../../../../../stubs") & ":" & Environment.GetEnvironmentVariable("PATH")
        Dim p As Process = Process.Start(info)
        If p.WaitForExit(60000) Then Return True
        p.Kill()
        Return False
    End Function

    ' Sets the globals as Main does before it calls RunCC, with the status window on.
    Private Sub Prepare(ParamArray args() As String)
        SettingsKeyRoot = "Software\uf90c.Tests"
        HomeFolder = Bin
        MsgsFile = Bin & "\uf90cmsg.eng"
        EngMsgsFile = MsgsFile
        ConsoleClient = Bin & "\uf90cc\uf90cc.exe"
        TempFolder = Dir
        PerlEXE = ""
        AllArgs = args
        ShowStatus = True
        CancelJob = False
        ArcLogin = ""
    End Sub

    Private Function Status() As String
        Return Global.uf90c.My.MyProject.Forms.frmStatus.txtStatus.Text
    End Function

    <Fact>
    Public Sub MissingInputOrOutputIsWrittenToTheErrorFile()
        Run("", "-o", Dir & "/out.txt", "-e", Dir & "/err.txt")
        Assert.Equal("No input file was given. Name one with -i or -ix.", File.ReadAllText(Dir & "/err.txt"))
        Run("", "-i", Dir & "/in.txt", "-e", Dir & "/err.txt")
        Assert.Equal("No output was given. Name one with -o.", File.ReadAllText(Dir & "/err.txt"))
        Assert.False(File.Exists(Dir & "/out.txt"))
    End Sub

    <Fact>
    Public Sub ConsoleClientWritesTheOutput()
        File.WriteAllLines(Dir & "/in put.txt", {"one", "two"})
        Run("", "-i", Dir & "/in put.txt", "-o", Dir & "/out.txt")
        Assert.Equal({"one", "two"}, File.ReadAllLines(Dir & "/out.txt"))
    End Sub

    <Fact>
    Public Sub ArgumentFilesTakeTheirPlacesAndTheZxFileIsDeleted()
        File.WriteAllLines(Dir & "/in put.txt", {"one"})
        File.WriteAllText(Dir & "/args.z", "-i """ & Dir & "/in put.txt""")
        File.WriteAllText(Dir & "/args.zx", "-o" & vbCrLf & vbTab & Dir & "/out.txt" & vbCrLf)
        File.WriteAllText(Dir & "/empty.z", "")
        Run("", "-z", Dir & "/args.z", "-zx", Dir & "/args.zx", "-z", Dir & "/empty.z")
        Assert.Equal({"one"}, File.ReadAllLines(Dir & "/out.txt"))
        Assert.True(File.Exists(Dir & "/args.z"))
        Assert.False(File.Exists(Dir & "/args.zx"))
    End Sub

    <Fact>
    Public Sub PerlClientRunsTheJobWhenTheIniNamesPerl()
        ' a home folder without uf90cc\, so only the perl route can write the output
        Dim home As String = Dir & "/home"
        Directory.CreateDirectory(home)
        File.Copy(Bin & "/uf90cmsg.eng", home & "/uf90cmsg.eng")
        File.Copy(Bin & "/uf90c.pl", home & "/uf90c.pl")
        File.WriteAllLines(Dir & "/in.txt", {"one", "two"})
        Dim ini As String = "[defaults]" & vbLf & "home=" & home & vbLf & "perl=/usr/bin/perl" & vbLf
        Run(ini, "-i", Dir & "/in.txt", "-o", Dir & "/out.txt")
        Assert.Equal({"one", "two"}, File.ReadAllLines(Dir & "/out.txt"))

        ' a client that writes more than a pipe holds to standard output and standard error
        File.WriteAllText(home & "/uf90c.pl", "print 'x' x 200000; print STDERR 'y' x 200000; open my $o, '>', $ARGV[-1]; print $o ""done\n"";")
        Assert.True(Run(ini, "-i", Dir & "/in.txt", "-o", Dir & "/big.txt"))
        Assert.Equal({"done"}, File.ReadAllLines(Dir & "/big.txt"))
    End Sub

    <Fact>
    Public Sub ConfigOpensTheLocalIniInNotepad()
        ' an editor that notes the file it is asked to open
        File.WriteAllText(Dir & "/editor", "#!/bin/sh" & vbLf & "echo ""$1"" > """ & Dir & "/opened""" & vbLf)
        Process.Start("chmod", "+x " & Dir & "/editor").WaitForExit()
        Run("[defaults]" & vbLf, "-config")
        For i As Integer = 1 To 50
            If File.Exists(Dir & "/opened") Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal(Dir & "/TORNERIO/uf90c.ini", File.ReadAllText(Dir & "/opened").Trim())
    End Sub

    <Fact>
    Public Sub StatusWindowShowsTheClientsLinesAndCancelEndsTheClient()
        File.WriteAllLines(Dir & "/in.txt", Enumerable.Range(1, 3).Select(Function(n) n.ToString))
        Prepare("-i", Dir & "/in.txt", "-o", "client:" & Dir & "/out.txt")
        RunCC()
        Assert.Contains("line 3 written", Status())
        Assert.Equal(3, File.ReadAllLines(Dir & "/out.txt").Length)
        Global.uf90c.My.MyProject.Forms.frmStatus.Close()

        File.WriteAllLines(Dir & "/in.txt", Enumerable.Range(1, 20).Select(Function(n) n.ToString))
        Prepare("-i", Dir & "/in.txt", "-o", "client:" & Dir & "/out.txt")
        CancelJob = True
        RunCC()
        Threading.Thread.Sleep(1000)
        Global.uf90c.My.MyProject.Forms.frmStatus.Close()
        Assert.True(File.ReadAllLines(Dir & "/out.txt").Length < 20)
    End Sub

    <Fact>
    Public Sub LoginReachesTheClientThroughADeletedZxFile()
        File.WriteAllLines(Dir & "/in.txt", {"one"})
        Prepare("-arclogin", "ask", "-i", Dir & "/in.txt", "-o", Dir & "/out.txt")
        ArcLogin = "me/secret"
        RunCC()
        Assert.Contains("argument: -arclogin", Status())
        Assert.Contains("argument: me/secret", Status())
        Assert.Empty(Directory.GetFiles(Dir, "uf90c.*.tmp"))
        Global.uf90c.My.MyProject.Forms.frmStatus.Close()
    End Sub
End Class
