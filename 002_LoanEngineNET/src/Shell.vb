Option Strict Off
Option Explicit On

Friend NotInheritable Class Shell
        Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer

    ''' <summary>
    ''' Splits Program into an executable and its parameters, derives a working directory when none
    ''' is given, and starts the program with ShellExecute, returning its result code. A leading
    ''' quote marks the path: "C:\My App\a.exe" -x becomes C:\My App\a.exe -x, split at 16, so the
    ''' file is C:\My App\a.exe and the parameters are -x. Without a leading quote the first space
    ''' does the split. Program is ByRef, so the caller sees the quotes removed.
    ''' </summary>
    Function Run(ByRef Program As String, Optional ByRef ShowCmd As Integer = 4, Optional ByVal WorkDir As String = "") As Integer

        ' Win32 function handles some things nicely, but does not handle quotes.
        '  Determine if there are quotes in the path or parameters and assume that
        '  the first space after the last quote is the delimiter between path and
        '  parameters
        Dim iPosEndProg As Short
        Dim strOrigProgram As String = Program
        If Left(Program, 1) = """" Then
            iPosEndProg = InStr(2, Program, """")
            If iPosEndProg <> 0 Then
                Program = Mid(Program, 2, iPosEndProg - 2) & Mid(Program, iPosEndProg + 1)
                iPosEndProg = iPosEndProg - 1
            End If
        Else
            iPosEndProg = InStr(Program, " ")
        End If
        ' No parameters - entire string is the program name
        If iPosEndProg = 0 Then iPosEndProg = Len(Program) + 1

        ' Set the current path to the program working directory
        ' Note that the application must be started with a full path to work properly
        If WorkDir = "" Then
            Dim i As Short
            ' Scans back from the end of the executable for the last backslash; when there is
            ' none, the loop finishes with i at 0.
            For i = iPosEndProg - 1 To 1 Step -1
                If Mid(Program, i, 1) = "\" Then Exit For ' Extract

            Next i

            ' Extract path from the app
            If i = 0 Then ' No path, get default path

                WorkDir = CurDir()
            ElseIf i = 1 OrElse Mid(Program, i - 1, 1) = ":" Then 'Root path
                WorkDir = Left(Program, i)
            Else
                WorkDir = Left(Program, i - 1)
            End If
        End If

        ' A null operation lets ShellExecute use the file's default verb, leading spaces are
        ' trimmed from the parameters, and results below 32 count as failure.
        Run = ShellExecute(0, vbNullString, Left(Program, iPosEndProg - 1), LTrim(Mid(Program, iPosEndProg)), WorkDir, ShowCmd)

        ' if ShellExecute returns a value < 32, an error occured. Note that most cases
        ' in which an error is returned will be due to a file not found error.  Since
        ' ShellExecute is passed the extracted filename without a path, Windows will
        ' be attempting to find the executable file using the current path (probably
        ' the Windows directory) and the path as defined by the PATH environment
        ' variable (PathListGet function returns the PATH).  Therefore, if the passed
        ' program file cannot be found, this is the last-ditch effort. Since the
        ' Program variable may have been altered with the above processing, the retry is
        ' made only when it was altered, and passes the altered Program.
        If Run < 32 AndAlso Program <> strOrigProgram Then Run = Run(Program, ShowCmd)

    End Function
    ' ----------------------------------------------------------
    ' Parameters: Optional URL string
    ' Returns: None
    ' Purpose:  Invokes internet explorer
    ' ----------------------------------------------------------

    Public Sub InvokeIE(Optional ByVal strURL As String = "")

        Dim strPath As String
        ' The browser is started only when a URL is given, from under the Program Files folder and
        ' with an empty caption.
        strPath = FileIO.SpecialDirectories.ProgramFiles
        If strURL <> "" Then
            InvokeEXE("", strPath & "\Internet Explorer\IEXPLORE.EXE", strURL)
        End If

    End Sub


    ' ----------------------------------------------------------
    ' Parameters: Executable path
    '             Executable command parameters
    ' Returns: None
    ' Purpose: Executes the specified program with the command string
    '          Any command accepted by the Win32 ShellExecute function
    '          can be passed.  This procedure also adds extra logic
    '          to attempt the execution path if the main path cannot
    '          be found (ex. via PATH environment variable)
    '           Parameter:
    '           strCaption - Caption for MsgBox if an error occurs
    '           strProgEXE - Path+Name of the exe to be run
    '           strCommand - Command to be passed to the exe

    ' ----------------------------------------------------------

    Public Sub InvokeEXE(ByVal strCaption As String, ByVal strProgEXE As String, Optional ByVal strCommand As String = "")

        Dim lRes As Integer
        Dim strTitle, strCmd, strProgFile, strMsg As String

        ' Validate the program filename
        strProgFile = Trim(strProgEXE)
        ' From here on, errors do not stop the procedure; they stay in Err and are checked after
        ' the cursor is restored.
        On Error Resume Next
        If strProgFile = "" Then Exit Sub

        ' Check for command
        If strCommand <> "" Then
            strCmd = strCommand
        Else
            strCmd = ""
        End If

        ' Add quotes around any parameters that contain spaces
        If InStr(strCmd, " ") Then strCmd = """" & strCmd & """"

        ' Run the program with error handling
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' Nothing runs when the program file does not exist, and no error is reported for that
        ' case.
        If My.Computer.FileSystem.FileExists(strProgFile) Then
            lRes = Run(Trim("""" & strProgFile & """ " & strCmd))
        End If

        ' The cursor is restored before the error check, so it does not stay a wait cursor after a
        ' failed run.
        System.Windows.Forms.Cursor.Current = Cursors.Default

        If Err.Number Then
            'Display all the error information passed back
            strMsg = "External Program run error" & vbCrLf & vbCrLf & "(" & Trim(Str(Err.Number)) & ":" & ErrorToString() & ")" & vbCrLf & vbCrLf
            strMsg = strMsg & strProgEXE & " " & strCmd
            ' The raised error carries a fixed code offset from vbObjectError, this class and
            ' method as its source, and a message with the caught error number, its text and the
            ' command line that was tried.
            Err.Raise(vbObjectError + 1001, TypeName(Me) & ".InvokeEXE", strMsg)
        End If

    End Sub

End Class
