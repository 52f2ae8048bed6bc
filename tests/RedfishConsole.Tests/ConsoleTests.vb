''' <summary>
''' Runs the console as a child dotnet process, with its arguments and one line of standard input,
''' and checks what it prints: missing arguments, a case-sensitive protocol check, and a host with
''' nothing listening. RunConsole is shared, so the device tests drive the console the same way.
''' </summary>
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
            ' Closing standard input after the single answer means any further read by the console
            ' meets end of input instead of waiting.
            p.StandardInput.Close()
            ' Output is read to the end before WaitForExit, so a full output pipe cannot block the
            ' child while the test waits for it.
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

    <Fact>
    Public Sub HostThatDoesNotAnswerEnds()
        ' Port 0 lets the system pick a free port; stopping the listener leaves nothing listening
        ' there, so the console's request to it is refused.
        Dim closed As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        closed.Start()
        Dim port As Integer = CType(closed.LocalEndpoint, Net.IPEndPoint).Port
        closed.Stop()
        Dim output As String = RunConsole("discover", "127.0.0.1:" & port, "admin", "secret", "http")
        Assert.Contains(" Error URL: http://127.0.0.1:" & port & "/redfish/v1", output)
        Assert.DoesNotContain("Redfish Device found", output)
        Assert.DoesNotContain("Choose option", output)
    End Sub

End Class
