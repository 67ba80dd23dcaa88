''' <summary>
''' Tests of Command.Net's commands: each starts ./cmdnet as its users do, in a fresh temporary
''' folder, with the test's lines on standard input, and reads what it prints and leaves.
''' </summary>
Public Class CommandTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own new temporary folder, and xUnit builds a fresh instance for
    ''' every test, so no test sees another's files; Dispose removes the folder afterwards.
    ''' </summary>
    Private ReadOnly Folder As String = Directory.CreateTempSubdirectory("cmdnet").FullName
    ''' <summary>
    ''' The program prints this path-plus-"&gt;" before reading each line, so tests find or count it
    ''' to tell where one command's output ends and the next begins.
    ''' </summary>
    Private ReadOnly Prompt As String = Folder & ">"
    ''' <summary>
    ''' This is the exact message the program prints for a command with missing or malformed
    ''' arguments; several tests check for it or count it.
    ''' </summary>
    Private Const Syntax As String = "The syntax of the command is incorrect."

    Public Sub Dispose() Implements IDisposable.Dispose
        ' True makes the delete recursive, so files and subfolders left by the test or by the
        ' program are removed as well.
        Directory.Delete(Folder, True)
    End Sub

    ''' <summary>
    ''' Finds the launcher script by walking up from the test binaries' folder to the first folder
    ''' that holds both a cmdnet file and a src folder; if none exists up to the root, Dir becomes
    ''' Nothing and Path.Combine throws.
    ''' </summary>
    Private Shared Function Launcher() As String
        Dim Dir As String = AppContext.BaseDirectory
        Do Until File.Exists(Path.Combine(Dir, "cmdnet")) AndAlso Directory.Exists(Path.Combine(Dir, "src"))
            ' BaseDirectory ends in a separator, and GetDirectoryName("/a/b/") returns "/a/b"
            ' without moving up, so the separator is trimmed first to make each pass climb one
            ' level.
            Dir = Path.GetDirectoryName(Path.TrimEndingDirectorySeparator(Dir))
        Loop
        Return Path.Combine(Dir, "cmdnet")
    End Function

    ''' <summary>Runs the program to the end of its input; closeBox presses Return on its message box.</summary>
    Private Function Run(Input As String, Optional CloseBox As Boolean = False, Optional Args As String() = Nothing) As String
        ' The working directory is the test folder, so relative names in commands resolve there
        ' and the printed prompt equals Prompt.
        Dim Info As New ProcessStartInfo(Launcher()) With {
            .WorkingDirectory = Folder, .RedirectStandardInput = True,
            .RedirectStandardOutput = True, .RedirectStandardError = True}
        ' ArgumentList passes each element as its own argument without quoting, e.g. {"/cd",
        ' "some", "folder"} arrives as three arguments.
        For Each Arg As String In If(Args, {})
            Info.ArgumentList.Add(Arg)
        Next
        Using P As Process = Process.Start(Info)
            ' Both output streams are drained asynchronously before input is written, so a child
            ' that fills one pipe cannot block while the test waits on the other.
            Dim Output = P.StandardOutput.ReadToEndAsync()
            Dim Errors = P.StandardError.ReadToEndAsync()
            ' Tests write "|" for a line break, so "echo hi|" becomes one line "echo hi"; closing
            ' the stream then gives the end of input, at which the program stops.
            P.StandardInput.Write(Input.Replace("|", vbLf))
            P.StandardInput.Close()
            Dim Waited As Integer = 0
            ' Polls in half-second steps; with CloseBox, each step focuses any window titled
            ' exactly "Command.Net" and presses Return, dismissing the program's message box so it
            ' can read on.
            Do Until P.WaitForExit(500)
                If CloseBox Then
                    Using X As Process = Process.Start("xdotool", "search --name ^Command\.Net$ windowfocus key Return")
                        X.WaitForExit()
                    End Using
                End If
                Waited += 1
                ' After 121 unfinished polls, about a minute, the whole process tree is killed and
                ' the output read so far becomes the exception message.
                If Waited > 120 Then P.Kill(True) : Throw New TimeoutException(Output.Result)
            Loop
            ' Standard output comes first and errors second, so assertions cannot rely on the
            ' order of text across the two streams.
            Return Output.Result & Errors.Result
        End Using
    End Function

    Private Function InFolder(Name As String) As String
        Return Path.Combine(Folder, Name)
    End Function

    Private Sub Make(ParamArray Names As String())
        For Each Name As String In Names
            ' A trailing "/" makes a folder; anything else becomes a file whose content is its own
            ' name, so "a.txt" is 5 bytes and a moved or renamed file shows where it came from.
            ' Parents must be listed before their contents, as in "docs/", "docs/x".
            If Name.EndsWith("/") Then Directory.CreateDirectory(InFolder(Name)) Else File.WriteAllText(InFolder(Name), Name)
        Next
    End Sub

    <Fact>
    Public Sub StartShowsBannerAndPromptsUntilEndOfInput()
        ' Input "|" is one empty line: the banner, a prompt, the empty command, a second prompt,
        ' then end of input, hence exactly two prompts.
        Dim Lines As String() = Run("|").Split(vbLf)
        Assert.Equal("Command.Net [1.0.0.0]", Lines(0))
        Assert.StartsWith("Copyright", Lines(1))
        Assert.Equal(2, Regex.Matches(String.Join(vbLf, Lines), Regex.Escape(Prompt)).Count)
    End Sub

    <Fact>
    Public Sub StartOptionsChangeFolderHideThePromptAndShowTheAboutBox()
        Make("some folder/")
        ' The two words after /cd are joined with a space into one folder name.
        Assert.Contains(InFolder("some folder") & ">", Run("", Args:={"/cd", "some", "folder"}))
        Dim Quiet As String = Run("echo hi|", Args:={"/q"})
        Assert.Contains("hi", Quiet)
        ' With /q no ">" appears anywhere, showing the prompt is hidden while echo output still
        ' prints.
        Assert.DoesNotContain(">", Quiet)
        ' /? opens the about box, so CloseBox is needed; "after" shows the session continues once
        ' it is closed.
        Assert.Contains("after", Run("echo after|", True, {"/?"}))
    End Sub

    <Fact>
    Public Sub AboutWaitsForItsBoxThenGoesOn()
        Assert.Contains(Prompt & vbLf & Prompt & "after", Run("about|echo after|", True))
    End Sub

    <Fact>
    Public Sub AttribClearsReadOnlyAndRejectsBadTypes()
        Make("ro.txt", "a", "b")
        File.SetAttributes(InFolder("ro.txt"), FileAttributes.ReadOnly)
        ' The part after the dot selects the attribute, and "&" separates several targets in one
        ' argument; the missing "Could not find" shows that both a and b were found.
        Dim Output As String = Run("attrib.normal ro.txt|attrib.hidden a&b|attrib.bogus a|attrib a|")
        Assert.False(File.GetAttributes(InFolder("ro.txt")).HasFlag(FileAttributes.ReadOnly))
        Assert.DoesNotContain("Could not find", Output)
        Assert.Contains("""bogus"" is an invalid attribute type.", Output)
        Assert.Contains(Syntax, Output)
    End Sub

    <Fact>
    Public Sub CalcAnswersInDoublesAndReportsBadInput()
        ' Each calc reads a number, then an operator, then a second number except for sqrt: 7 / 2
        ' gives 3.5, sqrt of 2 gives 1.4142135623731, and 2.5 + 2.5 gives "5" followed by a line
        ' break, so no decimal part is printed. "abc" fails the number parse and "zz" the operator
        ' check.
        Dim Output As String = Run("calc|7|/|2|calc|2|sqrt|calc|2.5|+|2.5|calc|abc|calc|3|zz|")
        Assert.Contains("Answer:" & vbTab & "3.5", Output)
        Assert.Contains("Answer:" & vbTab & "1.4142135623731", Output)
        Assert.Contains("Answer:" & vbTab & "5" & vbLf, Output)
        Assert.Contains("was not in a correct format", Output)
        Assert.Contains("The choosen operator is invalid.", Output)
    End Sub

    <Fact>
    Public Sub CdMovesShowsAndReportsMissingFolders()
        Make("docs/")
        Dim Output As String = Run("cd docs|cd|cd nowhere|")
        ' After cd docs the prompt shows the new folder, and a bare cd prints the current folder
        ' right after it.
        Assert.Contains(InFolder("docs") & ">" & InFolder("docs") & vbLf, Output)
        Assert.Contains("Could Not Find: nowhere", Output)
    End Sub

    <Fact>
    Public Sub ClsReturnsToThePrompt()
        Assert.Contains(Prompt & "after", Run("cls|echo after|"))
    End Sub

    <Fact>
    Public Sub CmdnetStartsASecondInstance()
        Dim Output As String = Run("cmdnet /q|echo back|")
        Assert.Equal(2, Regex.Matches(Output, "Command\.Net \[1\.0\.0\.0\]").Count)
        Assert.Contains(Prompt & "back", Output)
    End Sub

    <Fact>
    Public Sub CopyCopiesFilesAndFoldersIntoTheTarget()
        Make("a.txt", "b.txt", "docs/", "docs/x", "out/")
        ' Sources are joined with "&", absolute or relative, and a comma comes before the target;
        ' folders are copied with their contents. "copy a.txt" and a bare "copy" produce the two
        ' syntax messages, and a.txt staying in place shows copying leaves the source.
        Dim Output As String = Run($"copy a.txt&{InFolder("b.txt")}&docs,out|copy a.txt|copy nothere,out|copy|")
        Assert.Equal("a.txt", File.ReadAllText(InFolder("out/a.txt")))
        Assert.True(File.Exists(InFolder("out/b.txt")))
        Assert.True(File.Exists(InFolder("out/docs/x")))
        Assert.True(File.Exists(InFolder("a.txt")))
        Assert.Equal(2, Regex.Matches(Output, Regex.Escape(Syntax)).Count)
        Assert.Contains("Could Not Find: nothere", Output)
    End Sub

    <Fact>
    Public Sub DirListsFoldersFilesAndCounts()
        Make("a.txt", "docs/", "docs/x")
        Dim Output As String = Run("dir|dir docs|dir nowhere|")
        Assert.Contains("docs\...", Output)
        Assert.Matches("a\.txt +\t +5 Byte\(s\)", Output)
        ' The first counts come from the test folder (a.txt and docs), the second from docs, which
        ' holds only x.
        Assert.Contains("Number of File(s): 1" & vbLf & "Number of Folder(s): 1", Output)
        Assert.Contains("Number of File(s): 1" & vbLf & "Number of Folder(s): 0", Output)
        Assert.Contains("Could not find", Output)
    End Sub

    <Fact>
    Public Sub DelDeletesFilesAndFoldersInBothWays()
        Make("a.txt", "b.txt", "docs/", "docs/x", "d2/")
        ' Both deletion types remove files and folders, and each reports nothere once, hence a
        ' count of two.
        Dim Output As String = Run("del.normal a.txt&docs&nothere|del.recycle b.txt&d2&nothere|del.x a|del a|")
        Assert.Empty(Directory.GetFileSystemEntries(Folder))
        Assert.Equal(2, Regex.Matches(Output, "Could Not Find: nothere").Count)
        Assert.Contains("""x"" is an invalid deletion type.", Output)
        Assert.Contains(Syntax, Output)
    End Sub

    <Fact>
    Public Sub EchoPrintsTextAndTurnsThePromptOff()
        Dim Output As String = Run("echo hi there|echo|echo.off|echo.up|echo.on|echo x|")
        Assert.Contains(Prompt & "hi there", Output)
        Assert.Contains("ECHO is on", Output)
        Assert.Contains(vbLf & "The command for echoing is invalid.", Output)
        ' Five prompts: before "echo hi there", "echo", "echo.off", "echo x" and the end of input;
        ' echo.off hides them for echo.up and echo.on, which is why the invalid-echo message
        ' follows a bare line break.
        Assert.Equal(5, Regex.Matches(Output, Regex.Escape(Prompt)).Count)
    End Sub

    <Fact>
    Public Sub ExitEndsAtOnce()
        ' The output ends at the prompt, so exit stops the program before "echo after" is read.
        Assert.EndsWith(Prompt, Run("exit|echo after|"))
    End Sub

    <Fact>
    Public Sub GenInfoWritesAnHtmlPage()
        Dim Output As String = Run("geninfo me|Ann Lee|30|f|1 May|555 1234|ann@example.org|example.org|geninfo|")
        Dim Page As String = File.ReadAllText(InFolder("me.html"))
        For Each Answer As String In {"Ann Lee", "30", "f", "1 May", "555 1234", "ann@example.org"}
            Assert.Contains(">" & Answer & "<", Page)
        Next
        Assert.Contains("<a href = ""http://example.org"">example.org</a>", Page)
        Assert.Contains(Syntax, Output)
    End Sub

    <Fact>
    Public Sub HelpListsCommandsAndExplainsOne()
        Dim Output As String = Run("help|help copy|help nosuch|")
        Assert.Contains("WRITE    Write texts to a file.", Output)
        Assert.Contains("Usage:   COPY source,destination", Output)
        Assert.Contains("This command is not supported by the help utility.", Output)
    End Sub

    <Fact>
    Public Sub InfoDescribesFilesFoldersDrivesAndTheSystem()
        Make("a.txt", "docs/")
        Dim Output As String = Run("info.file a.txt|info.dir docs|info.drive /|info.os get|info.file nothere|info a|")
        Assert.Contains("Name: a" & vbLf & "Format: .txt" & vbLf & "Size: 5 Byte(s)", Output)
        Assert.Contains("Last Write Time:", Output)
        Assert.Contains("Name: docs" & vbLf & "Creation Time:", Output)
        Assert.Matches("Total Size: [1-9]\d* Byte\(s\)", Output)
        Assert.Matches("Total Physical Memory: [1-9]\d* Byte\(s\)", Output)
        Assert.Contains("Could Not Find: nothere", Output)
        Assert.Contains(Syntax, Output)
    End Sub

    <Fact>
    Public Sub MoveMovesIntoTheTarget()
        Make("a.txt", "docs/", "out/")
        Dim Output As String = Run($"move {InFolder("a.txt")}&docs,out|move a.txt|")
        Assert.True(File.Exists(InFolder("out/a.txt")))
        Assert.True(Directory.Exists(InFolder("out/docs")))
        Assert.False(File.Exists(InFolder("a.txt")))
        Assert.Contains(Syntax, Output)
    End Sub

    <Fact>
    Public Sub MkDirMakesFoldersWithTheirParents()
        Run("mkdir x/y&z|")
        Assert.True(Directory.Exists(InFolder("x/y")))
        Assert.True(Directory.Exists(InFolder("z")))
    End Sub

    <Fact>
    Public Sub PauseWaitsThenGoesOn()
        Assert.Contains("Press any key to continue . . .", Run("pause|echo after|"))
    End Sub

    <Fact>
    Public Sub ProcListsStopsAndStartsProcesses()
        ' A random name lets proc.stop match only this copy of sleep; at 14 characters it fits
        ' Linux's 15-character process-name limit.
        Dim Name As String = "cmdnet" & Guid.NewGuid().ToString("N").Substring(0, 8)
        File.Copy("/bin/sleep", InFolder(Name))
        ' The script marks that it ran by creating "started" in its working directory; SpinUntil
        ' waits because the start does not wait for it.
        File.WriteAllText(InFolder("tool"), "#!/bin/sh" & vbLf & "touch started" & vbLf)
        File.SetUnixFileMode(InFolder("tool"), UnixFileMode.UserRead Or UnixFileMode.UserExecute)
        Using Sleeper As Process = Process.Start(InFolder(Name), "60")
            Dim Output As String = Run($"proc.list all|proc.stop {Name}|proc.list x|proc.x a|proc.start ./tool|")
            Assert.Matches(Name & " +\t" & Sleeper.Id, Output)
            ' sleep 60 would outlive this wait, so exiting within ten seconds shows that proc.stop
            ' ended it.
            Assert.True(Sleeper.WaitForExit(10000))
            Assert.Contains(Syntax, Output)
            Assert.Contains("The option is incorrect.", Output)
        End Using
        Assert.True(Threading.SpinWait.SpinUntil(Function() File.Exists(InFolder("started")), 10000))
    End Sub

    <Fact>
    Public Sub RemDoesNothing()
        Assert.Contains(Prompt & vbLf & Prompt, Run("rem a note|"))
    End Sub

    <Fact>
    Public Sub RenameRenamesOneOrNumbersMany()
        Make("a.txt", "b.txt", "d.txt", "docs/")
        ' Renaming several sources to one name numbers them in order: files get a "(n)" prefix and
        ' folders a "(n)" suffix, so b.txt becomes (0)x.txt, d.txt (1)x.txt and docs x.txt(2).
        Dim Output As String = Run("rename a.txt,c.txt|rename b.txt&d.txt&docs,x.txt|rename nothere,y|rename a|")
        Assert.True(File.Exists(InFolder("c.txt")))
        Assert.Equal("b.txt", File.ReadAllText(InFolder("(0)x.txt")))
        Assert.Equal("d.txt", File.ReadAllText(InFolder("(1)x.txt")))
        Assert.True(Directory.Exists(InFolder("x.txt(2)")))
        Assert.Contains("Could Not Find: nothere", Output)
        Assert.Contains(Syntax, Output)
    End Sub

    <Fact>
    Public Sub ReplaceKeepsTheOldFileBeside()
        Make("new.txt", "app.cfg")
        ' The target's old content moves to app.cfg.OLD, the source's content takes its place, and
        ' the source file is gone.
        Assert.Contains(Syntax, Run("replace new.txt,app.cfg|replace new.txt|"))
        Assert.Equal("new.txt", File.ReadAllText(InFolder("app.cfg")))
        Assert.Equal("app.cfg", File.ReadAllText(InFolder("app.cfg.OLD")))
        Assert.False(File.Exists(InFolder("new.txt")))
    End Sub

    <Fact>
    Public Sub RmDirRemovesFoldersWithTheirContents()
        Make("d1/", "d1/x", "d2/")
        Run("rmdir d1&d2|")
        Assert.Empty(Directory.GetFileSystemEntries(Folder))
    End Sub

    <Fact>
    Public Sub SearchFindsNamesContainingTheText()
        Make("a.txt", "b.txt", "ab/")
        ' The match ignores case: "A" finds the file a.txt and the folder ab but not b.txt.
        Dim Output As String = Run("search A|search|")
        Assert.Contains("a.txt", Output)
        Assert.DoesNotContain("b.txt", Output)
        Assert.Contains("Number of File(s): 1" & vbLf & "Number of Folder(s): 1", Output)
        Assert.Contains("Nothing to search!", Output)
    End Sub

    <Fact>
    Public Sub SetSetsAndListsVariables()
        ' "set junk" has no "=", so it is refused with the syntax message.
        Dim Output As String = Run("set FOO=bar|set|set junk|")
        Assert.Contains(vbLf & "FOO=bar" & vbLf, Output)
        Assert.Contains(Syntax, Output)
    End Sub

    <Fact>
    Public Sub TimeShowsAndSetsTheClock()
        Dim Output As String = Run("time.set|10:00:00 AM|time.show|time.set|not a time|time.show|time|")
        ' Month and day may or may not be zero-padded, so each allows an optional leading 0.
        Dim Today As String = $"0?{Date.Today.Month}/0?{Date.Today.Day}/{Date.Today.Year}"
        ' Both shows read 10:00 with a few seconds allowed to pass; the failed second time.set
        ' leaves the clock as it was.
        Assert.Equal(2, Regex.Matches(Output, Today & " 10:00:0\d").Count)
        Assert.Contains("Conversion from string ""not a time"" to type 'Date' is not valid.", Output)
        ' A bare time prints its own message, spelled differently from Syntax.
        Assert.Contains("The syntax of the commmand is incorrect.", Output)
    End Sub

    <Fact>
    Public Sub TypePrintsEachFile()
        Make("a.txt", "b.txt")
        Dim Output As String = Run("type a.txt&b.txt&nothere|")
        ' Each file's text prints on its own line in the order given, and the missing file is
        ' reported in its place.
        Assert.Contains("a.txt" & vbLf & "b.txt" & vbLf & "Could Not Find: nothere", Output)
    End Sub

    <Fact>
    Public Sub WriteSavesLinesUntilEnd()
        Run("write new.txt|line one|line two|!end|")
        ' Each line is saved with CR LF, and the "!end" line stops input without being saved.
        Assert.Equal("line one" & vbCrLf & "line two" & vbCrLf, File.ReadAllText(InFolder("new.txt")))
    End Sub

    <Fact>
    Public Sub OtherProgramsRunThroughTheShell()
        Dim Output As String = Run("uname -s|nosuchprog|")
        ' Unknown commands go to the system shell; uname -s prints Linux, and a name the shell
        ' cannot run is reported as illegal.
        Assert.Contains(Prompt & "Linux", Output)
        Assert.Contains("Illegal commmand: nosuchprog", Output)
    End Sub
End Class
