' Runs the built StartAsAdmin.exe under mono in its folder, beside the stand-ins bundled there.
Public Class LauncherTests
    Implements IDisposable

    ReadOnly Folder As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../src/bin/Debug/net48"))

    Function Start(file As String, arguments As String) As Process
        Return Process.Start(New ProcessStartInfo(file, arguments) With {.WorkingDirectory = Folder, .UseShellExecute = False})
    End Function

    Function Launch(arguments As String) As String()
        Dim log = IO.Path.Combine(Folder, "launched.log")
        IO.File.Delete(log)
        Start("mono", "StartAsAdmin.exe " & arguments).WaitForExit()
        Threading.Thread.Sleep(1000)
        Return IO.File.ReadAllLines(log)
    End Function

    <Fact>
    Sub ClosesRunningFunMouse()
        Dim running = Start(IO.Path.Combine(Folder, "FunMouse.exe"), "")
        Threading.Thread.Sleep(1000)
        Launch("")
        Assert.True(running.HasExited)
    End Sub

    <Fact>
    Sub StartsFunMouseWithArgumentsAndFlag()
        Dim line = Launch("one two").First()
        Assert.StartsWith(IO.Path.Combine(Folder, "FunMouse.exe "), line)
        Assert.EndsWith(" one two -runasadmin", line)
    End Sub

    <Fact>
    Sub StartsHelperAfterFunMouse()
        Assert.StartsWith(IO.Path.Combine(Folder, "funmousehelper.exe"), Launch("").Last())
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        For Each p In Process.GetProcessesByName("FunMouse").Concat(Process.GetProcessesByName("funmousehelper"))
            p.Kill()
        Next
    End Sub
End Class
