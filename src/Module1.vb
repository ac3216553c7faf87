' Ends any running FunMouse processes, then restarts FunMouse.exe from the program's own folder
' with elevation requested and an added -runasadmin argument, and finally starts
' funmousehelper.exe. IsProcessRunning gates the kill steps, and AppPath builds both executable
' paths.
Imports System.Diagnostics
Module Module1

    ''' <summary>
    ''' Matches by substring of the process name, so an empty name returns True whenever any process
    ''' is listed.
    ''' </summary>
    Function IsProcessRunning(name As String) As Boolean
        Dim p As Process
        For Each p In Process.GetProcesses()
            If p.ProcessName.Contains(name) Then

                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Resolves against this program's own folder, not the working directory.
    ''' </summary>
    Function AppPath() As String
        ' Appends a backslash only when it is missing, so callers can concatenate a file name
        ' directly.
        If Right(My.Application.Info.DirectoryPath, 1) = "\" Then
            Return My.Application.Info.DirectoryPath
        Else
            Return My.Application.Info.DirectoryPath & "\"
        End If
    End Function


    Sub Main()
        Dim args = Environment.GetCommandLineArgs
        Do While IsProcessRunning("FunMouse.exe")
            System.Threading.Thread.Sleep(10)
            Try
                If IsProcessRunning("") Then
                    For Each p In Process.GetProcessesByName("FunMouse")
                        p.Kill()
                    Next
                End If
            Catch ex As Exception

            End Try

        Loop

        Try
            If IsProcessRunning("") Then
                For Each p In Process.GetProcessesByName("FunMouse")
                    p.Kill()

                Next
                System.Threading.Thread.Sleep(10)
            End If
        Catch ex As Exception

        End Try


        ' Grows the array by two slots; with 3 arguments the upper bound becomes 4, and index 4
        ' receives the flag.
        ReDim Preserve args(args.Length + 1)
        args(args.Length - 1) = "-runasadmin"
        ' Arguments containing spaces are wrapped in quotes before Join separates them with
        ' spaces.
        Dim startInfo As New ProcessStartInfo(AppPath() & "FunMouse.exe", Join(args.Select(Function(a) If(InStr(a, " ") > 0, """" & a & """", a)).ToArray()))
        startInfo.Verb = "runas"
        Dim classProcess As New Process()
        With classProcess
            .EnableRaisingEvents = True
            .StartInfo = startInfo

            ' Start the child process.
            Try
                .Start()
            Catch ex As ComponentModel.Win32Exception When ex.NativeErrorCode = 1223 ' The prompt was declined.
                End
            End Try

            ' Gives the elevated child 1.5 seconds before the helper is launched minimized.
            System.Threading.Thread.Sleep(1500)
            Shell(AppPath() & "funmousehelper.exe", AppWinStyle.MinimizedFocus)
        End With


        End
    End Sub

End Module
