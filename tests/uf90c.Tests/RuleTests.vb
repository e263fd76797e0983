Imports uf90c.Module1

' The rules that Main's checks and the INI and messages files rest on.
Public Class RuleTests

    <Fact>
    Public Sub ArgumentsAreFoundByEitherPrefixAndDecideWhatIsNeeded()
        ' The slash prefix and upper case still have to match "-e" and "-arcget", and "-i" is last
        ' with no word after it, so ArgValue must give "".
        AllArgs = {"/E", "err.txt", "-ARCGET", "-i"}
        Assert.Equal("err.txt", ArgValue("-e"))
        Assert.True(ArgExists("-arcget"))
        Assert.Equal("", ArgValue("-i"))
        Assert.False(NeedInput())
        AllArgs = {"-arcput", "files"}
        Assert.True(NeedInput())
        Assert.False(NeedOutput())
        ' The same -p option is expected to need an output for "lp" but not for "WinPrinter".
        AllArgs = {"-i", "in", "-p", "WinPrinter"}
        Assert.False(NeedOutput())
        AllArgs = {"-i", "in", "-p", "lp"}
        Assert.True(NeedOutput())
    End Sub

    <Fact>
    Public Sub IniValuesAreReadFromTheirOwnSection()
        Dim fn As String = Path.GetTempFileName()
        ' "Home" must match "home", and the escapes \\ and \n in the file must read back as one
        ' backslash and a line feed.
        File.WriteAllText(fn, "[defaults]" & vbCrLf & "Home=/a" & vbCrLf & "perl=c:\\perl\nx" & vbCrLf & "new=c:\\new" & vbCrLf & "[other]" & vbCrLf & "home=/b" & vbCrLf)
        Assert.Equal("/a", ReadINI(fn, "defaults", "home"))
        Assert.Equal("c:\perl" & vbLf & "x", ReadINI(fn, "defaults", "perl"))
        Assert.Equal("c:\new", ReadINI(fn, "defaults", "new"))
        Assert.Equal("/b", ReadINI(fn, "other", "home"))
        ' The fourth argument is returned when the key is absent from the section, or the section
        ' is absent.
        Assert.Equal("none", ReadINI(fn, "other", "perl", "none"))
        Assert.Equal("none", ReadINI(fn, "missing", "home", "none"))
        File.Delete(fn)
    End Sub
End Class
