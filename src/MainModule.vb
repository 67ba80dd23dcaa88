' Runs an interactive command shell. NetLoad first prints the banner and applies any startup
' switches. Main then loops: it reads a console line, splits it into a command word (with optional
' dot-suffixed options) and a rest-of-line argument, and dispatches to the Net routines. The
' module fields hold the parsed pieces of the current line, so helpers such as NetChangeDirectory
' read them directly, and Main clears them after each command. Any unrecognised command word is
' handed to Shell as an external program, and an exception escaping the loop prints its message
' and ends Main.
Imports System.IO

Module MainModule

#Region "Variables"
    ''' <summary>
    ''' Base console title; SyntaxIncorrect appends the running command line to it and restores it
    ''' afterwards.
    ''' </summary>
    Dim Title As String = "Command.Net"
    ''' <summary>
    ''' Element 0 is the program's own path, so NetLoad starts reading switches at index 1.
    ''' </summary>
    Dim Arguments() As String = Environment.GetCommandLineArgs
    ''' <summary>
    ''' When False, Main skips printing the path prompt; it is set by echo.on, echo.off and the /q
    ''' startup switch.
    ''' </summary>
    Dim Echo As Boolean = True
    ''' <summary>
    ''' CurrentLine is the raw input line; CurrentLineWithoutCommand is everything after the first
    ''' space, rebuilt by Main each pass and read directly by NetChangeDirectory.
    ''' </summary>
    Dim CurrentLine, CurrentLineWithoutCommand As String
    ''' <summary>
    ''' LineCollection is the input split on single spaces; SyntaxCollection is its first word split
    ''' on dots, so element 0 is the command name and element 1 an option.
    ''' </summary>
    Dim LineCollection(), SyntaxCollection() As String
    ''' <summary>
    ''' Shared counters that both NetDirectory and NetSearch reset before listing and print
    ''' afterwards.
    ''' </summary>
    Dim FilesCount, FoldersCount As Integer
#End Region

#Region "Main Module"
    Sub Main()
        Try
            ' Must run before the loop because it sets the title and may change directory or turn
            ' echo off from the startup switches.
            NetLoad()

            Do
                ' The prompt shows the full current directory followed by >, for example
                ' C:\Users>.
                If Echo Then Console.Write(Path.GetFullPath(CurDir()) & ">")
                CurrentLine = Console.ReadLine

                ' Splitting on a single space makes repeated spaces yield empty entries; the
                ' rebuild loop below puts them back, so the argument keeps its original spacing.
                LineCollection = CurrentLine.Split(" ")
                ' Example: attrib.h C:\a b.txt gives SyntaxCollection attrib and h, and
                ' LineCollection attrib.h, C:\a and b.txt.
                SyntaxCollection = LineCollection(0).Split(".")

                ' Rejoins words 1 to last with single spaces and no trailing space, so the example
                ' above yields C:\a b.txt. With only one word the loop does not run and the field
                ' stays Nothing.
                For i As Integer = 1 To UBound(LineCollection)
                    If i = UBound(LineCollection) Then
                        CurrentLineWithoutCommand &= LineCollection(i)
                    Else
                        CurrentLineWithoutCommand &= LineCollection(i) & " "
                    End If
                Next

                ' Only the text before the first dot is matched, ignoring case. An empty line, or
                ' one starting with a space, hits the empty case and does nothing.
                Select Case SyntaxCollection(0).ToLower
                    Case ""
                    Case "about"
                        MsgBox("Project Name: " & My.Application.Info.ProductName & vbNewLine & "Version: " & My.Application.Info.Version.ToString & vbNewLine & "Author: " & My.Application.Info.CompanyName, MsgBoxStyle.Information, "Command.Net")
                        Console.WriteLine()
                    Case "attrib"
                        ' Requires exactly one dot option plus an argument. In VB, comparing a
                        ' string with Nothing treats Nothing as empty, so an empty argument also
                        ' fails this test.
                        If UBound(SyntaxCollection) = 1 And CurrentLineWithoutCommand <> Nothing Then
                            NetAttrib(SyntaxCollection(1), CurrentLineWithoutCommand)
                        Else
                            Console.WriteLine("The syntax of the command is incorrect.")
                        End If
                        Console.WriteLine()
                    Case "calc"
                        NetCalc()
                        Console.WriteLine()
                    Case "cd"
                        NetChangeDirectory()
                        Console.WriteLine()
                    Case "cls"
                        NetCls()
                        Console.WriteLine()
                    Case "copy"
                        If CurrentLineWithoutCommand <> Nothing Then
                            NetCopy(CurrentLineWithoutCommand)
                        Else
                            Console.WriteLine("The syntax of the command is incorrect.")
                        End If
                        Console.WriteLine()
                    Case "dir"
                        ' With no argument the current directory is listed; otherwise the whole
                        ' rest of the line is taken as the path.
                        If UBound(LineCollection) = 0 Then
                            NetDirectory(CurDir())
                        Else
                            NetDirectory(CurrentLineWithoutCommand)
                        End If
                        Console.WriteLine()
                    Case "del"
                        If UBound(SyntaxCollection) = 1 And CurrentLineWithoutCommand <> Nothing Then
                            NetDelete(SyntaxCollection(1), CurrentLineWithoutCommand)
                        Else
                            Console.WriteLine("The syntax of the command is incorrect.")
                        End If
                        Console.WriteLine()
                    Case "echo"
                        ' echo.on and echo.off set the prompt flag, bare echo reports the current
                        ' state, and echo followed by text prints that text.
                        If UBound(SyntaxCollection) = 1 Then
                            Select Case SyntaxCollection(1).ToLower
                                Case "on"
                                    Echo = True
                                Case "off"
                                    Echo = False
                                Case Else
                                    Console.WriteLine("The command for echoing is invalid.")
                            End Select
                        Else
                            If CurrentLineWithoutCommand = Nothing Then
                                Dim sEcho As String = "on"
                                Select Case Echo
                                    Case False
                                        sEcho = "off"
                                    Case True
                                        sEcho = "on"
                                End Select
                                Console.WriteLine("ECHO is " & sEcho)
                            Else
                                Console.WriteLine(CurrentLineWithoutCommand)
                            End If
                        End If
                        Console.WriteLine()
                    ' End terminates the process at once without passing through the Catch below.
                    Case "exit"
                        End
                    Case "geninfo"
                        If CurrentLineWithoutCommand <> Nothing Then
                            NetGenInfoHTML(CurrentLineWithoutCommand)
                        Else
                            Console.WriteLine("The syntax of the command is incorrect.")
                        End If
                        Console.WriteLine()
                    Case "help"
                        NetHelp(CurrentLineWithoutCommand)
                        Console.WriteLine()
                    Case "info"
                        If UBound(SyntaxCollection) = 1 And CurrentLineWithoutCommand <> Nothing Then
                            NetInfo(SyntaxCollection(1), CurrentLineWithoutCommand)
                        Else
                            Console.WriteLine("The syntax of the command is incorrect.")
                        End If
                        Console.WriteLine()
                    Case "move"
                        If CurrentLineWithoutCommand <> Nothing Then
                            NetMove(CurrentLineWithoutCommand)
                        Else
                            Console.WriteLine("The syntax of the command is incorrect.")
                        End If
                        Console.WriteLine()
                    Case "mkdir"
                        If CurrentLineWithoutCommand <> Nothing Then
                            NetMkDir(CurrentLineWithoutCommand)
                        Else
                            Console.WriteLine("The syntax of the command is incorrect.")
                        End If
                        Console.WriteLine()
                    Case "pause"
                        NetPause()
                        Console.WriteLine()
                        Console.WriteLine()
                    Case "proc"
                        ' Unlike attrib, del and info, this accepts one or more dot options but
                        ' passes only the first one.
                        If UBound(SyntaxCollection) > 0 And CurrentLineWithoutCommand <> Nothing Then
                            NetProcess(SyntaxCollection(1), CurrentLineWithoutCommand)
                        Else
                            Console.WriteLine("The syntax of the command is incorrect.")
                        End If
                        Console.WriteLine()
                    Case "rem"
                        Console.WriteLine()
                    Case "rename"
                        If CurrentLineWithoutCommand <> Nothing Then
                            NetRename(CurrentLineWithoutCommand)
                        Else
                            Console.WriteLine("The syntax of the command is incorrect.")
                        End If
                        Console.WriteLine()
                    Case "replace"
                        If CurrentLineWithoutCommand <> Nothing Then
                            NetReplace(CurrentLineWithoutCommand)
                        Else
                            Console.WriteLine("The syntax of the command is incorrect.")
                        End If
                        Console.WriteLine()
                    Case "rmdir"
                        If CurrentLineWithoutCommand <> Nothing Then
                            NetRmDir(CurrentLineWithoutCommand)
                        Else
                            Console.WriteLine("The syntax of the command is incorrect.")
                        End If
                        Console.WriteLine()
                    Case "search"
                        If CurrentLineWithoutCommand <> Nothing Then
                            NetSearch(CurrentLineWithoutCommand)
                        Else
                            Console.WriteLine("Nothing to search!")
                        End If
                        Console.WriteLine()
                    Case "set"
                        If CurrentLineWithoutCommand <> Nothing Then
                            NetSet(CurrentLineWithoutCommand)
                        Else
                            ' With no argument, NetSet receives the literal text NOTHING rather
                            ' than an empty string.
                            NetSet("NOTHING")
                        End If
                        Console.WriteLine()
                    Case "time"
                        ' time needs a dot option and ignores any text after the command word.
                        If UBound(SyntaxCollection) > 0 Then
                            NetTime(SyntaxCollection(1))
                        Else
                            Console.WriteLine("The syntax of the commmand is incorrect.")
                        End If
                        Console.WriteLine()
                    Case "type"
                        If CurrentLineWithoutCommand <> Nothing Then
                            NetType(CurrentLineWithoutCommand)
                        Else
                            Console.WriteLine("The syntax of the command is incorrect.")
                        End If
                        Console.WriteLine()
                    Case "write"
                        If CurrentLineWithoutCommand <> Nothing Then
                            NetWrite(CurrentLineWithoutCommand)
                        Else
                            Console.WriteLine("The syntax of the command is incorrect.")
                        End If
                        Console.WriteLine()
                    Case Else
                        ' Any unrecognised command word falls through to running the whole line as
                        ' an external program.
                        SyntaxIncorrect()
                        Console.WriteLine()
                End Select

                'Clear all variables' value
                LineCollection = Nothing
                SyntaxCollection = Nothing
                ' Must be cleared on every pass because the rebuild loop appends with &=;
                ' otherwise the next command's argument would begin with the previous one.
                CurrentLineWithoutCommand = Nothing
            Loop
        Catch ex As Exception
            ' Reaching here leaves the loop, so Main returns and the shell exits after printing
            ' the message.
            Console.WriteLine(ex.Message)
            Console.WriteLine()
        End Try
    End Sub

#Region "Syntaxes"
    ''' <summary>
    ''' Runs the unparsed CurrentLine through Shell in a focused normal window and waits for it to
    ''' finish, so the prompt returns only after that program exits. If Shell throws, for example
    ''' when no program of that name is found, the line is reported as illegal. The title is
    ''' restored on both paths.
    ''' </summary>
    Private Sub SyntaxIncorrect()
        Try
            Console.Title = Title & " - " & CurrentLine
            Shell(CurrentLine, AppWinStyle.NormalFocus, True)
            Console.Title = Title
        Catch ex As Exception
            Console.WriteLine("Illegal commmand: " & CurrentLine)
            Console.Title = Title
        End Try
    End Sub

#Region "Reusable Commands"
    ''' <summary>
    ''' Existing directories become current, no argument prints the current directory, and anything
    ''' else is reported as not found. The existence check comes first, so ChDir is reached only for
    ''' a real path.
    ''' </summary>
    Private Sub NetChangeDirectory()
        Try
            If Directory.Exists(CurrentLineWithoutCommand) Then
                ChDir(CurrentLineWithoutCommand)
            ElseIf CurrentLineWithoutCommand = Nothing Then
                Console.WriteLine(CurDir())
            Else
                Console.WriteLine("Could Not Find: " & CurrentLineWithoutCommand)
            End If
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Lists subfolders first, each with a trailing \..., then files with names padded to 50
    ''' columns and sizes right-aligned in 10, followed by the totals.
    ''' </summary>
    Private Sub NetDirectory(ByVal Path As String)
        Try
            ' Assigning Nothing to an Integer sets it to 0.
            FilesCount = Nothing
            FoldersCount = Nothing
            For Each Folder As String In Directory.GetDirectories(Path)
                ' Keeps the text after the last backslash: for C:\x\docs, a length of 9 minus (4 +
                ' 1) leaves the 4 characters docs.
                Console.WriteLine(Right(Folder, Folder.Length - (Folder.LastIndexOf("\") + 1)) & "\...")
                FoldersCount += 1
            Next
            For Each File As String In Directory.GetFiles(Path)
                ' The size is the length of the file's whole contents read into memory, so every
                ' listed file is read in full.
                Console.WriteLine(IO.Path.GetFileName(File).PadRight(50) & vbTab & IO.File.ReadAllBytes(File).Length.ToString.PadLeft(10) & " Byte(s)")
                FilesCount += 1
            Next
            Console.WriteLine()
            Console.WriteLine("Number of File(s): " & FilesCount)
            Console.WriteLine("Number of Folder(s): " & FoldersCount)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same listing format as NetDirectory, but only for entries directly in the current
    ''' directory whose names contain the search text, ignoring case. Subfolders are not searched.
    ''' For example, rep matches Report.txt.
    ''' </summary>
    Private Sub NetSearch(ByVal What As String)
        Try
            FilesCount = Nothing
            FoldersCount = Nothing
            For Each Folder As String In Directory.GetDirectories(CurDir())
                If Path.GetFileName(Folder).ToLower.Contains(What.ToLower) Then
                    Console.WriteLine(Right(Folder, Folder.Length - (Folder.LastIndexOf("\") + 1)) & "\...")
                    FoldersCount += 1
                End If
            Next
            For Each File As String In Directory.GetFiles(CurDir())
                If Path.GetFileName(File).ToLower.Contains(What.ToLower) Then
                    Console.WriteLine(Path.GetFileName(File).PadRight(50) & vbTab & IO.File.ReadAllBytes(File).Length.ToString.PadLeft(10) & " Byte(s)")
                    FilesCount += 1
                End If
            Next
            Console.WriteLine()
            Console.WriteLine("Number of File(s): " & FilesCount)
            Console.WriteLine("Number of Folder(s): " & FoldersCount)
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Prints the banner from assembly info, then acts only on the first switch: /? shows the about
    ''' box, /cd changes to a path, and /q hides the prompt.
    ''' </summary>
    Sub NetLoad()
        'Start running
        Console.Title = Title
        Console.WriteLine(My.Application.Info.ProductName & " [" & My.Application.Info.Version.ToString & "]")
        Console.WriteLine(My.Application.Info.Copyright)
        Console.WriteLine()

        'Arguments
        If UBound(Arguments) >= 1 Then
            Select Case Arguments(1).ToLower
                Case "/?"
                    MsgBox("Project Name: " & My.Application.Info.ProductName & vbNewLine & "Version: " & My.Application.Info.Version.ToString & vbNewLine & "Author: " & My.Application.Info.CompanyName, MsgBoxStyle.Information, "Command.Net")
                Case "/cd"
                    ' Arguments after /cd are rejoined with spaces in CurrentLine, so an unquoted
                    ' path split by the command line is restored; for example, /cd C:\My Files
                    ' gives C:\My Files.
                    If UBound(Arguments) > 1 Then
                        For i As Integer = 2 To UBound(Arguments)
                            If UBound(Arguments) = i Then
                                CurrentLine &= Arguments(i)
                            Else
                                CurrentLine &= Arguments(i) & " "
                            End If
                        Next
                        Try
                            ChDir(CurrentLine)
                            ' Clears the borrowed field once the directory change succeeds.
                            CurrentLine = Nothing
                        Catch ex As Exception
                            Console.WriteLine(ex.Message)
                        End Try
                    End If
                Case "/q"
                    Echo = False
            End Select
        End If
    End Sub
#End Region

End Module
