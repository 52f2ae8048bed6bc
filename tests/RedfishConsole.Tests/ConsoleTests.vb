Imports System.Diagnostics
Imports System.IO
Imports Xunit

Public Class ConsoleTests

    ''' <summary>
    ''' Runs the built console as its users do: a process with arguments, the menu answer on
    ''' standard input, and what it prints returned.
    ''' </summary>
    Public Shared Function RunConsole(input As String, ParamArray args As String()) As String
        Dim info As New ProcessStartInfo("dotnet") With {
            .RedirectStandardInput = True,
            .RedirectStandardOutput = True,
            .UseShellExecute = False
        }
        info.ArgumentList.Add(Path.Combine(AppContext.BaseDirectory, "RedfishConsole.dll"))
        For Each arg As String In args
            info.ArgumentList.Add(arg)
        Next
        Using p As Process = Process.Start(info)
            p.StandardInput.WriteLine(input)
            p.StandardInput.Close()
            Dim output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output
        End Using
    End Function

    <Fact>
    Public Sub NoArgumentsPrintsUsage()
        Dim output As String = RunConsole("")
        Assert.Contains("<IPaddress> <username> <password> <protocol>", output)
        Assert.DoesNotContain("Hostname:", output)
    End Sub

    <Fact>
    Public Sub ProtocolIsMatchedCaseSensitively()
        Dim output As String = RunConsole("", "127.0.0.1:1", "admin", "secret", "HTTPS")
        Assert.Contains("Unknown protocol: HTTPS", output)
        Assert.DoesNotContain("Error URL", output)
    End Sub

End Class
