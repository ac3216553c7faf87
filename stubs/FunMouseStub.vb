' Stand-in for FunMouse.exe and funmousehelper.exe, which are not part of this project: it appends
' the file name it was started as and its arguments to launched.log, then runs until it is killed.
Module FunMouseStub
    Sub Main(args As String())
        IO.File.AppendAllText("launched.log", Process.GetCurrentProcess().MainModule.FileName & " " & String.Join(" ", args) & vbLf)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
