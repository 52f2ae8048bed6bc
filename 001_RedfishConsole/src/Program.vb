' Connects to one Redfish device named on the command line, then lets the user either print an
' inventory or save the device's raw JSON resources to files. Main reads the arguments, builds the
' client in api and discovers the service root into Root. ShowRedfishMenu runs only when Root is
' found. RedfishDiscover and RedfishDumpJson both read api and Root from module fields, so Main
' must fill them first. The dump path also sets CleanIP before building any file name, and writes
' into the Apppath folder that Main sets.
Imports RedFishApiStandard
Imports System.Console
Module Program
    Public Host As String
    Public Username As String
    Public Password As String
    ''' <summary>
    ''' Copied onto the shared RedfishApiClass.ApplicationDebug flag in Main; it is True only when
    ''' the sixth argument is "debug".
    ''' </summary>
    Public ApplicationDebug As Boolean
    Public Protocol As String
    Public Apppath As String
    ''' <summary>
    ''' Stays Nothing when the protocol argument is neither "http" nor "https", and Main treats
    ''' Nothing as the unknown-protocol case.
    ''' </summary>
    Public api As RedFishApiStandard.RedfishApiClass
    ''' <summary>
    ''' Nothing when root discovery returns nothing; in that case the menu is never shown.
    ''' </summary>
    Public Root As RedFishApiStandard.RootService
    Public ApplicationVersion As string = "0.2 beta"
    ''' <summary>
    ''' Empty until RedfishDumpJson fills it with the host minus any ":port" suffix; it is the
    ''' prefix of every dump file name.
    ''' </summary>
    Public CleanIP as String = ""

    Sub Main(args As String())
        WriteLine("Redfish Console ver. " & ApplicationVersion)
        WriteLine("")

        ' Environment.GetCommandLineArgs puts the program path at index 0, so a count of 1 means
        ' the user gave no arguments and only usage is printed.
        If Environment.GetCommandLineArgs().Count = 0 Or Environment.GetCommandLineArgs().Count = 1 Then
            Writeline("")
            WriteLine("redfishconsole.exe <IPaddress> <username> <password> <protocol>")
            Writeline("")
            Writeline("protocol : http, https")
            Writeline("debug : For debug purpose, add debug as last argument and you will see debug information on the screen.")
            Writeline("")
            Exit Sub
        Else
            ' A count of 5 is the program path plus host, user, password and protocol; 6 adds the
            ' debug flag. For example, "host user pw https debug" gives 6 and turns debugging on.
            Select Case Environment.GetCommandLineArgs().Count
                Case 5, 6
                    Host = Environment.GetCommandLineArgs()(1)
                    Username = Environment.GetCommandLineArgs()(2)
                    Password = Environment.GetCommandLineArgs()(3)
                    Protocol = Environment.GetCommandLineArgs()(4)
                    ' The sixth argument is lower-cased before the comparison, so "DEBUG" also
                    ' works; any other sixth word is ignored and the run goes on without debug.
                    If Environment.GetCommandLineArgs().Count = 6 AndAlso Environment.GetCommandLineArgs()(5).ToLower.equals("debug") Then
                        ApplicationDebug = True
                    End If
                    ' The flag is shared on the class rather than per instance, so it is set
                    ' before any client is created.
                    RedFishApiStandard.RedfishApiClass.ApplicationDebug = ApplicationDebug
                    ' Dump file names are appended straight onto this path with no separator added
                    ' between them.
                    Apppath = System.AppContext.BaseDirectory

                    WriteLine("Hostname: " & Host)
                    WriteLine("Username: " & Username)
                    WriteLine("Application Path: " & Apppath)
                    WriteLine("")
                    ' The match is case-sensitive, so "HTTPS" leaves api as Nothing and the check
                    ' below ends the run.
                    Select Case Protocol
                        Case "http" : api = New RedFishApiStandard.RedfishApiClass(Host, RedFishApiStandard.RedfishApiClass.HTTPProtocol.http)
                        Case "https" : api = New RedFishApiStandard.RedfishApiClass(Host, RedFishApiStandard.RedfishApiClass.HTTPProtocol.https)
                    End Select
                    If api Is Nothing Then
                        WriteLine("Unknown protocol: " & Protocol)
                        Exit Sub
                    End If
                    ' Credentials are given to the client only when a user name is present; the
                    ' password is copied as is, even when empty.
                    If String.IsNullOrEmpty(Username) = False Then
                        api.Username = Username
                        api.Password = Password
                    End If


                    ' When no root service comes back, Main prints nothing more and exits without
                    ' showing the menu.
                    Root = api.redfishDiscoverRootService()
                    If Root IsNot Nothing Then
                        ForegroundColor = ConsoleColor.Green : WriteLine("Redfish Device found") : ResetColor()
                        WriteLine("")
                        WriteLine("Name " & Root.Name)
                        WriteLine("Vendor " & Root.Vendor)
                        WriteLine("Product " & Root.Product)
                        WriteLine("Redfish Version " & Root.RedfishVersion)
                        WriteLine("")
                        ShowRedfishMenu()
                    End If

                Case Else
                    WriteLine("redfishconsole.exe <IPaddress> <username> <password> <protocol>")
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Prints the two choices, reads one line and runs the matching action once, then returns,
    ''' which ends the program. Any exception raised here is caught and dropped without a message.
    ''' </summary>
    Public Sub ShowRedfishMenu()
        Try

            WriteLine("")
            WriteLine("discover : Discover Redfish objects on device")
            WriteLine("dump     : Dump Json Redfish objects from device")
            WriteLine("")
            WriteLine("")
            Write("Choose option: ")
            ' The input must equal "discover" or "dump" exactly, with no trimming. If ReadLine
            ' returns Nothing at end of input, no case matches and nothing runs.
            Dim Option_ As String = System.Console.ReadLine
            Select Case Option_
                Case "discover" : RedfishDiscover()
                Case "dump" : RedfishDumpJson()
            End Select
            WriteLine("")
            WriteLine("")

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' An exception at any point ends the whole listing, and its message is shown.
    ''' </summary>
    Public Sub RedfishDiscover()
        Try
            ' Chassis
            If Root IsNot Nothing Then
                ' The chassis list comes from the root service; systems are listed further down
                ' only when this list is not Nothing, because that code sits inside this check.
                Dim Chassiss As List(Of RedFishApiStandard.Chassis) = api.redfishDiscoverChassis(Root)


                If Chassiss IsNot Nothing Then
                    WriteLine("Found " & Chassiss.Count & " Chassis")
                    WriteLine("")
                    For Each Chassis As RedFishApiStandard.Chassis In Chassiss
                        WriteLine("ID " & Chassis.Id)
                        WriteLine("OdataId " & Chassis.odataid)
                        WriteLine("Name " & Chassis.Name)
                        WriteLine("Asset Tag " & Chassis.AssetTag)
                        WriteLine("Chassis Type " & Chassis.ChassisType)
                        WriteLine("Manufacturer " & Chassis.Manufacturer)
                        WriteLine("Model " & Chassis.Model)
                        WriteLine("")
                        WriteLine("State: " & Chassis.Status.State.ToString)
                        WriteLine("Health: " & Chassis.Status.Health.ToString)

                        WriteLine("")
                        WriteLine("Internals")

                        ' Thermal data is fetched only for "RackMount" and "Rack" chassis.
                        ' "StorageEnclosure" and every other type print the "Internals" heading
                        ' and nothing under it.
                        Select Case Chassis.ChassisType
                            Case "RackMount", "Rack"
                                WriteLine("")
                                WriteLine("Discover Thermal")
                                WriteLine("")

                                ' The thermal lookup is keyed by the chassis resource path
                                ' (odataid), not by its Id.
                                Dim T As RedFishApiStandard.Thermal = api.DiscoverThermal(Chassis.odataid)
                                If T IsNot Nothing Then
                                    ' Fans, Temperatures and Redundancy are each counted and then
                                    ' looped over; a zero count prints only the heading line.
                                    WriteLine("Fans " & T.Fans.Count)

                                    WriteLine("")
                                    If T.Fans.Count > 0 Then
                                        For Each Fan As RedFishApiStandard.Fan In T.Fans
                                            WriteLine(" Fan : " & Fan.Name & " Value: " & Fan.Reading & " State: " & Fan.Status.State & " Health:  " & Fan.Status.Health)
                                        Next

                                    End If

                                    WriteLine("")
                                    WriteLine("Temperature " & T.Temperatures.Count)
                                    WriteLine("")
                                    If T.Temperatures.Count > 0 Then
                                        For Each Temp As RedFishApiStandard.Temperature In T.Temperatures
                                            WriteLine(" Temp: " & Temp.Name & " Value: " & Temp.ReadingCelsius.ToString & " State: " & Temp.Status.State & " Health: " & Temp.Status.Health)

                                        Next

                                    End If

                                    WriteLine("")
                                    WriteLine("Redundancy " & T.Redundancy.Count)
                                    WriteLine("")
                                    If T.Redundancy.Count > 0 Then
                                        For Each Red As RedFishApiStandard.Redundancy In T.Redundancy
                                            WriteLine(" Redundancy: " & Red.Name & " Mode " & Red.Mode & " State: " & Red.Status.State & " Health: " & Red.Status.Health)

                                        Next
                                    End If
                                Else
                                    WriteLine("No Thermal")

                                End If

                            Case "StorageEnclosure"

                        End Select
                        WriteLine("")


                    Next

                    ' Systems are discovered from the same root after all chassis have been
                    ' printed.
                    Dim ComputerSystems As List(Of RedFishApiStandard.ComputerSystem) = api.redfishDiscoverSystems(Root)
                    If ComputerSystems IsNot Nothing Then
                        WriteLine("Systems " & ComputerSystems.Count)
                        For Each D As RedFishApiStandard.ComputerSystem In ComputerSystems
                            WriteLine(" Name: " & D.Name)
                            WriteLine(" Hostname: " & D.HostName)
                            WriteLine(" Asset Tag: " & D.AssetTag)
                            WriteLine(" Odata Id: " & D.OdataId)
                            WriteLine(" Description: " & D.Description)
                            WriteLine(" Model: " & D.Model)
                            WriteLine(" Manufacturer: " & D.Manufacturer)
                            WriteLine(" Partnumber: " & D.PartNumber)
                            WriteLine(" Power State: " & D.PowerState)
                            WriteLine("")

                            ' Storage is looked up per system; a Nothing or empty list skips the
                            ' whole storage block for that system.
                            Dim Storages As List(Of RedFishApiStandard.Storage) = api.redfishDiscoverStorage(D)
                            If Storages IsNot Nothing AndAlso Storages.Count > 0 Then

                                WriteLine("Storage: " & Storages.Count)
                                WriteLine("")
                                For Each S As RedFishApiStandard.Storage In Storages
                                    If S IsNot Nothing Then
                                        WriteLine("Name: " & S.Name)
                                        WriteLine("Description: " & S.Description)
                                        ' When Drives is Nothing, the volumes line is skipped as
                                        ' well, because the Volumes check is nested inside this
                                        ' branch.
                                        If Not IsNothing(S.Drives) Then
                                            WriteLine("Drives Count: " & S.Drives.Count)
                                            If S.Drives.Count > 0 Then
                                                ' Only each drive's reference path is printed; drive
                                                ' details are not fetched.
                                                For Each D2 As RedFishApiStandard.RedfishRef In S.Drives
                                                    WriteLine("Drive: " & D2.odataid)
                                                Next
                                            End If
                                            ' Volumes is a single reference, so only its path is
                                            ' printed, not the volumes themselves.
                                            If S.Volumes IsNot Nothing Then
                                                WriteLine("")
                                                WriteLine("Volumes Ref: " & S.Volumes.odataid)
                                            Else
                                                WriteLine("")
                                                WriteLine("No Volumes found!")
                                            End If

                                        End If
                                    Else
                                        WriteLine("Storage Isnothing !!!!!!!!!!!!!!!!")

                                    End If
                                    WriteLine("")

                                Next

                            End If


                        Next
                    End If
                End If
            Else
                ForegroundColor = ConsoleColor.Red : WriteLine("No Redfish Devicce") : ResetColor()
            End If
        Catch ex As Exception
            WriteLine("Error in RedfishDiscover " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Dump order is the root service, then each system with its processors, memory, NICs, graphics
    ''' and simple storage, then each chassis with power and thermal, then managers. Files go to
    ''' Apppath with CleanIP as the name prefix and, past the root, each member's place in its
    ''' collection.
    ''' </summary>
    Sub RedfishDumpJson()
        Try

            ' Main shows the menu only after Root is found, so this check fails only if Root was
            ' never set.
            If Root IsNot Nothing Then
                WriteLine("Dumping Root")
                Dim Url As String = ""
                ' The request URL is the protocol, then the host, then the fixed Redfish service
                ' root.
                Url = api._Protocol & api._Host & api.RedfishDiscoveryUri
                ' Strips the port so the file name holds no ":". For example, "server:8443"
                ' becomes "server".
                CleanIP = CleanHostname(api._Host)
                ' The timestamp has minute resolution, with the day before an unpadded month. A
                ' second dump of the same resource within the same minute writes to the same name
                ' and replaces the earlier file.
                Dim RootData As RedFishApiStandard.RedFishData = api.getRedfishData(Url, True, "") : If RootData IsNot Nothing AndAlso RootData.Status Then WriteJsonToFile(RootData.JsonData, Apppath & CleanIP & "_rootservice_" & Date.Now.ToString("yyyyddMHHmm") & ".json")


                'Get Systems data
                WriteLine("Dumping Systems")
                ' Each later step calls Members on the collection it gets, so a Nothing collection
                ' throws. The catch at the end then stops every remaining part of the dump.
                Dim RS_SystemsCollection As RedfishCollection = api.getSystemsRedfishCollection(Root)

                For Each Member As RedfishRef In RS_SystemsCollection.Members
                    ' Each system's files carry its place in the collection, so that several
                    ' systems dumped in one minute do not overwrite each other.
                    Dim Number As Integer = RS_SystemsCollection.Members.IndexOf(Member)
                    ' Member paths are server-relative, so protocol and host are put in front of
                    ' them, the same way as the root URL.
                    Url = api._Protocol & api._Host & Member.odataid
                    Dim SystemsData As RedFishApiStandard.RedFishData = api.getRedfishData(Url, True, "")
                    ' The system is parsed and its links followed even when Status is false; only
                    ' the file write checks Status.
                    If SystemsData IsNot Nothing Then
                        If SystemsData.Status Then WriteJsonToFile(SystemsData.JsonData, Apppath & CleanIP & "_systems_" & Number & "_" & Date.Now.ToString("yyyyddMHHmm") & ".json")

                        ' The system JSON that was just saved is parsed again to find the links to
                        ' its sub-collections.
                        Dim ComputerSystem As RedFishApiStandard.ComputerSystem = api.getSystemFromJson(SystemsData.JsonData)
                        If ComputerSystem IsNot Nothing Then
                            WriteLine("Dumping System Processors")
                            ' Each sub-collection link is optional. A missing link skips that
                            ' file, but its "Dumping" heading has already been printed.
                            If ComputerSystem.Processors IsNot Nothing Then
                                Url = api._Protocol & api._Host & ComputerSystem.Processors.odataid
                                Dim ProcData As RedFishApiStandard.RedFishData = api.getRedfishData(Url, True, "")
                                If ProcData IsNot Nothing AndAlso ProcData.Status Then WriteJsonToFile(ProcData.JsonData, Apppath & CleanIP & "_systems_processors_" & Number & "_" & Date.Now.ToString("yyyyddMHHmm") & ".json")

                            End If
                            WriteLine("Dumping System Memory")
                            If ComputerSystem.Memory IsNot Nothing Then
                                Url = api._Protocol & api._Host & ComputerSystem.Memory.odataid
                                Dim MemoryData As RedFishApiStandard.RedFishData = api.getRedfishData(Url, True, "")
                                If MemoryData IsNot Nothing AndAlso MemoryData.Status Then WriteJsonToFile(MemoryData.JsonData, Apppath & CleanIP & "_systems_memory_" & Number & "_" & Date.Now.ToString("yyyyddMHHmm") & ".json")

                            End If
                            WriteLine("Dumping System EthernetInterfaces")
                            If ComputerSystem.EthernetInterfaces IsNot Nothing Then
                                Url = api._Protocol & api._Host & ComputerSystem.EthernetInterfaces.odataid
                                Dim NicData As RedFishApiStandard.RedFishData = api.getRedfishData(Url, True, "")
                                If NicData IsNot Nothing AndAlso NicData.Status Then WriteJsonToFile(NicData.JsonData, Apppath & CleanIP & "_systems_ethernetinterfaces_" & Number & "_" & Date.Now.ToString("yyyyddMHHmm") & ".json")

                            End If
                            WriteLine("Dumping System GraphicControllers")
                            If ComputerSystem.GraphicsControllers IsNot Nothing Then
                                Url = api._Protocol & api._Host & ComputerSystem.GraphicsControllers.odataid
                                Dim GraphicsData As RedFishApiStandard.RedFishData = api.getRedfishData(Url, True, "")
                                If GraphicsData IsNot Nothing AndAlso GraphicsData.Status Then WriteJsonToFile(GraphicsData.JsonData, Apppath & CleanIP & "_systems_graphicscontrollers_" & Number & "_" & Date.Now.ToString("yyyyddMHHmm") & ".json")
                            End If
                            WriteLine("Dumping System SimpleStorage")
                            If ComputerSystem.SimpleStorage IsNot Nothing Then
                                Url = api._Protocol & api._Host & ComputerSystem.SimpleStorage.odataid
                                Dim StorageData As RedFishApiStandard.RedFishData = api.getRedfishData(Url, True, "")
                                If StorageData IsNot Nothing AndAlso StorageData.Status Then WriteJsonToFile(StorageData.JsonData, Apppath & CleanIP & "_systems_simplestorage_" & Number & "_" & Date.Now.ToString("yyyyddMHHmm") & ".json")
                            End If

                        End If
                    End If
                Next


                'Get Chassis data
                WriteLine("Dumping Chassis")
                ' Chassis are numbered by their place in the chassis collection. The "_chassis_"
                ' prefix keeps chassis 0 apart from system 0.
                Dim RS_ChassisCollection As RedfishCollection = api.getChassisRedfishCollection(Root)

                For Each Member As RedfishRef In RS_ChassisCollection.Members
                    Dim Number As Integer = RS_ChassisCollection.Members.IndexOf(Member)
                    Url = api._Protocol & api._Host & Member.odataid
                    Dim ChassisData As RedFishApiStandard.RedFishData = api.getRedfishData(Url, True, "")
                    If ChassisData IsNot Nothing Then
                        If ChassisData.Status Then WriteJsonToFile(ChassisData.JsonData, Apppath & CleanIP & "_chassis_" & Number & "_" & Date.Now.ToString("yyyyddMHHmm") & ".json")

                        ' As with systems, the chassis JSON is parsed to reach its Power and
                        ' Thermal links.
                        Dim Chassis As RedFishApiStandard.Chassis = api.getChassisFromJson(ChassisData.JsonData)
                        If Chassis IsNot Nothing Then
                            WriteLine("Dumping Chassis Power")
                            If Chassis.Power IsNot Nothing Then
                                Url = api._Protocol & api._Host & Chassis.Power.odataid
                                Dim PowerData As RedFishApiStandard.RedFishData = api.getRedfishData(Url, True, "")
                                If PowerData IsNot Nothing AndAlso PowerData.Status Then WriteJsonToFile(PowerData.JsonData, Apppath & CleanIP & "_chassis_power_" & Number & "_" & Date.Now.ToString("yyyyddMHHmm") & ".json")
                            End If
                            WriteLine("Dumping Chassis Thermal")
                            If Chassis.Thermal IsNot Nothing Then
                                Url = api._Protocol & api._Host & Chassis.Thermal.odataid
                                Dim ThermalData As RedFishApiStandard.RedFishData = api.getRedfishData(Url, True, "")
                                If ThermalData IsNot Nothing AndAlso ThermalData.Status Then WriteJsonToFile(ThermalData.JsonData, Apppath & CleanIP & "_chassis_thermal_" & Number & "_" & Date.Now.ToString("yyyyddMHHmm") & ".json")
                            End If

                        End If
                    End If
                Next

                WriteLine("Dumping Managers")
                ' For managers only the top-level resource of each member is saved; no linked
                ' resources are followed.
                Dim RS_managersCollection As RedfishCollection = api.getManagersRedfishCollection(Root)
                For Each Member As RedfishRef In RS_managersCollection.Members
                    Dim Number As Integer = RS_managersCollection.Members.IndexOf(Member)
                    Url = api._Protocol & api._Host & Member.odataid
                    Dim ManagerData As RedFishApiStandard.RedFishData = api.getRedfishData(Url, True, "")
                    If ManagerData IsNot Nothing AndAlso ManagerData.Status Then WriteJsonToFile(ManagerData.JsonData, Apppath & CleanIP & "_managers_" & Number & "_" & Date.Now.ToString("yyyyddMHHmm") & ".json")
                Next

            End If

        Catch ex As Exception
            WriteLine("Error in RedfishDumpJson " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' File.CreateText creates the file or replaces an existing one. Errors are printed here and
    ''' not rethrown, so one failed write does not stop the rest of the dump.
    ''' </summary>
    Function WriteJsonToFile(Json As String, Filename As String)
        Try
            WriteLine("Writing Json to: " & Filename)
            Using MySW As System.IO.StreamWriter = System.IO.File.CreateText(Filename)
                MySW.Write(Json)
            End Using
        Catch ex As Exception
            WriteLine("Error in WriteJsonToFile " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the host with everything from its first ":" removed, so "server:8443" gives
    ''' "server". A name without a colon comes back unchanged.
    ''' </summary>
    Function CleanHostname(Hostname As String) As String
        Try
            If Hostname.Contains(":") Then
                Dim index As Integer = Hostname.IndexOf(":")
                If index > 0 Then
                    Return Hostname.Remove(index, Hostname.Length - index)
                End If
            Else
                Return Hostname
            End If
        Catch ex As Exception
            ' A Nothing host makes Contains throw, and the result is then an empty prefix.
            Return ""

        End Try
    End Function


End Module
