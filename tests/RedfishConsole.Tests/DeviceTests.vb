''' <summary>
''' The console's jobs against the Redfish device stand-in, started here on free loopback ports.
''' </summary>
Public Class DeviceTests
    Private Shared ReadOnly HttpHost As String = StartDevice("http")
    Private Shared ReadOnly HttpsHost As String = StartDevice("https")

    Private Shared Function StartDevice(protocol As String) As String
        Return "127.0.0.1:" & New Uri(RedfishDevice.Start(0, protocol, "admin", "secret").Urls.First()).Port
    End Function

    <Fact>
    Public Sub ConnectShowsRootThenIgnoresUnknownOption()
        ' The menu answer "list" is one the console does not act on, so only the root service
        ' output is expected.
        Dim output As String = ConsoleTests.RunConsole("list", HttpHost, "admin", "secret", "http")
        Assert.Contains("Redfish Device found", output)
        Assert.Contains("Name Root Service", output)
        Assert.Contains("Vendor Contoso", output)
        Assert.Contains("Product Redfish device stand-in", output)
        Assert.DoesNotContain("Calling getRedfishData", output)
        Assert.DoesNotContain("Found", output)
        Assert.DoesNotContain("Dumping", output)
    End Sub

    <Fact>
    Public Sub DiscoverListsThermalOfRackMountAndSystemStorage()
        Dim output As String = ConsoleTests.RunConsole("discover", HttpHost, "admin", "secret", "http")
        Assert.Contains("Found 2 Chassis", output)
        Assert.Contains("Chassis Type RackMount", output)
        Assert.Contains(" Fan : Fan1 Value: 4200 State: Enabled Health:  OK", output)
        Assert.Contains(" Temp: CPU1 Temp Value: 41 State: Enabled Health: OK", output)
        Assert.Contains(" Redundancy: Fan Redundancy Mode N+m", output)
        ' Only the RackMount chassis has its Thermal read.
        Assert.Single(output.Split(Environment.NewLine), Function(l) l = "Discover Thermal")
        Assert.Contains(" Hostname: web01", output)
        Assert.Contains("Drive: /redfish/v1/Systems/1/Storage/1/Drives/Disk0", output)
        Assert.Contains("Volumes Ref: /redfish/v1/Systems/1/Storage/1/Volumes", output)
    End Sub

    <Fact>
    Public Sub DumpWritesFilesNamedWithHostLessPort()
        ' Files left by an earlier run are deleted first, so the checks below see only what this
        ' dump writes.
        For Each old As String In Directory.GetFiles(AppContext.BaseDirectory, "127.0.0.1_*.json")
            File.Delete(old)
        Next
        ConsoleTests.RunConsole("dump", HttpHost, "admin", "secret", "http")
        Dim files As String() = Directory.GetFiles(AppContext.BaseDirectory, "127.0.0.1_*.json")
        Dim names As String() = files.Select(Function(f) Path.GetFileName(f)).ToArray()
        For Each kind As String In {"rootservice", "systems", "systems_processors", "systems_memory", "systems_ethernetinterfaces",
                                    "systems_graphicscontrollers", "systems_simplestorage", "chassis", "chassis_power", "chassis_thermal", "managers"}
            Assert.True(names.Any(Function(n) Text.RegularExpressions.Regex.IsMatch(n, "^127\.0\.0\.1_" & kind & "_(\d+_)?\d+\.json$")), kind)
        Next
        ' The stand-in holds two systems, two chassis and two managers: each keeps its own file.
        For Each kind As String In {"systems", "chassis", "managers"}
            ' Here the number group is required, so only per-member files are counted, and every
            ' name starts with the bare address and no port.
            Assert.Equal(2, names.Count(Function(n) Text.RegularExpressions.Regex.IsMatch(n, "^127\.0\.0\.1_" & kind & "_\d+_\d+\.json$")))
        Next
        ' The second system's Processors link answers 404, which writes no file.
        Assert.All(files, Sub(f) Assert.NotEqual(0, New FileInfo(f).Length))
        ' Indexing the first match relies on the loop above having already asserted that a
        ' chassis_thermal file exists.
        Assert.Contains("""Fan1""", File.ReadAllText(Directory.GetFiles(AppContext.BaseDirectory, "127.0.0.1_chassis_thermal_*.json")(0)))
    End Sub

    <Fact>
    Public Sub HttpsAcceptsSelfSignedCertificate()
        ' The https device serves a freshly self-signed certificate, so this passes only if the
        ' console accepts a certificate that no trusted root issued.
        Dim output As String = ConsoleTests.RunConsole("discover", HttpsHost, "admin", "secret", "https")
        Assert.Contains("Redfish Device found", output)
        Assert.Contains("Found 2 Chassis", output)
    End Sub

    <Fact>
    Public Sub WrongPasswordShowsUnauthorized()
        Dim output As String = ConsoleTests.RunConsole("discover", HttpHost, "admin", "wrong", "http")
        ' The connection still succeeds because the device answers /redfish/v1 without checking
        ' credentials, while the Chassis request gets 401.
        Assert.Contains("Redfish Device found", output)
        Assert.Contains(" Response Code Unauthorized", output)
        Assert.Contains(" Error URL: http://" & HttpHost & "/redfish/v1/Chassis", output)
        Assert.Contains("Found 0 Chassis", output)
    End Sub

    <Fact>
    Public Sub DebugInAnyCasePrintsEachRequest()
        ' With the extra Debug argument, the console prints each request URL and the response
        ' headers; "Server : Kestrel" comes from the device's web host.
        Dim output As String = ConsoleTests.RunConsole("discover", HttpHost, "admin", "secret", "http", "Debug")
        Assert.Contains("Calling getRedfishData: http://" & HttpHost & "/redfish/v1/Chassis/1U/Thermal", output)
        Assert.Contains("Header: Server : Kestrel", output)
        Assert.Contains("""Fan Redundancy""", output)
    End Sub

    <Fact>
    Public Sub DiscoverSensorsReturnsNameMembersAndCount()
        ' This calls the API class in process rather than through the console, and asserts a
        ' non-null root service before sensors are read.
        Dim api As New RedFishApiStandard.RedfishApiClass(HttpHost, "admin", "secret", False, RedFishApiStandard.RedfishApiClass.HTTPProtocol.http)
        Assert.NotNull(api.redfishDiscoverRootService())
        Dim sensors As RedFishApiStandard.Sensors = api.DiscoverSensors("/redfish/v1/Chassis/1U")
        Assert.Equal("Chassis sensors", sensors.Name)
        Assert.Equal("/redfish/v1/Chassis/1U/Sensors/CPU1Temp", sensors.Members(0).odataid)
        ' Only the first member is inspected, while the count is checked as 2.
        Assert.Equal(2, sensors.MembersOdataCount)
    End Sub

End Class
