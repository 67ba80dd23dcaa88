Imports System.Console
Imports System.IO
Imports Microsoft.VisualBasic.FileIO

''' <summary>
''' Handlers for the console's file, process, information and utility commands live here. Each
''' public Sub receives the argument text and splits it itself: "&amp;" separates several targets
''' and "," separates a source from a destination. Work inside the loops is wrapped in Try blocks
''' that print the exception message, so a failure on one name does not stop the others.
''' </summary>
Module CommandsModule

#Region "File Commands"
    ''' <summary>
    ''' Shared by most commands and never reset between calls, so each command overwrites what the
    ''' previous one left. NetMkDir, NetRmDir and NetReplace declare locals with the same names
    ''' instead.
    ''' </summary>
    Dim CurrentLine, FileContent As String
    ''' <summary>
    ''' Destination holds the comma parts of NetCopy and NetMove input. NamesCollection holds the
    ''' "&amp;" parts in most handlers, and NetRename and NetSet reuse it for comma and "=" parts,
    ''' so its meaning depends on which handler ran last.
    ''' </summary>
    Dim Destination(), NamesCollection() As String

    ''' <summary>
    ''' SetAttr assigns the attribute set as a whole: "hidden" leaves only Hidden, and "normal"
    ''' clears all. Each "&amp;" name is handled separately, so one failure does not stop the rest.
    ''' </summary>
    Public Sub NetAttrib(ByVal AttributeType As String, ByVal NamesList As String)

        ' Input without "&" yields a one-element array, so a single name runs the loop once. An
        ' empty argument yields one empty name, and whatever SetAttr raises for it is printed by
        ' the catch.
        NamesCollection = NamesList.Split("&")

        For Each Name As String In NamesCollection
            Try
                ' The type is lowercased inside the loop, so matching ignores case and an invalid
                ' type prints its message once per name.
                Select Case AttributeType.ToLower
                    Case "normal"
                        SetAttr(Name, FileAttribute.Normal)
                    Case "system"
                        SetAttr(Name, FileAttribute.System)
                    Case "hidden"
                        SetAttr(Name, FileAttribute.Hidden)
                    Case Else
                        WriteLine($"""{AttributeType}"" is an invalid attribute type.")
                End Select
            Catch ex As Exception
                WriteLine(ex.Message)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Parses "sources,destination", where sources is an "&amp;" list of files or folders. Each one
    ''' is placed under the destination folder with its own name. Input without a comma prints the
    ''' syntax message and copies nothing.
    ''' </summary>
    Public Sub NetCopy(ByVal ParameterList As String)
        If ParameterList.Contains(",") = True Then
            ' Only the first two comma parts are used: the "&" list of sources, then the
            ' destination folder. Any further parts are ignored.
            Destination = ParameterList.Split(",")
            NamesCollection = Destination(0).Split("&")

            For Each Name As String In NamesCollection
                Try
                    ' The backslash is added only on the first pass, because EndsWith is then
                    ' true. Each name's last part is appended, so "C:\a.txt&b.txt,D:\out" targets
                    ' D:\out\a.txt and D:\out\b.txt.
                    If Destination(1).EndsWith("\") = False Then Destination(1) += "\"
                    ' Files are tested before folders, and a name that is neither reaches the
                    ' "Could Not Find" message below.
                    If File.Exists(Name) = True Then
                        ' Without an overwrite flag, an existing target raises an error. It is
                        ' printed and the remaining names are still processed.
                        My.Computer.FileSystem.CopyFile(Name, Destination(1) + Path.GetFileName(Name))
                    ElseIf Directory.Exists(Name) Then
                        ' CopyDirectory copies the whole tree into a new folder with the source's
                        ' name. Without an overwrite flag, a file that already exists in the
                        ' target raises an error, and the catch prints it.
                        My.Computer.FileSystem.CopyDirectory(Name, Destination(1) + Path.GetFileName(Name))
                    Else
                        WriteLine($"Could Not Find: {Name}")
                    End If
                Catch ex As Exception
                    WriteLine(ex.Message)
                End Try
            Next
        Else
            WriteLine("The syntax of the command is incorrect.")
        End If
    End Sub

    ''' <summary>
    ''' DeletionType chooses between permanent removal ("normal") and the Recycle Bin ("recycle").
    ''' Each "&amp;" name may be a file or a folder, and a failure on one name is printed without
    ''' stopping the rest.
    ''' </summary>
    Public Sub NetDelete(ByVal DeletionType As String, ByVal NamesList As String)
        NamesCollection = NamesList.Split("&")

        For Each Name As String In NamesCollection
            Try
                Select Case DeletionType.ToLower
                    Case "normal"
                        If File.Exists(Name) = True Then
                            ' With only a path, DeleteFile removes the file permanently rather
                            ' than sending it to the Recycle Bin.
                            My.Computer.FileSystem.DeleteFile(Name)
                        ElseIf Directory.Exists(Name) Then
                            ' Permanent deletion of the folder and everything in it, with no
                            ' Recycle Bin.
                            My.Computer.FileSystem.DeleteDirectory(Name, DeleteDirectoryOption.DeleteAllContents)
                        Else
                            WriteLine($"Could Not Find: {Name}")
                        End If
                    Case "recycle"
                        If File.Exists(Name) = True Then
                            ' This calls the shared Microsoft.VisualBasic.FileIO.FileSystem method
                            ' directly, the same class that My.Computer.FileSystem forwards to.
                            ' With no UICancelOption given, cancelling an error dialog raises an
                            ' exception, which the catch prints.
                            FileIO.FileSystem.DeleteFile(Name, UIOption.OnlyErrorDialogs, RecycleOption.SendToRecycleBin)
                        ElseIf Directory.Exists(Name) Then
                            ' Error dialogs can appear. With DoNothing, a cancelled dialog does
                            ' not raise an error.
                            My.Computer.FileSystem.DeleteDirectory(Name, UIOption.OnlyErrorDialogs, RecycleOption.SendToRecycleBin, UICancelOption.DoNothing)
                        Else
                            WriteLine($"Could Not Find: {Name}")
                        End If
                    Case Else
                        WriteLine($"""{DeletionType}"" is an invalid deletion type.")
                End Select
            Catch ex As Exception
                WriteLine(ex.Message)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Uses the same "sources,destination" parsing as NetCopy. A source that is moved successfully
    ''' no longer exists at its old path, so running the same command twice reports "Could Not Find"
    ''' for it.
    ''' </summary>
    Public Sub NetMove(ByVal ParameterList As String)
        If ParameterList.Contains(",") Then

            Destination = ParameterList.Split(",")
            NamesCollection = Destination(0).Split("&")

            For Each Name As String In NamesCollection
                Try
                    If Destination(1).EndsWith("\") = False Then Destination(1) += "\"
                    If File.Exists(Name) = True Then
                        ' An existing target raises an error here as in NetCopy. The message is
                        ' printed and the loop continues.
                        My.Computer.FileSystem.MoveFile(Name, Destination(1) + Path.GetFileName(Name))
                    ElseIf Directory.Exists(Name) Then
                        ' Moving a folder takes its whole tree. A conflict with content already at
                        ' the target is raised as an error and printed, and the loop goes on to
                        ' the next name.
                        My.Computer.FileSystem.MoveDirectory(Name, Destination(1) + Path.GetFileName(Name))
                    Else
                        WriteLine($"Could Not Find: {Name}")
                    End If
                Catch ex As Exception
                    WriteLine(ex.Message)
                End Try
            Next
        Else
            WriteLine("The syntax of the command is incorrect.")
        End If
    End Sub

    ''' <summary>
    ''' ProcOption selects start, stop or list. Start and stop act once per "&amp;" name, while list
    ''' accepts only the single argument "all".
    ''' </summary>
    Public Sub NetProcess(ByVal ProcOption As String, ByVal NamesList As String)
        NamesCollection = NamesList.Split("&")

        For Each Name As String In NamesCollection
            Try
                Select Case ProcOption.ToLower
                    Case "start"
                        ' The name is passed straight to Process.Start, so a program, document or
                        ' path can be given.
                        Process.Start(Name)
                    Case "stop"
                        ' ProcessName has no ".exe" extension, so "notepad.exe" matches nothing
                        ' while "notepad" matches. Kill ends a matched process at once, without
                        ' letting it close normally.
                        For Each P As Process In Process.GetProcesses()
                            ' Case-sensitive substring match, so "note" kills every process whose
                            ' name contains it. If one Kill throws, the catch ends the scan for
                            ' this name and the next name is tried.
                            If P.ProcessName.Contains(Name) Then P.Kill()
                        Next
                    Case "list"
                        ' The whole argument must be "all" in any case. Since it holds no "&", the
                        ' outer loop runs once and the table prints once.
                        If NamesList.ToLower = "all" Then
                            ' Each column is padded to a fixed width and separated by a tab.
                            ' PadRight never truncates, so a process name longer than 25
                            ' characters pushes the rest of its row out of line.
                            WriteLine("Process Name".PadRight(25) & vbTab & "ID".PadRight(10) & vbTab & "Responding".PadRight(10))
                            For Each P As Process In Process.GetProcesses()
                                ' Reading Responding can throw for a process that exits during the
                                ' scan. The catch then prints the message, and the remaining rows
                                ' are not listed.
                                WriteLine(P.ProcessName.PadRight(25) & vbTab & P.Id.ToString.PadRight(10) & vbTab & P.Responding.ToString.PadRight(10))
                            Next
                        Else
                            WriteLine("The syntax of the command is incorrect.")
                        End If
                    Case Else
                        WriteLine("The option is incorrect.")
                End Select
            Catch ex As Exception
                WriteLine(ex.Message)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Each "&amp;" name is created on its own, so a failure on one is printed and the following
    ''' names are still tried.
    ''' </summary>
    Public Sub NetMkDir(ByVal FolderNames As String)
        Dim NamesCollection() As String = FolderNames.Split("&")
        For Each Name As String In NamesCollection
            Try
                ' MkDir also creates missing intermediate folders, as the help text states.
                MkDir(Name)
            Catch ex As Exception
                WriteLine(ex.Message)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Each "&amp;" folder is removed together with everything inside it, because the
    ''' DeleteDirectory overload that takes a UIOption also deletes folders that are not empty.
    ''' </summary>
    Public Sub NetRmDir(ByVal FolderNames As String)
        Dim NamesCollection() As String = FolderNames.Split("&")
        For Each Name As String In NamesCollection
            Try
                ' Deletes permanently, without the Recycle Bin. Error dialogs can appear even
                ' though this is a console command.
                My.Computer.FileSystem.DeleteDirectory(Name, UIOption.OnlyErrorDialogs, RecycleOption.DeletePermanently)
            Catch ex As Exception
                WriteLine(ex.Message)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Only the first two comma parts are used. A missing source or target makes File.Replace
    ''' throw, and the message is printed.
    ''' </summary>
    Public Sub NetReplace(ByVal ParameterList As String)
        If ParameterList.Contains(",") = True Then
            Dim Destination() As String = ParameterList.Split(",") ' Splits Parameters
            Try
                ' The contents of the first file replace the second. The first file is removed,
                ' and the previous second file is kept beside it with ".OLD" appended. Example:
                ' "new.txt,app.cfg" leaves app.cfg and app.cfg.OLD. Both files must already exist.
                File.Replace(Destination(0), Destination(1), Destination(1) + ".OLD")
            Catch ex As Exception
                WriteLine(ex.Message)
            End Try
        Else
            WriteLine("The syntax of the command is incorrect.")
        End If
    End Sub

    Public Sub NetRename(ByVal ParameterList As String)
        ' This split happens before any check. Text without a comma, such as "a.txt", gives a
        ' single element, so UBound(NamesCollection) is 0 and the syntax message is printed.
        NamesCollection = ParameterList.Split(",")
        Dim FileCollection() As String = NamesCollection(0).Split("&")

        Dim I As Integer
        ' UBound = 1 requires exactly one comma, and UBound(FileCollection) = 0 means a single
        ' source. RenameFile and RenameDirectory take a bare new name, not a path.
        If UBound(NamesCollection) = 1 And UBound(FileCollection) = 0 Then
            Try
                If File.Exists(NamesCollection(0)) = True Then
                    ' The file stays in its folder. If a file with the new name already exists
                    ' there, an error is raised and printed.
                    My.Computer.FileSystem.RenameFile(NamesCollection(0), NamesCollection(1))
                ElseIf Directory.Exists(NamesCollection(0)) Then
                    My.Computer.FileSystem.RenameDirectory(NamesCollection(0), NamesCollection(1))
                Else
                    WriteLine("Could Not Find: " & NamesCollection(0))
                End If
            Catch ex As Exception
                WriteLine(ex.Message)
            End Try

        ElseIf UBound(NamesCollection) = 1 And UBound(FileCollection) > 0 Then

            ' Each renamed item stays in its own folder, so sources taken from different folders
            ' can receive names that differ only in their folder.
            For Each Name As String In FileCollection

                Try
                    If File.Exists(Name) = True Then
                        ' In the multi-name form files become "(n)newname" and directories
                        ' "newname(n)". The counter starts at 0 and rises only after a successful
                        ' rename. Example: "a.txt&b.txt&docs,x.txt" gives (0)x.txt, (1)x.txt and
                        ' x.txt(2).
                        My.Computer.FileSystem.RenameFile(Name, "(" & I & ")" & NamesCollection(1))
                        I += 1
                    ElseIf Directory.Exists(Name) Then
                        My.Computer.FileSystem.RenameDirectory(Name, NamesCollection(1) + "(" & I & ")")
                        I += 1
                    Else
                        WriteLine("Could Not Find: " & Name)
                    End If
                Catch ex As Exception
                    WriteLine(ex.Message)
                End Try
            Next
        Else
            WriteLine("The syntax of the command is incorrect.")
        End If
    End Sub

    ''' <summary>
    ''' Each "&amp;" file is printed in turn. WriteLine adds a line break after each file's text, so
    ''' consecutive files are separated by a line break.
    ''' </summary>
    Public Sub NetType(ByVal FileNames As String)

        NamesCollection = FileNames.Split("&")

        For Each Name As String In NamesCollection
            Try
                If File.Exists(Name) = True Then
                    ' Reads the whole file into memory before printing. A directory name reports
                    ' "Could Not Find".
                    WriteLine(File.ReadAllText(Name))
                Else
                    WriteLine("Could Not Find: " & Name)
                End If
            Catch ex As Exception
                WriteLine(ex.Message)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Reads console lines into the shared FileContent until a line contains "!end", then writes
    ''' everything to Filename in one step. Nothing is written if reading fails. Because the test is
    ''' Contains, "!end" anywhere in a line ends the input. For example, the line "x!endyz" plus its
    ''' newline is 9 characters, and removing the last 6 leaves "x!e".
    ''' </summary>
    Public Sub NetWrite(ByVal Filename As String)
        Try
            ' The reset is needed because FileContent is shared and may still hold the output of
            ' an earlier NetWrite or NetGenInfoHTML call.
            FileContent = ""
            Do
                CurrentLine = ReadLine()
                FileContent += CurrentLine & vbNewLine
            Loop Until CurrentLine.Contains("!end")
            ' Strips the final "!end" (4 characters) and its vbNewLine (2), 6 in all, so a closing
            ' line of exactly "!end" leaves the text ending with the newline of the line before
            ' it. Any text before "!end" on that line is kept.
            FileContent = Left(FileContent, FileContent.Length - 6)
            ' WriteAllText creates the file or overwrites an existing one, and writes UTF-8
            ' without a byte order mark.
            File.WriteAllText(Filename, FileContent)
        Catch ex As Exception
            ' Write is used instead of WriteLine, so whatever the console prints next continues on
            ' the same line as the message.
            Write(ex.Message)
        End Try
    End Sub

#End Region

#Region "Information Commands"
    ''' <summary>
    ''' Type selects file, dir, drive or os reporting for each "&amp;" name. A name is reported only
    ''' when the type matches and, for file, dir and drive, the path exists. Every other combination
    ''' prints "Could Not Find" with that name.
    ''' </summary>
    Public Sub NetInfo(ByVal Type As String, ByVal NamesList As String)
        NamesCollection = NamesList.Split("&")
        For Each Name As String In NamesCollection
            Try
                ' The type is checked once per name, so a bad type prints a message for every name
                ' in the list.
                If Type.ToLower = "file" And File.Exists(Name) = True Then
                    WriteLine($"Name: {Path.GetFileNameWithoutExtension(Name)}")
                    WriteLine($"Format: {Path.GetExtension(Name)}")
                    ' FileInfo.Length gives the file size in bytes. A name that vanished after the
                    ' Exists check makes it throw, and the catch prints the message.
                    WriteLine("Size: " & New FileInfo(Name).Length & " Byte(s)")
                    WriteLine($"Attributes: {File.GetAttributes(Name).ToString()}")
                    WriteLine($"Creation Time: {File.GetCreationTime(Name).ToString}")
                    WriteLine($"Last Access Time: {File.GetLastAccessTime(Name).ToString}")
                    ' Concatenating a Date with & formats it with the current culture, the same
                    ' format ToString gives in the lines above.
                    WriteLine("Last Write Time: " & File.GetLastWriteTime(Name))
                ElseIf Type.ToLower = "dir" And Directory.Exists(Name) = True Then
                    Dim Info As New DirectoryInfo(Name)
                    WriteLine($"Name: {Info.Name}")
                    WriteLine("Creation Time: " & Info.CreationTime)
                    WriteLine("Last Access Time: " & Info.LastAccessTime)
                    WriteLine("Last Write Time: " & Info.LastWriteTime)
                ElseIf Type.ToLower = "drive" And Directory.Exists(Name) = True Then
                    Dim Info As New DriveInfo(Name)
                    WriteLine($"Letter: {Info.Name}")
                    WriteLine($"Label: {Info.VolumeLabel}")
                    WriteLine($"Type: {Info.DriveType.ToString}")
                    WriteLine($"Format: {Info.DriveFormat}")
                    ' AvailableFreeSpace takes the current user's disk quota into account, while
                    ' TotalFreeSpace counts all free space on the volume.
                    WriteLine($"Available Free Space: {Info.AvailableFreeSpace} Byte(s)")
                    WriteLine($"Total Free Space: {Info.TotalFreeSpace} Byte(s)")
                    WriteLine($"Total Size: {Info.TotalSize} Byte(s)")
                ElseIf Type.ToLower = "os" And Name = "get" Then
                    WriteLine($"Operating System: {My.Computer.Info.OSFullName}")
                    WriteLine($"Platform: {My.Computer.Info.OSPlatform}")
                    WriteLine($"Version: {My.Computer.Info.OSVersion}")
                    WriteLine($"Computer Name: {My.Computer.Name}")
                    WriteLine($"User Name: {My.User.Name}")
                    ' All four My.Computer.Info memory values are byte counts, printed as
                    ' unformatted whole numbers.
                    WriteLine($"Available Virtual Memory: {My.Computer.Info.AvailableVirtualMemory} Byte(s)")
                    WriteLine($"Available Physical Memory: {My.Computer.Info.AvailablePhysicalMemory} Byte(s)")
                    WriteLine($"Total Virtual Memory: {My.Computer.Info.TotalVirtualMemory} Byte(s)")
                    WriteLine($"Total Physical Memory: {My.Computer.Info.TotalPhysicalMemory} Byte(s)")
                Else
                    WriteLine($"Could Not Find: {Name}")
                End If
            Catch ex As Exception
                WriteLine(ex.Message)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' "name=value" sets a variable, the exact text "NOTHING" lists every variable, and any other
    ''' text prints the syntax message.
    ''' </summary>
    Public Sub NetSet(ByVal Assignment As String)
        If Assignment.Contains("=") Then
            ' A leading "=", as in "=x", gives an empty name. SetEnvironmentVariable rejects that
            ' with an ArgumentException, and the catch prints it.
            NamesCollection = Assignment.Split("=")
            Try
                ' Text after a second "=" is dropped: "A=b=c" sets A to "b". An empty value such
                ' as "A=" removes the variable. Changes apply to this process and to processes it
                ' starts afterwards.
                Environment.SetEnvironmentVariable(NamesCollection(0), NamesCollection(1))
            Catch ex As Exception
                WriteLine(ex.Message)
            End Try
        ElseIf Assignment = "NOTHING" Then
            Dim I As Integer = 1
            Do Until Environ(I) = ""
                WriteLine(Environ(I))
                I += 1
            Loop
        Else
            WriteLine("The syntax of the command is incorrect.")
        End If
    End Sub

    ''' <summary>
    ''' Prompts for seven fields and HTML-encodes each one. It builds the page in the shared
    ''' FileContent and writes it to FileName with ".html" appended.
    ''' </summary>
    Public Sub NetGenInfoHTML(ByVal FileName As String)
        Try
            Dim Age, Birthday, Email, Fullname, Gender, Phone, Website As String
            Write("Full Name: ")
            ' HtmlEncode turns characters such as "<", ">", "&" and quotes into entities, so typed
            ' text shows as text. For example, "A&B" is stored as "A&amp;B".
            Fullname = Net.WebUtility.HtmlEncode(ReadLine())
            Write("Age: ")
            Age = Net.WebUtility.HtmlEncode(ReadLine())
            Write("Gender: ")
            Gender = Net.WebUtility.HtmlEncode(ReadLine())
            Write("Birthday: ")
            Birthday = Net.WebUtility.HtmlEncode(ReadLine())
            Write("Phone Number: ")
            Phone = Net.WebUtility.HtmlEncode(ReadLine())
            Write("E-Mail Address: ")
            Email = Net.WebUtility.HtmlEncode(ReadLine())
            Write("Website Address: ")
            Website = Net.WebUtility.HtmlEncode(ReadLine())

            ' FileContent is assigned here rather than appended to, which drops anything an
            ' earlier NetWrite left in the shared field.
            FileContent = $"<HTML>{vbNewLine}<TITLE>{Fullname}</TITLE>{vbNewLine}"
            FileContent += $"<BODY BGCOLOR = #323232>{vbNewLine}"
            FileContent += $"<FONT FACE = Consolas SIZE = 4 COLOR = #1399de> Full Name: </FONT>"
            FileContent += $"<FONT FACE = Consolas SIZE = 4 COLOR = #F1F1F1>{Fullname}</FONT><BR/>{vbNewLine}"
            FileContent += $"<FONT FACE = Consolas SIZE = 4 COLOR = #1399de> Age: </FONT>"
            FileContent += $"<FONT FACE = Consolas SIZE = 4 COLOR = #F1F1F1>{Age}</FONT><BR/>{vbNewLine}"
            FileContent += $"<FONT FACE = Consolas SIZE = 4 COLOR = #1399de> Gender: </FONT>"
            FileContent += $"<FONT FACE = Consolas SIZE = 4 COLOR = #F1F1F1>{Gender}</FONT><BR/>{vbNewLine}"
            FileContent += $"<FONT FACE = Consolas SIZE = 4 COLOR = #1399de> Birthday: </FONT>"
            FileContent += $"<FONT FACE = Consolas SIZE = 4 COLOR = #F1F1F1>{Birthday}</FONT><BR/>{vbNewLine}"
            FileContent += $"<FONT FACE = Consolas SIZE = 4 COLOR = #1399de> Phone Number: </FONT>"
            FileContent += $"<FONT FACE = Consolas SIZE = 4 COLOR = #F1F1F1>{Phone}</FONT><BR/>{vbNewLine}"
            FileContent += $"<FONT FACE = Consolas SIZE = 4 COLOR = #1399de> E-Mail Address: </FONT>"
            FileContent += $"<FONT FACE = Consolas SIZE = 4 COLOR = #F1F1F1>{Email}</FONT><BR/>{vbNewLine}"
            FileContent += $"<FONT FACE = Consolas SIZE = 4 COLOR = #1399de> Website Address: </FONT>"
            FileContent += $"<FONT FACE = Consolas SIZE = 4 COLOR = #F1F1F1><a href = ""http://{Website}"">{Website}</a></FONT><BR/>{vbNewLine}"
            FileContent += $"</BODY>{vbNewLine}</HTML>"

            ' ".html" is always appended, so "page" writes page.html and "page.html" writes
            ' page.html.html.
            File.WriteAllText(FileName & ".html", FileContent)
        Catch ex As Exception
            Write(ex.Message)
        End Try

    End Sub

    Public Sub NetTime(ByVal Options As String)
        Select Case Options.ToLower
            Case "show"
                ' Now.ToString uses the current culture's short date and long time format.
                WriteLine(Now.ToString())
            Case "set"
                Dim NewTime As String
                Write("Time (00:00:00 $$): ")
                NewTime = ReadLine()
                Try
                    ' CDate parses with the current culture, and only the time-of-day part is
                    ' applied to the system clock. Without the needed rights the error is printed.
                    ' Options other than show and set do nothing.
                    TimeOfDay = CDate(NewTime)
                Catch ex As Exception
                    WriteLine(ex.Message)
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' Reads a number and an operator. The unary operators use only the first number, and the five
    ''' binary ones prompt for a second. The answer is printed unless the operator was invalid or
    ''' parsing threw.
    ''' </summary>
    Public Sub NetCalc()

#Region "Variables"
        ' Answer starts at 0 but is printed only after one of the valid cases has assigned it.
        Dim Answer As Double = 0 ' Answer
        Dim Cancelled As Boolean = False
        Dim [Operator] As String ' Math Operator
        Dim Number1 As Double, Number2 As Double ' Math Numbers

#End Region

        Try
            WriteLine("Operators:")
            WriteLine(vbTab & "sqrt" & vbTab & "rnd" & vbTab & "sin" & vbTab & "cos" & vbTab & "tan")
            WriteLine(vbTab & "asin" & vbTab & "acos" & vbTab & "atan" & vbTab & "log" & vbTab & "log10")
            WriteLine(vbTab & "pow" & vbTab & "+" & vbTab & "-" & vbTab & "*" & vbTab & "/")
            WriteLine()
            Write("First Number: ")
            ' Parsed with the current culture. Empty or non-numeric input throws, and the catch
            ' below prints the message.
            Number1 = Convert.ToDouble(ReadLine())

            Write("Operator: ")
            [Operator] = ReadLine()

            Select Case [Operator].ToLower
                ' Trigonometric operators take radians, and "log" is the natural logarithm.
                Case "sqrt" : Answer = Math.Sqrt(Number1)
                ' "rnd" rounds the number and does not produce a random value.
                Case "rnd" : Answer = Math.Round(Number1)
                Case "sin" : Answer = Math.Sin(Number1)
                Case "cos" : Answer = Math.Cos(Number1)
                Case "tan" : Answer = Math.Tan(Number1)
                Case "asin" : Answer = Math.Asin(Number1)
                Case "acos" : Answer = Math.Acos(Number1)
                Case "atan" : Answer = Math.Atan(Number1)
                Case "log" : Answer = Math.Log(Number1)
                Case "log10" : Answer = Math.Log10(Number1)
                Case "+"
                    Write("Second Number: ")
                    Number2 = Convert.ToDouble(ReadLine())
                    Answer = Number1 + Number2
                Case "-"
                    Write("Second Number: ")
                    Number2 = Convert.ToDouble(ReadLine())
                    Answer = Number1 - Number2
                Case "*"
                    Write("Second Number: ")
                    Number2 = Convert.ToDouble(ReadLine())
                    Answer = Number1 * Number2
                Case "/"
                    Write("Second Number: ")
                    Number2 = Convert.ToDouble(ReadLine())
                    ' Division of Doubles does not throw on zero. For example, 1 / 0 gives
                    ' positive infinity and 0 / 0 gives NaN, and that result is printed as the
                    ' answer.
                    Answer = Number1 / Number2
                Case "pow"
                    Write("Second Number: ")
                    Number2 = Convert.ToDouble(ReadLine())
                    ' On Doubles, ^ computes a power. For example, 2 pow 10 gives 1024, and 4 pow
                    ' 0.5 gives 2.
                    Answer = Number1 ^ Number2
                Case Else
                    WriteLine()
                    WriteLine("The choosen operator is invalid.")
                    Cancelled = True
            End Select

            ' Cancelled stops the separator and the answer from printing after an invalid
            ' operator, because Answer would still be 0.
            If Cancelled = False Then
                WriteLine("--------------------------------")
                WriteLine("Answer:" & vbTab & Answer)
            End If

        Catch ex As Exception
            WriteLine()
            WriteLine(ex.Message)
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' ReadKey waits for a single key and echoes it to the console. It adds no line break, so the
    ''' next output continues on the same line.
    ''' </summary>
    Public Sub NetPause()
        Write("Press any key to continue . . .")
        ReadKey()
    End Sub

    ''' <summary>
    ''' Clear empties the console buffer and moves the cursor to the top-left corner.
    ''' </summary>
    Public Sub NetCls()
        Clear()
    End Sub

    Public Sub NetHelp(ByVal Command As String)

        ' With strings, "= Nothing" is also true for "", so an empty argument shows the full
        ' command list.
        If Command = Nothing Then

            WriteLine(My.Application.Info.ProductName & " [" & My.Application.Info.Version.ToString & "]")
            WriteLine(My.Application.Info.Copyright)
            WriteLine()
            WriteLine("For more information on a specific command, type HELP command-name")
            WriteLine("ABOUT    Shows informations about Command.Net")
            WriteLine("ATTRIB   Sets file attributes.")
            WriteLine("CALC     Opens Command.Net's built-in Basic Math Calculator.")
            WriteLine("CD       Displays the name of or changes the current directory.")
            WriteLine("CLS      Clears the screen.")
            WriteLine("CMDNET   Starts a new instance of Command.Net")
            WriteLine("COPY     Copies one or more files to another location.")
            WriteLine("DIR      Displays a list of files and subdirectories in a directory.")
            WriteLine("DEL      Delete one or more files.")
            WriteLine("ECHO     Displays messages, or turns command-echoing on or off.")
            WriteLine("EXIT     Quits Command.Net")
            WriteLine("GENINFO  Generates a HTML Person Information File.")
            WriteLine("HELP     Provides help information for Command.Net commands.")
            WriteLine("INFO     Gets all information about a file, folder, drive, or operating system.")
            WriteLine("MOVE     Move files and directories.")
            WriteLine("MKDIR    Creates a directory.")
            WriteLine("PAUSE    Pauses console.")
            WriteLine("PROC     Manages processes in the system.")
            WriteLine("REM      Records comments (remarks)")
            WriteLine("RENAME   Renames a file or files.")
            WriteLine("REPLACE  Replaces file.")
            WriteLine("RMDIR    Removes (deletes) a directory or directories.")
            WriteLine("SEARCH   Search for files and folders in current directory.")
            WriteLine("SET      Displays or set environment variables.")
            WriteLine("TIME     Displays or sets the system time.")
            WriteLine("TYPE     Displays the contents of a text file or files.")
            WriteLine("WRITE    Write texts to a file.")
        Else
            ' Topic names match in any case. Unknown topics fall through to the message at the
            ' end.
            Select Case Command.ToLower

                Case "about" : WriteLine("Shows informations about Command.Net")
                Case "attrib"
                    WriteLine("Sets file attributes.")
                    WriteLine()
                    WriteLine("Usage:   ATTRIB.TYPE drive:\path\filename")
                    WriteLine()
                    WriteLine("NORMAL    Removes all attributes.")
                    WriteLine("HIDDEN    Hidden file attribute.")
                    WriteLine("SYSTEM    System file attribute.")
                    WriteLine()
                    WriteLine("You can use wilcards or file1&file2&file3 format to set a scpecific attribute to files/folders.")
                Case "calc"
                    WriteLine("Opens Command.Net's built-in Basic Math Calculator.")
                    WriteLine()
                    WriteLine("CALC")
                Case "cd"
                    WriteLine("Displays the name of or changes the current directory.")
                    WriteLine()
                    WriteLine("Usage:   CD drive:\")
                    WriteLine("         CD drive:\path\")
                Case "cls"
                    WriteLine("Clears the screen.")
                    WriteLine()
                    WriteLine("Usage:  CLS")
                Case "cmdnet"
                    WriteLine("Starts a new instance of Command.Net")
                    WriteLine()
                    WriteLine("Usage:   CMDNET /OPTION drive:\path")
                    WriteLine()
                    WriteLine("Commands:")
                    WriteLine(vbTab & "?   Shows information about Command.Net")
                    WriteLine(vbTab & "CD  Changes directory")
                    WriteLine(vbTab & "Q   Turns ECHO off.")
                Case "copy"
                    WriteLine("Copies one or more files to another location.")
                    WriteLine()
                    WriteLine("Usage:   COPY source,destination")
                    WriteLine("         COPY drive:\path\filename,drive:\path\")
                    WriteLine()
                    WriteLine("Use wildcards or file1&file2file3 format to copy multiple files to specific directory.")
                Case "dir"
                    WriteLine("Displays a list of files and subdirectories in a directory.")
                    WriteLine()
                    WriteLine("Usage:   DIR drive:\path")
                Case "del"
                    WriteLine("Delete one or more files.")
                    WriteLine()
                    WriteLine("Usage:   DEL.TYPE d:\drive\path")
                    WriteLine()
                    WriteLine("Use wildcards or file1&file2&file3 format to delete multiple files.")
                Case "echo"
                    WriteLine("Displays messages, or turns command-echoing on or off.")
                    WriteLine()
                    WriteLine("Usage:   ECHO.ON|OFF")
                    WriteLine("         ECHO message")
                Case "exit" : WriteLine("Quits Command.Net")
                Case "geninfo"
                    WriteLine("Generates a HTML Person Information File.")
                    WriteLine()
                    WriteLine("Usage:   GENINFO drive:\path\filename")
                Case "help" : WriteLine("Provides help information for Command.Net commands.")
                Case "info"
                    WriteLine("Gets all information about a file, folder, drive, or operating system.")
                    WriteLine()
                    WriteLine("Usage:   INFO.TYPE path|get")
                    WriteLine()
                    WriteLine("Types:")
                    WriteLine(vbTab & "FILE     Gets information from file.")
                    WriteLine(vbTab & "DIR      Gets information from folder.")
                    WriteLine(vbTab & "DRIVE    Gets information from drive.")
                    WriteLine(vbTab & "OS       Gets information from operating system.")
                Case "move"
                    WriteLine("Move files and directories.")
                    WriteLine()
                    WriteLine("Usage:   MOVE source,destination")
                    WriteLine("         MOVE drive:\path\filename,drive:\path")
                    WriteLine()
                    WriteLine("Use wildcards or file1&file2&file3 format to move multiple files.")
                Case "mkdir"
                    WriteLine("Creates a directory.")
                    WriteLine()
                    WriteLine("Usage:   MKDIR drive:\path")
                    WriteLine()
                    WriteLine("MKDIR creates any intermediate directories in the path, if needed.")
                Case "pause" : WriteLine("Pauses console.")
                Case "proc"
                    WriteLine("Manages processes in the system.")
                    WriteLine()
                    WriteLine("Usage:   PROC.OPTION process name")
                    WriteLine("         PROC.START process name")
                    WriteLine("         PROC.STOP process name")
                    WriteLine("         PROC.LIST ALL")
                    WriteLine()
                    WriteLine("Options: ")
                    WriteLine(vbTab & "START    Starts new one or more processes.")
                    WriteLine(vbTab & "STOP     Stops one or more existing processes.")
                    WriteLine(vbTab & "LIST ALL Lists all existing processes in system.")
                    WriteLine()
                    WriteLine("Use wildcards or process1&process2&process3 format to manage multiple processes.")
                Case "rem"
                    WriteLine("Records comments (remarks)")
                Case "rename"
                    WriteLine("Renames a file or files.")
                    WriteLine()
                    WriteLine("Usage:   RENAME drive:\path\filename,drive\path\filename")
                    WriteLine()
                    WriteLine("Use wildcards or file1&file2&file3 format to rename multiple files.")
                Case "replace"
                    WriteLine("Replaces file.")
                    WriteLine()
                    WriteLine("Usage:   REPLACE source,destination")
                    WriteLine("         REPLACE drive:\path\filename,drive:\path\filename")
                Case "rmdir"
                    WriteLine("Removes (deletes) a directory or directories.")
                    WriteLine()
                    WriteLine("Usage:   RMDIR drive:\path")
                    WriteLine()
                    WriteLine("Use wilcards or folder1&folder2&folder3 format to delete multiple folders.")
                ' Single-line cases joined with ":" run their statements in order, exactly like
                ' the multi-line cases above.
                Case "search" : WriteLine("Search for files and folders in current directory.") : WriteLine() : WriteLine("Usage:   SEARCH filename")
                Case "set" : WriteLine("Displays or set environment variables.") : WriteLine() : WriteLine("Usage:   SET variable=value")
                Case "time"
                    WriteLine("Displays or sets the system time.")
                    WriteLine()
                    WriteLine("Usage:   TIME.OPTION")
                    WriteLine()
                    WriteLine("Options: ")
                    WriteLine(vbTab & "SET      Sets a new system time's value.")
                    WriteLine(vbTab & "SHOW     Show the current time.")
                Case "type"
                    WriteLine("Displays the contents of a text file or files.")
                    WriteLine()
                    WriteLine("Usage:   TYPE d:\path\filename")
                    WriteLine()
                    WriteLine("Use wildcards or file1&file2&file3 format to open multiple files.")
                Case "write"
                    WriteLine("Write texts to a file.")
                    WriteLine()
                    WriteLine("Usage:   WRITE drive:\path\filename")
                    WriteLine()
                    WriteLine("To end editing current file enter:   !end")
                Case Else
                    WriteLine("This command is not supported by the help utility.")
            End Select
        End If

    End Sub

End Module
