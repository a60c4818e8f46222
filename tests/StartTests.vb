Imports System.IO

Public Class StartTests

    ''' <summary>
    ''' Sub Main starts the library and runs again inside the hidden start-up form's loop; the
    ''' form it shows loads, activates and unloads, and the program ends when no form is left.
    ''' </summary>
    <Fact>
    Public Sub SubMainRunsInsideTheStartupLoopAndEndsWithTheLastForm()
        Assert.Equal({"Main", "Main", "Load", "Activate", "QueryUnload 1", "Unload", "End"}, RunStartProgram(""))
    End Sub

    ''' <summary>
    ''' Without the start-up form, Show runs the message loop until the form unloads.
    ''' </summary>
    <Fact>
    Public Sub ShowRunsTheLoopWhenNoneRuns()
        Assert.Equal({"Main", "Load", "Activate", "QueryUnload 1", "Unload", "End"}, RunStartProgram("show"))
    End Sub

    ''' <summary>
    ''' After a modal form, a modeless Show returns at once, and the program still ends with the
    ''' last form.
    ''' </summary>
    <Fact>
    Public Sub ShowAfterADialogRunsInTheSameLoop()
        Assert.Equal({"Main", "Main", "Load", "Activate", "QueryUnload 1", "Unload", "Load", "Shown", "Activate", "QueryUnload 1", "Unload", "End"}, RunStartProgram("dialog"))
    End Sub

    Private Shared Function RunStartProgram(ByVal argument As String) As String()
        Dim exe As String = Path.Combine(Path.GetDirectoryName(GetType(StartTests).Assembly.Location), "StartProgram.exe")
        Dim info As New ProcessStartInfo("mono", ControlChars.Quote & exe & ControlChars.Quote & " " & argument) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using proc As Process = Process.Start(info)
            Dim output As String = proc.StandardOutput.ReadToEnd()
            Assert.True(proc.WaitForExit(60000))
            Return output.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) l.Trim()).ToArray()
        End Using
    End Function

End Class
