' Runs the built StartAsAdmin.exe under mono in its folder, beside the stand-ins bundled there.
Public Class LauncherTests
    Implements IDisposable

    ReadOnly Folder As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../src/bin/Debug/net48"))

    Function Start(file As String, arguments As String, Optional workingFolder As String = Nothing) As Process
        Return Process.Start(New ProcessStartInfo(file, arguments) With {.WorkingDirectory = If(workingFolder, Folder), .UseShellExecute = False})
    End Function

    Function Launch(arguments As String, Optional workingFolder As String = Nothing) As String()
        Dim log = IO.Path.Combine(If(workingFolder, Folder), "launched.log")
        ' Deleting the log first means only lines from this launch are read back.
        IO.File.Delete(log)
        Start("mono", """" & IO.Path.Combine(Folder, "StartAsAdmin.exe") & """ " & arguments, workingFolder).WaitForExit()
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
        ' Started from another working folder, it still starts FunMouse.exe from its own folder.
        Assert.StartsWith(IO.Path.Combine(Folder, "FunMouse.exe "), Launch("", IO.Path.GetTempPath()).First())
    End Sub

    <Fact>
    Sub StartsHelperAfterFunMouse()
        ' The last logged line belongs to the helper, so its entry was written after FunMouse's.
        Assert.StartsWith(IO.Path.Combine(Folder, "funmousehelper.exe"), Launch("").Last())
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        For Each p In Process.GetProcessesByName("FunMouse").Concat(Process.GetProcessesByName("funmousehelper"))
            p.Kill()
        Next
    End Sub
End Class
