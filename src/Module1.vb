Option Explicit On
Imports System.Text
Imports System.IO
Imports Microsoft.Win32

Module Module1
    Public Const Quote As Char = Chr(34)

    ' globals initialized by the Sub Main
    Public isoLatin1 As System.Text.Encoding = System.Text.Encoding.GetEncoding(1252)
    Public WebStream As IO.Stream
    Public CurrentSSN As String
    Public SettingsKeyRoot As String ' HKCU settings root key name for parameters stored in User registry
    Public PerlEXE As String = ""    ' full pathname of the perl.exe to use to execute the UnForm client source code
    Public PerlClient As String = "" ' full path name of the UnForm client's perl (uf90c.pl) source file
    Public Language As String ' 3-digit code of language to load for messages
    Public MsgsFile As String ' full pathname of the primary messages file
    Public EngMsgsFile As String ' full pathname of the English messages file in case the primary is missing messages or not there
    Public MessageTitle As String, QuestionTitle As String, ErrorTitle As String ' titles for dialog messages
    Public HelpFile As String ' full path name of user manual (in format acceptable to Process.Start() with verb "open". may be a url.)
    Public HomeFolder As String ' full path name of this client's installation folder
    Public TempFolder As String ' full path name of the user's temp folder, not the uf90c subfolder
    Public RuntimeFolder As String ' full path name of folder holding runtime files after they have been extracted from zip and unencrypted
    Public LocalINI As String ' full pathname of local ini settings file (loaded only for selected settings)
    Public UserDataPath As String
    Public ErrorFile As String = ""
    Public ComSpec As String ' full path name of operating system command line interpreter (cmd.exe)
    Public ConsoleClient As String ' full path name of the .net console client
    Public AllArgs() As String      ' some arguments add more arguments to the list from temporary input files, this array reflects the resulting set of arguments
    Public ShowStatus As Boolean = False  ' determines whether a form showing live server logic messages will be used
    Public ArcLogin As String = "" ' remembers the login used to arcxxx activity during this session to avoid repeated prompts
    Public CancelJob As Boolean = False ' if the user asks to cancel a live stream

    Sub Main()

        ' The Main sub is the code that "runs" when the program is started, sort of like a "main" program that holds top
        ' level perl-like code.

        ' determine operating system settings
        SettingsKeyRoot = DirName(Application.UserAppDataRegistry.Name)
        ComSpec = Environ("ComSpec")
        If ComSpec = "" Then ComSpec = "cmd.exe"

        ' determine local user folders
        UserDataPath = Environ("appdata") & "\TORNERIO"
        If Not Directory.Exists(UserDataPath) Then Directory.CreateDirectory(UserDataPath)
        TempFolder = Path.GetTempPath
        ' Failure to create the shared folder is ignored. A missing LocalINI just makes ReadINI
        ' return "", so HomeFolder falls back to the executable's folder.
        If Not Directory.Exists(Environ("ProgramData") & "\TORNERIO") Then
            Try
                Directory.CreateDirectory(Environ("ProgramData") & "\TORNERIO")
            Catch ex As Exception

            End Try
        End If
        LocalINI = Environ("ProgramData") & "\TORNERIO\uf90c.ini"


        ' load the HomeFolder global variable using the value stored in the local ini file.
        HomeFolder = ReadINI(LocalINI, "defaults", "home")
        If HomeFolder = "" Then
            HomeFolder = DirName(Application.ExecutablePath)
        End If

        ' determine which message file to use for the language selected by the user (if installed) else use English
        Language = "eng"
        MsgsFile = HomeFolder & "\uf90cmsg." & Language
        EngMsgsFile = HomeFolder & "\uf90cmsg.eng"
        ConsoleClient = HomeFolder & "\uf90cc\uf90cc.exe"

        ' determine where the perl client source code file is
        PerlClient = HomeFolder & "\uf90c.pl"

        ' if running from the Visual Studio debug area
        If InStr(HomeFolder, "Visual Studio 2010") > 0 Then ConsoleClient = "m:\u0\unform90\client\uf90cc\uf90cc.exe"
        If InStr(HomeFolder, "Visual Studio 2010") > 0 Then PerlClient = "m:\u0\unform90\client\uf90c.pl"
        If InStr(HomeFolder, "Visual Studio 2010") > 0 Then EngMsgsFile = "m:\u0\unform90\client\uf90cmsg.eng"

        ' set default messages for titles used in message boxes
        MessageTitle = GetMsg("Main", "MessageTitle")
        QuestionTitle = GetMsg("Main", "QuestionTitle")
        ErrorTitle = GetMsg("Main", "ErrorTitle")

        ' Build the standard argument list from the command arguments
        GetAllArgs()

        ' Full path name of perl.exe
        PerlEXE = ReadINI(LocalINI, "defaults", "perl")
        If PerlEXE = "" Then
            If File.Exists("c:\perl\bin\perl.exe") Then PerlEXE = "c:\perl\bin\perl.exe"
            If PerlEXE = "" And File.Exists("c:\perl64\bin\perl.exe") Then PerlEXE = "c:\perl64\bin\perl.exe"
            If PerlEXE = "" And File.Exists("c:\strawberry\perl\bin\perl.exe") Then PerlEXE = "c:\strawberry\perl\bin\perl.exe"
        End If
        ' Perl is used only when both a perl.exe and the script file are found. Clearing PerlEXE
        ' makes RunCC fall back to the console client.
        If Not File.Exists(PerlClient) Then PerlEXE = ""

        ' special arguments processed here because the console client is not involved in the request being made;
        ' cases are also possible that would combinations of these and other request (a cambination would be treated
        ' with the priority in the order tested below)

        ' return informational text about the program from this code rather than running the .net console client
        If ArgExists("-about") Then
            MsgBox("UnForm 9.0 Client" & vbCrLf &
                    "Copyright 2014 by Rentator.  All right reserved." & vbCrLf &
                    "Published under license by TORNERIO." & vbCrLf & vbCrLf &
                   "Local INI file=" & LocalINI, MsgBoxStyle.OkOnly, MessageTitle)

            Return
        End If

        ' opens this client's ini file for easy editing
        If ArgExists("-config") Then
            Call Process.Start("notepad.exe", Quote & LocalINI & Quote)
            Return
        End If

        ' stores error messages in a file rather than showing an error dialog box (console client may override this)
        ErrorFile = ArgValue("-e")

        ' if input or output data is needed but missing then display an error message and exit
        If NeedInput() AndAlso (ArgValue("-i") = "" And ArgValue("-ix") = "") Then
            ErrorMsg(GetMsg("Main", "msgInput"))
            Return
        End If
        If NeedOutput() AndAlso ArgValue("-o") = "" Then
            ErrorMsg(GetMsg("Main", "msgOutput"))
            Return
        End If

        ' If the output destination is the local client and the status window has not been defined then automatically
        ' turn it on.
        If InStr(ArgValue("-o").ToLower, "client:") = 1 And Not ArgExists("-nostatus") Then
            ShowStatus = True
        Else
            If ArgExists("-status") Then ShowStatus = True
            If ArgExists("-nostatus") Then ShowStatus = False
        End If

        ' Get the user's login in one of the query window screens
        If ArgValue("-arclogin").ToLower = "ask" Then
            If frmLogin.ShowDialog = Windows.Forms.DialogResult.OK Then
                ArcLogin = frmLogin.txtLogin.Text & "/" & frmLogin.txtPassword.Text
            Else
                Return
            End If
        End If

        ' execute the client
        RunCC()

    End Sub

    Sub RunCC()
        ' executes the client

        ' setup the status window if needed
        If ShowStatus Then
            frmStatus.Show()
            Application.DoEvents()
        End If

        ' initialize process object
        Dim pInfo As ProcessStartInfo = New ProcessStartInfo()
        ' Start by using the console client (might run faster but harder to debug)
        ' The console client cannot run when a client account is in use (can do without is unusual) so use 'perl' in any
        ' of those cases
        If PerlEXE = "" Then
            pInfo.FileName = ConsoleClient
        Else
            pInfo.FileName = PerlEXE
        End If
        pInfo.CreateNoWindow = True
        pInfo.UseShellExecute = False
        pInfo.RedirectStandardError = True
        pInfo.RedirectStandardOutput = True
        Dim args As String = ""

        ' this line gets executed only if the perl 'perl client' is used for this job; perl opens the script
        ' itself, so its path is always quoted and given with forward slashes, which perl reads on every system
        If PerlClient > "" And PerlEXE > "" Then args += (Quote + PerlClient.Replace("\", "/") + Quote + " ")
        args += "-wcl"

        Dim arg As String = ""
        Dim needsQuotes() As Char = {" "c, ";"c, ">"c, "<"c, "|"c}
        ' build the argument string and quote items if needed
        For i As Integer = 0 To AllArgs.Length - 1
            args += " "
            arg = AllArgs(i)
            ' Arguments holding a space, ;, >, < or | are quoted for the command line. Those
            ' already starting with a quote, such as quoted items read from -z files, are passed
            ' as they are.
            If arg.IndexOfAny(needsQuotes) >= 0 AndAlso Not arg.StartsWith(Quote) Then arg = Quote & arg & Quote
            args += arg
        Next

        ' Special processing when the user requested a login to be entered
        If ArcLogin > "" Then
            ' store the password in a temp file
            Dim fn As String = TempFolder & "\uf90c." & System.Diagnostics.Process.GetCurrentProcess.Id.ToString & ".tmp"
            ' The login text goes through a file named after this process id and is handed over
            ' with -zx, so it never appears in the argument string.
            PutFile(fn, "-arclogin " & Quote & ArcLogin & Quote)
            args += " -zx " & Quote & fn & Quote
        End If

        pInfo.Arguments = args

        ' initialize the process using ProcessStartInfo
        Dim cmd As Process = Process.Start(pInfo)
        ' standard output is not shown; it is read and dropped so that a full pipe never stops the client
        cmd.BeginOutputReadLine()
        Dim stderr As IO.StreamReader = cmd.StandardError
        Dim line As String = ""

        ' Polls every 100 ms and calls DoEvents so the status window and its cancel button keep
        ' responding.
        Do Until cmd.HasExited
            If ShowStatus Then
                ' ReadLine waits for a whole line, so cancel and window events are only handled
                ' between lines of output.
                line = stderr.ReadLine()
                ' In Visual Basic an empty string compares equal to Nothing, so blank lines and
                ' end of stream are both skipped.
                If Not line = Nothing Then
                    frmStatus.txtStatus.Text += (line & vbCrLf)
                End If
            Else
                stderr.ReadLine() ' without the status window standard error is read and dropped, for the same reason
            End If
            If CancelJob Then
                cmd.Kill() ' CancelJob set to true by user when the cancel button is clicked on the status form
                ' Returning here skips the final read and the closing delay.
                stderr.Close()
                cmd.Close()
                Return
            End If
            Application.DoEvents()
            Threading.Thread.Sleep(100)   ' give some time to other processes
        Loop

        If ShowStatus Then
            ' Pick up whatever was written to standard error after the last line read before the
            ' process exited.
            frmStatus.txtStatus.Text += (stderr.ReadToEnd())
            ' delay just a little longer so the user has a chance to see trailing information in the status window
            Threading.Thread.Sleep(2000)
        End If
        stderr.Close()
        cmd.Close()

    End Sub

    Sub ErrorMsg(ByVal msg As String)
        ' handles the display of an error message resulting from bad input, server error, etc.
        ' Multiple instances of the client program may result form an batch file or form a server client definition
        ' using the NOCC parameter.  In those case the user may not wish to open an error message windows but instead
        ' see error files seperately or use live, append, message or some other method.

        If ErrorFile > "" Then
            ' PutFile replaces the error file's content. If the write throws, the message falls
            ' back to a dialog.
            Try
                PutFile(ErrorFile, msg)
                Return
            Catch ex As Exception

            End Try
        End If

        ' default processing is via a message box
        MsgBox(msg, MsgBoxStyle.Exclamation, ErrorTitle)
    End Sub
    Sub GetAllArgs()
        ' Initializes a list of arguments used during execution of the client.  A file can be named on the
        ' command line via the -zx (file deleted after being read by the client) or -z (file must be deleted
        ' when the user is done with the file) parameters.  To preserve the order of the user-provided
        ' parameters, this list includes the contents of the argument files in the place where they were named
        ' on the command line.  If the content of the  files is more than one argument then spaces in the contents
        ' will becode individual argument break.

        Dim filecontent As String = ""
        Dim i As Integer = 0
        Dim k As Integer = 0
        ' AllArgs always has at least one slot, empty when there are no arguments. n starts at -1
        ' so the first argument lands in index 0.
        ReDim AllArgs(0)
        AllArgs(0) = ""
        Dim n As Integer = -1
        With My.Application.CommandLineArgs
            For i = 0 To .Count - 1
                If i < .Count - 1 AndAlso
                    (.Item(i).ToLower = "-z" Or .Item(i).ToLower = "-zx") Then
                    filecontent = GetFile(.Item(i + 1))
                    If .Item(i).ToLower = "-zx" AndAlso File.Exists(.Item(i + 1)) Then File.Delete(.Item(i + 1))
                    ' File content is flattened: line breaks and tabs become spaces and runs of
                    ' spaces collapse to one, so the split below only sees single separators.
                    filecontent = filecontent.Replace(vbCrLf, vbLf)
                    filecontent = filecontent.Replace(vbLf, " ")
                    filecontent = filecontent.Replace(vbTab, " ")
                    filecontent = Trim(filecontent)
                    Do Until InStr(filecontent, "  ") = 0
                        filecontent = filecontent.Replace("  ", " ")
                    Loop
                    n += 1
                    ReDim Preserve AllArgs(n)
                    AllArgs(n) = "" ' an empty file leaves this slot empty, not unset
                    Dim inQuotes As Boolean = False
                    For k = 1 To Len(filecontent)
                        ' A double quote toggles quoted mode. Spaces inside quotes stay in the
                        ' argument, and the quote characters themselves are kept. For a file
                        ' holding -o "c:\my out.pdf", the result is -o and "c:\my out.pdf" with
                        ' its quotes.
                        If Mid(filecontent, k, 1) = Quote Then inQuotes = Not inQuotes
                        If Mid(filecontent, k, 1) <> " " Or inQuotes Then
                            AllArgs(n) += Mid(filecontent, k, 1)
                        Else
                            n += 1
                            ReDim Preserve AllArgs(n)
                        End If
                    Next
                    ' Skip the file name. Neither the -z/-zx flag nor its file name is added to
                    ' AllArgs. A -z or -zx given as the last argument has no file and is kept as
                    ' an ordinary argument.
                    i += 1
                Else
                    n += 1
                    ReDim Preserve AllArgs(n)
                    AllArgs(n) = .Item(i)
                End If
            Next
        End With
    End Sub
    Function ArgExists(ByVal argname As String) As Boolean
        ' Note: argname should include the leading "-" or "/"
        If InStr("-/", Left(argname, 1)) > 0 Then argname = Mid(argname, 2)
        argname = LCase(argname)
        For Each arg As String In AllArgs
            If LCase(arg) = "-" & argname Then
                Return True
            End If
            If LCase(arg) = "/" & argname Then
                Return True
            End If
        Next
        Return False
    End Function
    Function ArgValue(ByVal argname As String) As String
        ' Note: argname should include the leading "-" or "/"
        If AllArgs.Length < 2 Then Return "" ' This prevent an array index overrun

        If InStr("-/", Left(argname, 1)) > 0 Then argname = Mid(argname, 2)
        argname = LCase(argname)
        Dim arg As String
        ' Stops one short of the end so a flag given as the last argument returns "". The first
        ' occurrence wins.
        For i As Integer = 0 To AllArgs.Length - 2 ' -1 to prevent last index from getting the "next" value, -1 needed since this uses zero based indexing
            arg = AllArgs(i)
            If LCase(arg) = "-" & argname Or LCase(arg) = "/" & argname Then
                Return AllArgs(i + 1)
            End If
        Next
        Return ""
    End Function
    Function NeedInput() As Boolean
        ' The first listed flag in argument order decides. -arcput is tested before the general
        ' "-arc" prefix so it still requires input.
        For i As Integer = 0 To AllArgs.Length - 1
            If AllArgs(i).ToLower = "-testpr" Then Return False
            If AllArgs(i).ToLower = "-makemacro" Then Return False
            If AllArgs(i).ToLower = "-arcput" Then Return True ' value is a list of files to upload (tar'ed and compressed)
            If AllArgs(i).ToLower.StartsWith("-arc") Then Return False
            If AllArgs(i).ToLower = "-v" Then Return False
            If AllArgs(i).ToLower = "-jobs" Then Return False
            If AllArgs(i).ToLower = "-myjobs" Then Return False
            If AllArgs(i).ToLower = "-connections" Then Return False
            If AllArgs(i).ToLower = "-ping" Then Return False
        Next
        Return True
    End Function
    Function NeedOutput() As Boolean
        For i As Integer = 0 To AllArgs.Length - 1
            If AllArgs(i).ToLower = "-v" Then Return False
            If AllArgs(i).ToLower = "-arcput" Then Return False ' value is a list of files
            ' This test does not depend on i, so it gives the same answer on every pass.
            If ArgValue("-p").ToLower.StartsWith("win") Then
                ' this parm chooses a windows print queue
                Return False
            End If
        Next
        Return True
    End Function

    Function GetMsg(ByVal section As String, ByVal name As String, Optional ByVal defval As String = "") As String
        ' Loads either a message or a tip for a control; if there is a client message translation file for the
        ' language choosen then check there firstm otherwise or when the tranlation is missing use english instead
        GetMsg = ReadINI(MsgsFile, section, name)
        ' Falls back from the chosen language file to English, then to defval.
        If GetMsg = "" Then GetMsg = ReadINI(EngMsgsFile, section, name)
        If GetMsg = "" Then GetMsg = defval
    End Function

    Private MsgsFilename As String  ' holds the name of the client message file that has been loaded
    Private MsgsText As String      ' holds the text of the client message file

    Function ReadINI(ByVal filename As String, ByVal section As String, ByVal name As String, Optional ByVal defval As String = "") As String
        ' Returns the text from the identified section which is kept in the passed filename.  The section parameter must
        ' be the exact case-sensitive name of the section inside of square brackets.  The ouput is a block of text and not
        ' list of name-value pairs; it includes all tabs, blank lines, etc.

        ' If the entire ini section should be returned then the "name" parameter should be set to "" (or left off)
        ' otherwise it must be the left-most entry name in a name-value combination.  When a name is provided, then
        ' the associated name-value line is limited to just the name at which point the value after the equal sign is
        ' converted to a vb.net string.
        Dim txt As String
        Dim content As String
        If File.Exists(filename) Then
            ' Only the most recently read file is cached, so alternating between two files rereads
            ' each one every time. The leading CRLF lets a header on the very first line match the
            ' vbCrLf & "[" search.
            If MsgsFilename <> filename Then
                content = vbCrLf & GetFile(filename)
            Else
                content = MsgsText
            End If
            MsgsFilename = filename
            MsgsText = content
        Else
            ' When the file does not exist, the name itself is searched as ini text. A missing
            ' file therefore yields defval rather than an error, and the one-file cache is
            ' cleared.
            content = vbCrLf & filename ' when the file does not exist assume that 'filename' is the text contents instead
            MsgsFilename = ""
            MsgsText = ""
        End If
        txt = ""
        Dim k As Integer = InStr(content, vbCrLf & "[" & section & "]")
        If k > 0 Then
            ' Skip the leading CRLF so txt begins at "[section]".
            txt = Mid(content, k + 2)
            k = InStr(txt, vbCrLf & "[")
            ' Keep the section up to and including the CRLF before the next header. For "[a]" CRLF
            ' "x=1" CRLF "[b]", k is 9 and the first 10 characters are kept.
            If k > 0 Then txt = Left(txt, k + 1)
        Else
            Return defval
        End If
        If name > "" Then
            Dim ary() As String = Split(txt, vbCrLf)
            If ary.Length > 0 Then
                ' Start at 1 to skip the header line. A name matches, ignoring case, only when
                ' "name=" begins the line with no spaces around the "=". The first such line wins.
                For i As Integer = 1 To ary.Length - 1
                    If InStr(LCase(ary(i)), LCase(name) & "=") = 1 Then
                        ' The value is everything after the first "=", with \n, \r and \\ turned
                        ' back into LF, CR and a single backslash; \\ is set aside first, so that
                        ' c:\\new stays c:\new.
                        ReadINI = Replace _
                                    (Replace _
                                        (Replace( _
                                            Replace(Mid(ary(i), InStr(ary(i), "=") + 1), "\\", vbNullChar), "\n", vbLf), "\r", vbCr), vbNullChar, "\")
                        Exit Function
                    End If
                Next
            End If
            Return defval
        Else
            ' Whole-section mode drops the header line and returns the rest unchanged, including
            ' any trailing CRLF.
            txt = Mid(txt, InStr(txt, vbCrLf) + 2)
            Return txt
        End If
    End Function

    Sub WriteINI(ByVal filename As String, ByVal section As String, ByVal name As String, ByVal value As String)
        ' Saves either a single name-value or the entire content of an ini section to an ini file.  If the file
        ' contains information prior to (ie above) the section in question or below it, the other information
        ' is preserved.

        ' If the entire ini section should be saved then the "name" parameter should be set to "" (or left off)
        ' otherwise it must be the left-most entry name in a name-value combination.  When a name is provided, then
        ' the associated name-value line is limited to just the name and the passed "value" includes the original
        ' blank lines, tabs, comments or other content of a value that contains multiple lines.

        ' Note: in either case, if the section does not already exist then one is added to the end of file before
        ' writing the name-value line or more.

        Dim content As String = vbCrLf & GetFile(filename)
        Dim pre As String = ""
        Dim sec As String = ""
        Dim post As String = ""

        Dim k As Integer = InStr(content, vbCrLf & "[" & section & "]")
        If k > 0 Then
            ' pre keeps everything before the header, including the CRLF ahead of it. post starts
            ' at the next header, so all other sections are written back untouched.
            pre = Left(content, k + 1)
            sec = Mid(content, k + 2)
            k = InStr(sec, vbCrLf & "[")
            If k > 0 Then
                post = Mid(sec, k + 2)
                sec = Left(sec, k + 1)
            End If
        Else
            pre = content
            sec = "[" & section & "]" & vbCrLf
        End If
        If name > "" Then
            Dim ary() As String = Split(sec, vbCrLf)
            Dim found As Boolean = False
            ' a value is stored on a single line so escape any escape characters in the value
            ' strings as needed; note that the escape character itself must be handled first followed by the
            ' carriage return and newline characters.
            value = Replace(value, "\", "\\")
            value = Replace(value, vbCr, "\r")
            value = Replace(value, vbLf, "\n")
            If ary.Length > 0 Then
                For i As Integer = 1 To ary.Length - 1
                    If InStr(LCase(ary(i)), LCase(name) & "=") = 1 Then
                        ary(i) = name & "=" & value
                        found = True
                        Exit For
                    End If
                Next
            End If
            If Not found Then
                ' A name that is not found is appended as the last line of the section.
                ReDim Preserve ary(ary.Length)
                ary(ary.Length - 1) = name & "=" & value
            End If
            sec = Join(ary, vbCrLf)
        Else
            sec = "[" & section & "]" & vbCrLf & value
        End If
        ' Blank lines at each join are trimmed so repeated saves do not pile up empty lines. The
        ' vbCrLf added at the top is removed again here, and the file always ends with exactly one
        ' CRLF.
        content = TrimCRLF(TrimCRLF(pre, 3) & vbCrLf & TrimCRLF(sec, 3) & vbCrLf & TrimCRLF(post, 3), 3) & vbCrLf
        PutFile(filename, content)
        MsgsFilename = "" ' the next ReadINI reads the file again, not the cached text

    End Sub

    Function GetFile(ByVal filename As String) As String
        ' returns a file's contents as a string and not as a byte array.  In all cases, the ISO latin 1 code page is applied
        ' this code page is similar to ascii in that it uses one byte characters but it goes beyond the 8-bit limit of ascii to
        ' handle extended international characters.  UTF and Default page translations from bytes to string and back messed
        ' up characters for one and ignored characters for others depending on the direction of the conversion.
        ' A missing file reads as an empty string.
        If IO.File.Exists(filename) Then
            Return isoLatin1.GetString(File.ReadAllBytes(filename))
        Else
            Return ""
        End If
    End Function

    Sub PutFile(ByVal filename As String, ByVal content As String)
        ' writes a string to a file as bytes.  In all cases, the ISO latin 1 code page is applied
        ' this code page is similar to ascii in that it uses one byte characters but it goes beyond the 8-bit limit of ascii to
        ' handle extended international characters.  UTF and Default page translations from bytes to string and back messed
        ' up characters for one and ignored characters for others depending on the direction of the conversion.
        ' Note: instead of WriteAllText it is necessary to use WriteAllBytes so that the encoding applied internally
        Call File.WriteAllBytes(filename, isoLatin1.GetBytes(content))
    End Sub

    Function TrimCRLF(ByVal s As String, ByVal mode As Integer) As String
        ' removes blank and zero length lines at the start and/or end of a string.  1=left side, 2=right side, 3=both
        Dim c As String
        ' Only CR and LF characters are removed, so a line holding spaces stops the trim. An empty
        ' string ends both loops at once.
        If mode = 1 Or mode = 3 Then
            c = Left(s, 1)
            Do Until c <> vbLf And c <> vbCr
                s = Mid(s, 2)
                c = Left(s, 1)
            Loop
        End If
        If mode = 2 Or mode = 3 Then
            c = Right(s, 1)
            Do Until c <> vbLf And c <> vbCr
                s = Left(s, s.Length - 1)
                c = Right(s, 1)
            Loop
        End If
        Return s
    End Function

    Sub SaveWindow(ByRef f As Form, Optional subid As String = "")
        ' stores in the user registry the user's window size and location
        Dim r As Microsoft.Win32.RegistryKey
        Dim v As String
        If subid > "" Then subid = "-" & subid
        ' A minimized window is not saved, so a restore never starts minimized. The value is
        ' stored as "left,top,width,height,state", with the state as the numeric FormWindowState.
        If f.WindowState <> FormWindowState.Minimized Then
            r = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(SettingsKeyRoot & "\" & f.Name & subid)
            v = f.Left & "," & f.Top & "," & f.Width & "," & f.Height & "," & CStr(f.WindowState)
            r.SetValue("window", v)
            ' save control dimensions and sort orders for GroupView forms
            For Each c As Windows.Forms.Control In f.Controls
                Select Case LCase(c.GetType.Name)
                End Select
            Next
            r.Close()
        End If
    End Sub
    Sub RestoreWindow(ByRef f As Form, Optional subid As String = "")
        ' retrieves from the user registry the user's window size and location and moves sizes the window
        ' if needed
        Dim r As Microsoft.Win32.RegistryKey
        Dim v As String
        If subid > "" Then subid = "-" & subid
        r = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(SettingsKeyRoot & "\" & f.Name & subid)
        v = r.GetValue("window")
        ' GetValue returns Nothing when no value is stored, which compares equal to "".
        If v = "" Then v = "100,100,640,480,1"
        Dim maxX As Integer = Screen.GetWorkingArea(f).Width
        Dim maxY As Integer = Screen.GetWorkingArea(f).Height
        ' A malformed stored value is ignored, and the icon and captions are still applied below.
        Try
            f.SuspendLayout()
            Dim ary() As String = Split(v, ",")
            f.Left = Val(ary(0))
            f.Top = Val(ary(1))
            f.Width = Val(ary(2))
            f.Height = Val(ary(3))
            ' A minimized state is never saved, so in that case the form's own state is kept.
            If Val(ary(4)) <> FormWindowState.Minimized Then f.WindowState = CInt(Val(ary(4)))
            ' if the left application wwas minimized restore it to a normal state.
            If f.WindowState = FormWindowState.Minimized Then f.WindowState = FormWindowState.Normal
            ' keep info on screen
            f.Width = Math.Min(f.Width, maxX)
            f.Height = Math.Min(f.Height, maxY)
            If f.Left < 0 Then f.Left = 0
            If f.Top < 0 Then f.Top = 0
            ' The window is moved back only when more than half of it lies past the edge. For
            ' example, with a working width of 1280, a width of 800 and a left of 1000, 1000 + 400
            ' > 1280, so left becomes 480.
            If f.Left + f.Width / 2 > maxX Then f.Left = maxX - f.Width
            If f.Top + f.Height / 2 > maxY Then f.Top = maxY - f.Height
            f.ResumeLayout()
        Catch ex As Exception

        End Try
        r.Close()
        ' initialize form's icon
        f.Icon = My.Resources.uf90

        ' Update message captions and tips on form's child controls
        Call LoadCaptions(f, f.Name)

    End Sub
    Sub LoadCaptions(ByRef Container As System.Windows.Forms.Control, ByVal FormName As String)
        ' Loads partial form and menu captions and tips from the text imported with the master resource keys

        ' Top level call goes through the local controls.  To do this it calls itself, recursively, for each child control.
        Dim msgname As String = ""
        Dim msgvalue As String = ""
        If Container.Name > "" Then
            ' build the message key and try to load a caption
            msgname = Container.Name
            msgvalue = GetMsg(FormName, msgname)
            If msgvalue > "" Then
                Container.Text = msgvalue
            End If
            msgname += "_tip"
            msgvalue = GetMsg(FormName, msgname)
            ' next set tooltip for current control if a tip is present
            If msgvalue > "" Then
                Dim ctlType As String = TypeName(Container).ToLower
                Select Case ctlType
                    Case "toolstripbutton"
                        Dim q As ToolStripButton = New ToolStripButton
                        q.ToolTipText = msgvalue
                End Select
            End If
        End If
        ' recursive call to carry out the chaining downward
        For Each c As Windows.Forms.Control In Container.Controls
            Call LoadCaptions(c, FormName)
        Next

        ' special processing for menuitems
        Select Case TypeName(Container).ToLower
            ' Toolstrip items are not in Controls, so their captions and tips are set here.
            Case "toolstrip", "menustrip", "statusstrip", "contextmenustrip"
                Dim toolstr As ToolStrip = CType(Container, ToolStrip)
                For Each item As ToolStripItem In toolstr.Items
                    If item.Name > "" Then
                        msgname = item.Name
                        msgvalue = GetMsg(FormName, msgname)
                        Dim tipvalue As String = GetMsg(FormName, msgname & "_tip")
                        If msgvalue > "" Then
                            item.Text = msgvalue
                        End If
                        If tipvalue > "" Then
                            item.ToolTipText = tipvalue
                        End If
                    End If
                Next
                Return
            ' Column header texts come from keys named after each column.
            Case "datagridview"
                Dim view As DataGridView = CType(Container, DataGridView)
                For Each Column As DataGridViewColumn In view.Columns
                    If Column.Name > "" Then
                        msgvalue = GetMsg(FormName, Column.Name)
                        If msgvalue > "" Then
                            Column.HeaderText = msgvalue
                        End If
                    End If
                Next
        End Select

    End Sub
    Sub PutSetting(ByVal section As String, ByVal name As String, ByVal value As String)
        ' An empty section maps to the "Defaults" subkey.
        If section = "" Then section = "Defaults"
        Microsoft.Win32.Registry.SetValue(SettingsKeyRoot & "\" & section, name, value)
    End Sub
    Function GetSetting(ByVal section As String, ByVal name As String, Optional ByVal defval As String = "") As String
        If section = "" Then section = "Defaults"
        Dim v As Object = Microsoft.Win32.Registry.GetValue(SettingsKeyRoot & "\" & section, name, defval)
        ' Registry.GetValue returns Nothing, not defval, when the key itself is missing.
        If v Is Nothing Then v = defval
        Return v.ToString
    End Function
    Function BaseName(ByVal path As String) As String
        ' A forward slash takes precedence. When one exists, backslashes are not considered, so
        ' "c:\a/b\c.txt" gives "b\c.txt".
        Dim k As Integer = InStrRev(path, "/")
        If k = 0 Then k = InStrRev(path, "\")
        BaseName = Mid(path, k + 1)
    End Function

    Function DirName(ByVal path As String) As String
        ' returns the folder portion of a path - everything before the last slash or backslash
        ' like System.IO.Path.GetDirectoryName except that it returns blanks instead of throwing
        ' exceptions on bad paths; does not need to be a valid path or a path at all
        Dim k As Integer = InStrRev(path, "/")
        If k = 0 Then k = InStrRev(path, "\")
        ' if no folder separator, return an empty string
        If k > 0 Then DirName = Mid(path, 1, k - 1) Else DirName = ""
    End Function
    Function FileExtension(ByVal path As String) As String
        ' returns the extension portion of a path - everything after the last period
        ' does not need to be a valid path
        Dim k As Integer = InStrRev(path, ".")
        ' if no period, return an empty string
        If k > 0 Then FileExtension = LCase(Mid(path, k + 1)) Else FileExtension = ""
    End Function
    ' strips out any current extension and appends the .ext desired
    Function ForceExtension(ByVal path As String, ByVal extension As String) As String
        Dim k As Integer = InStrRev(path, ".")
        If Left(extension, 1) = "." Then extension = Mid(extension, 2)
        ' The existing period is kept, and a new one is added only when none exists. ("a.txt",
        ' "pdf") gives "a.pdf", and ("a", ".pdf") gives "a.pdf".
        If k > 0 Then ForceExtension = Mid(path, 1, k) & extension Else ForceExtension = path & "." & extension
    End Function
    Function TrimExtension(ByVal path As String) As String
        ' removes the extension, including its period, from a path
        Dim k As Integer = InStrRev(path, ".")
        If k > 0 Then TrimExtension = Left(path, k - 1) Else TrimExtension = path
    End Function
End Module
