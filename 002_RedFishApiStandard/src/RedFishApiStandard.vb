Imports System.Net.Http.Headers
Imports Newtonsoft.Json ' install-package newtonsoft.json
Imports RestSharp
Imports System.Net
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Threading
Imports System.Security.Authentication
Imports System.ComponentModel
Imports System.Dynamic
Public Class RedfishApiClass
    Public Apppath As String
    Public RedfishDiscoveryUri As String = "/redfish/v1"
    Public RedfishHTTP As String = "https://"
    Public _Username As String
    Public _Password As String
    Public _Host As String
    Public _Protocol As String
    Public XAuthToken As String
    ''' <summary>
    ''' Shared across all instances, so the last constructor call that sets it (or any direct
    ''' assignment) switches debug output on or off for every client in the process.
    ''' </summary>
    Public Shared ApplicationDebug As Boolean = False

#Region "Deserialize Methods"
    ''' <summary>
    ''' Deserializes a root service body; members absent from the JSON keep their defaults, and JSON
    ''' nulls are skipped rather than assigned.
    ''' </summary>
    Public Function getRootServiceData(json As String) As RootService
        Dim settings As New JsonSerializerSettings
        settings.NullValueHandling = NullValueHandling.Ignore
        Dim rootservice As RootService

        Try
            ' If parsing throws, rootservice is never assigned, so after the message is written
            ' the function returns Nothing.
            rootservice = JsonConvert.DeserializeObject(Of RootService)(json, settings)

        Catch ex As Exception
            Console.WriteLine("Error in getRootServiceData " & ex.Message)
        End Try
        Return rootservice
    End Function
    ''' <summary>
    ''' Returns Nothing when the body cannot be parsed, so callers get Nothing rather than an
    ''' exception; the system and storage parsers below follow the same pattern.
    ''' </summary>
    Public Function getChassisFromJson(json As String) As Chassis
        Dim settings As New JsonSerializerSettings
        settings.NullValueHandling = NullValueHandling.Ignore

        Try
            Return JsonConvert.DeserializeObject(Of Chassis)(json, settings)
        Catch ex As Exception
            Return Nothing
        Finally

        End Try
    End Function

    Public Function getSystemFromJson(json As String) As ComputerSystem
        Dim settings As New JsonSerializerSettings
        settings.NullValueHandling = NullValueHandling.Ignore

        Try
            Return JsonConvert.DeserializeObject(Of ComputerSystem)(json, settings)
        Catch ex As Exception
            Return Nothing
        Finally

        End Try
    End Function
    Public Function getStorageFromJson(json As String) As Storage
        Dim settings As New JsonSerializerSettings
        settings.NullValueHandling = NullValueHandling.Ignore

        Try
            Return JsonConvert.DeserializeObject(Of Storage)(json, settings)
        Catch ex As Exception
            Return Nothing
        Finally

        End Try
    End Function
#End Region

#Region "Discovery"
    ''' <summary>
    ''' Reads the service root with auth set to False, so no basic credentials are attached to this
    ''' request. It returns Nothing when the read fails, the status is not OK, or the body does not
    ''' parse, because the function then reaches its end without a Return.
    ''' </summary>
    Public Function redfishDiscoverRootService() As RootService
        Dim rooturi As String = ""
        Dim result As RedFishData

        Try
            rooturi = _Protocol & _Host & RedfishDiscoveryUri
            result = getRedfishData(rooturi, False)
            If result IsNot Nothing Then
                If result.Status Then
                    Dim redfishroot As RootService = getRootServiceData(result.JsonData)
                    If redfishroot IsNot Nothing Then
                        Return redfishroot
                    End If
                End If
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads the chassis collection linked from the root, then fetches each member by its path.
    ''' Members whose request fails are skipped; members whose body fails to parse are still added,
    ''' as Nothing, so entries may be Nothing. Any exception, including a collection with no Members
    ''' list, makes the whole call return Nothing.
    ''' </summary>
    Public Function redfishDiscoverChassis(root As RootService) As List(Of Chassis)
        Dim ref As String = ""
        Dim chassiscoll As RedfishCollection
        Dim ChassisList As New List(Of Chassis)
        Try
            If root IsNot Nothing Then
                chassiscoll = getChassisRedfishCollection(root)
                If chassiscoll IsNot Nothing Then
                    ' Members.Count throws when the collection JSON had no Members array; the
                    ' Catch then turns that into a Nothing result.
                    If chassiscoll.Members.Count > 0 Then
                        For Each item As RedfishRef In chassiscoll.Members
                            ' Each member's odataid is a server-relative path, so it is joined to
                            ' the same protocol and host used for the root.
                            ref = _Protocol & _Host & item.odataid
                            Dim result As RedFishData = getRedfishData(ref)
                            If result IsNot Nothing Then
                                If result.Status Then
                                    Dim chassis As Chassis = getChassisFromJson(result.JsonData)
                                    ChassisList.Add(chassis)

                                End If
                            End If
                        Next
                    End If
                End If
            End If
            ' VB evaluates the return value before the Finally block runs, so clearing ChassisList
            ' in Finally does not empty the list handed back to the caller.
            Return ChassisList
        Catch ex As Exception
            Return Nothing
        Finally
            chassiscoll = Nothing
            ChassisList = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Same walk as redfishDiscoverChassis, but over the Systems link of the root; failed fetches
    ''' are skipped, unparsable bodies are added as Nothing, and any exception returns Nothing.
    ''' </summary>
    Public Function redfishDiscoverSystems(root As RootService) As List(Of ComputerSystem)
        Dim ref As String = ""
        Dim systemscoll As RedfishCollection
        Dim Systems As New List(Of ComputerSystem)
        Try
            If root IsNot Nothing Then
                systemscoll = getSystemsRedfishCollection(root)
                If systemscoll IsNot Nothing Then
                    If systemscoll.Members.Count > 0 Then
                        For Each item As RedfishRef In systemscoll.Members
                            ref = _Protocol & _Host & item.odataid
                            Dim result As RedFishData = getRedfishData(ref)
                            If result IsNot Nothing Then
                                If result.Status Then
                                    Dim sys As ComputerSystem = getSystemFromJson(result.JsonData)
                                    Systems.Add(sys)
                                End If
                            End If
                        Next
                    End If
                End If
            End If
            Return Systems
        Catch ex As Exception
            Return Nothing
        Finally
            systemscoll = Nothing
            Systems = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Follows the Storage link of one computer system; a system without that link gives a Nothing
    ''' collection and so an empty list, while an exception returns Nothing.
    ''' </summary>
    Public Function redfishDiscoverStorage(System As ComputerSystem) As List(Of Storage)
        Dim ref As String = ""
        Dim storagecoll As RedfishCollection
        Dim StorageList As New List(Of Storage)
        Try
            If System IsNot Nothing Then
                storagecoll = getStorageRedfishCollection(System)
                If storagecoll IsNot Nothing Then
                    If storagecoll.Members.Count > 0 Then
                        For Each item As RedfishRef In storagecoll.Members
                            ref = _Protocol & _Host & item.odataid
                            Dim result As RedFishData = getRedfishData(ref)
                            If result IsNot Nothing Then
                                If result.Status Then
                                    Dim storage As Storage = getStorageFromJson(result.JsonData)
                                    StorageList.Add(storage)
                                End If
                            End If
                        Next
                    End If
                End If
            End If
            Return StorageList
        Catch ex As Exception
            Return Nothing
        Finally
            storagecoll = Nothing
            StorageList = Nothing
        End Try

    End Function

#End Region

#Region "Collections"

    ''' <summary>
    ''' Resolves the Managers link of the root into a collection; a Nothing root, a missing link, or
    ''' a failed read all end in the Catch and return Nothing.
    ''' </summary>
    Public Function getManagersRedfishCollection(root As RootService) As RedfishCollection
        Dim ref As String = ""
        Dim settings As New JsonSerializerSettings
        settings.NullValueHandling = NullValueHandling.Ignore

        Try
            ref = _Protocol & _Host & root.Managers.odataid
            ' When the read fails, JsonData is Nothing and DeserializeObject throws on the null
            ' input, which the Catch turns into a Nothing result.
            Return JsonConvert.DeserializeObject(Of RedfishCollection)(getRedfishData(ref).JsonData, settings)
        Catch ex As Exception
            Return Nothing
        Finally
            ref = Nothing
            settings = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Same as getManagersRedfishCollection, but for the Chassis link; this is the source of the
    ''' members that redfishDiscoverChassis walks.
    ''' </summary>
    Public Function getChassisRedfishCollection(root As RootService) As RedfishCollection
        Dim ref As String = ""
        Dim settings As New JsonSerializerSettings
        settings.NullValueHandling = NullValueHandling.Ignore

        Try
            ref = _Protocol & _Host & root.Chassis.odataid
            Return JsonConvert.DeserializeObject(Of RedfishCollection)(getRedfishData(ref).JsonData, settings)
        Catch ex As Exception
            Return Nothing
        Finally
            ref = Nothing
            settings = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Unlike the root-based collection methods, this one checks the link first, because a computer
    ''' system may carry no Storage reference.
    ''' </summary>
    Public Function getStorageRedfishCollection(System As ComputerSystem) As RedfishCollection
        Dim ref As String = ""
        Dim settings As New JsonSerializerSettings
        settings.NullValueHandling = NullValueHandling.Ignore

        Try
            If System.Storage Is Nothing Then Return Nothing

            ref = _Protocol & _Host & System.Storage.odataid
            Return JsonConvert.DeserializeObject(Of RedfishCollection)(getRedfishData(ref).JsonData, settings)
        Catch ex As Exception
            Return Nothing
        Finally
            ref = Nothing
            settings = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Resolves the Systems link of the root; failures of any kind return Nothing through the
    ''' Catch.
    ''' </summary>
    Public Function getSystemsRedfishCollection(root As RootService) As RedfishCollection
        Dim ref As String = ""
        Dim settings As New JsonSerializerSettings
        settings.NullValueHandling = NullValueHandling.Ignore

        Try
            ref = _Protocol & _Host & root.Systems.odataid
            Return JsonConvert.DeserializeObject(Of RedfishCollection)(getRedfishData(ref).JsonData, settings)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
#End Region

#Region "SupportClasses"
    Public Function getThermalCollection() As Object

    End Function

    ''' <summary>
    ''' ref is a resource path such as a chassis odataid; "/Thermal" is appended to it, so a ref of
    ''' "/redfish/v1/Chassis/1" reads "/redfish/v1/Chassis/1/Thermal" on the configured host.
    ''' Failures are written to the console and return Nothing.
    ''' </summary>
    Public Function DiscoverThermal(ref As String) As Thermal
        Dim redref As String = ""
        Dim settings As New JsonSerializerSettings
        settings.NullValueHandling = NullValueHandling.Ignore

        Try
            redref = _Protocol & _Host & ref & "/Thermal"

            Return JsonConvert.DeserializeObject(Of Thermal)(getRedfishData(redref).JsonData, settings)
        Catch ex As Exception
            Console.WriteLine("Error in DiscoverThermal " & ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Same path pattern as DiscoverThermal, with "/Sensors" appended to the given resource path.
    ''' </summary>
    Public Function DiscoverSensors(ref As String) As Sensors
        Dim redref As String = ""
        Dim settings As New JsonSerializerSettings
        settings.NullValueHandling = NullValueHandling.Ignore

        Try
            redref = _Protocol & _Host & ref & "/Sensors"

            Return JsonConvert.DeserializeObject(Of Sensors)(getRedfishData(redref).JsonData, settings)
        Catch ex As Exception
            Console.WriteLine("Error in DiscoverSensors " & ex.Message)
            Return Nothing
        End Try
    End Function

#End Region
#Region "Class parameters"
    ''' <param name="Hostname">Hostname or IP address of the redfish host</param>
    ''' <param name="prot">Network protocol HTTP or HTTPS</param>
    Public Sub New(Hostname As String, Optional prot As HTTPProtocol = HTTPProtocol.https)
        ' Sets only the host and the scheme prefix; username and password stay Nothing, so
        ' getRedfishData sends no basic authentication for this instance.
        Try
            _Host = Hostname
            Select Case prot
                Case HTTPProtocol.http
                    _Protocol = "http://"

                Case HTTPProtocol.https
                    _Protocol = "https://"

            End Select

        Catch ex As Exception
        End Try
    End Sub

    ''' <param name="Hostname">Hostname or IP address of the redfish host</param>
    ''' <param name="Username">Username to connect to Redfish API</param>
    ''' <param name="Password">Password of the username to connect to Redfish API</param>
    ''' <param name="prot">Network protocol HTTP or HTTPS</param>
    Public Sub New(Hostname As String, Username As String, Password As String, Optional debugstate As Boolean = False, Optional prot As HTTPProtocol = HTTPProtocol.https)

        Try
            _Host = Hostname
            _Username = Username
            _Password = Password
            ' Writes the shared debug flag, which affects every instance, not only this one.
            ApplicationDebug = debugstate
            Select Case prot

                Case HTTPProtocol.http
                    _Protocol = "http://"

                Case HTTPProtocol.https
                    _Protocol = "https://"
            End Select

        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Class variables"
    ''' <summary>
    ''' Username, Password and Host are views over the public underscore fields, so setting either
    ''' form changes the same value used when the next URL is built or the next request is sent.
    ''' </summary>
    Public Property Username As String
        Get
            Return _Username
        End Get
        Set(value As String)
            _Username = value
        End Set
    End Property
    Public Property Password As String
        Get
            Return _Password
        End Get
        Set(value As String)
            _Password = value
        End Set
    End Property
    Public Property Host As String
        Get
            Return _Host
        End Get
        Set(value As String)
            _Host = value
        End Set
    End Property

    Public Enum HTTPProtocol
        http
        https
    End Enum
#End Region
    ''' <summary>
    ''' Performs one synchronous GET and wraps the outcome in a RedFishData; Status is True only for
    ''' HTTP 200, with the body in JsonData. Any other code, a transport error, or an exception
    ''' gives Status False and leaves JsonData as Nothing, which the collection and support methods
    ''' rely on to fail into their Catch blocks.
    ''' </summary>
    Function getRedfishData(URL As String, Optional auth As Boolean = True, Optional AuthAccessToken As String = "") As RedFishData
        Dim rf As New RedFishData

        Try
            ' This assignment is process-wide, so each call resets the allowed protocol to TLS 1.2
            ' for all ServicePointManager-based connections in the application.
            System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
            If ApplicationDebug Then
                Console.WriteLine("Calling getRedfishData: " + URL)
            End If

            ' Each request has a five-second timeout, and the client uses this class's certificate
            ' callback for the TLS handshake.
            Dim options As New RestClientOptions(URL) With {
                .Timeout = New TimeSpan(0, 0, 5),
                .RemoteCertificateValidationCallback = AddressOf CheckRemoteserverCertificate
            }

            ' Basic credentials are attached only when auth is True and a username is set; an
            ' empty password is still sent alongside a non-empty username.
            If auth Then
                If Not String.IsNullOrEmpty(_Username) Then
                    options.Authenticator = New RestSharp.Authenticators.HttpBasicAuthenticator(_Username, _Password)
                End If
            End If
            ' A new RestClient is built on every call, so no connection settings or cookies are
            ' carried over between requests.
            Dim client As RestClient = New RestClient(options)
            Dim request As RestRequest = New RestRequest() With {
                .Method = Method.Get
            }
            request.AddHeader("Accept", "application/json")
            ' The token header is added only when a non-empty token is passed; the discovery
            ' methods never pass one.
            If Not String.IsNullOrEmpty(AuthAccessToken) Then
                request.AddHeader("X-auth-access-token", AuthAccessToken)
            End If
            ' Blocks the calling thread until the asynchronous request completes, so all callers
            ' in this class are effectively synchronous.
            Dim response As RestResponse = client.ExecuteAsync(request).Result
            ' Only exactly 200 counts as success; any other status, including other 2xx codes,
            ' takes the failure branch.
            If response.StatusCode = HttpStatusCode.OK Then
                Dim content As String = response.Content
                rf.ResponseCode = response.StatusCode
                rf.JsonData = content
                If ApplicationDebug Then
                    For Each x As Parameter In response.Headers
                        Console.WriteLine("Header: " & x.Name & " : " & x.Value.ToString())
                    Next
                    Console.WriteLine("")
                    Console.WriteLine(response.Content)
                    Console.WriteLine("")

                End If
                rf.Status = True
                Return rf
            Else
                ' The failure details in red are printed only when RestSharp recorded an
                ' exception, such as a timeout or connection error; a plain non-200 HTTP reply
                ' only sets ResponseCode and Status.
                rf.ResponseCode = response.StatusCode
                If response.ErrorException IsNot Nothing Then
                    Console.ForegroundColor = ConsoleColor.Red 'Change console color to red for warning message 
                    Console.WriteLine("") 'Create new line in the debug window
                    Console.WriteLine(" Response Status " & response.ResponseStatus.ToString())
                    Console.WriteLine(" Response Code " & response.StatusCode.ToString())
                    Console.WriteLine(" Response Description " & response.StatusDescription)
                    Console.WriteLine(" Error URL: " + URL)
                    Console.WriteLine(" Error Message: " + response.ErrorMessage)
                    Console.WriteLine("") 'Create new line in the debug window
                    Console.ResetColor() 'Reset console color to the current command line style
                End If

                rf.Status = False
                Return rf
            End If

        Catch ex As Exception
            ' Exceptions are reported and converted into a failed result instead of propagating,
            ' so callers must check Status or a Nothing JsonData.
            Console.WriteLine("getRedfishData Error " & ex.Message)
            rf.Status = False
            Return rf
        Finally

        End Try
    End Function

    Public Function CheckRemoteserverCertificate(sender As Object, certificate As X509Certificate, chain As X509Chain, sslPolicyErrors As SslPolicyErrors) As Boolean
        Try
            Return True
        Catch ex As Exception

        End Try
    End Function

End Class

#Region "Return Classes"
''' <summary>
''' Result of one HTTP call; callers test Status first and only then parse JsonData.
''' </summary>
Public Class RedFishData
    Public JsonData As String
    Public Uri As String
    Public ResponseCode As String
    Public Status As Boolean 'Return status of the get method or post method web request
End Class
Public Class AccountService
    <JsonProperty(PropertyName:="@odata.id")>
    Public id As String
End Class

Public Class CertificateService

    <JsonProperty(PropertyName:="@odata.id")>
    Public odataid As String
End Class

Public Class RedfishCollection
    <JsonProperty(PropertyName:="@odata.id")>
    Public id As String
    <JsonProperty(PropertyName:="@odata.type")>
    Public OdataType As String
    ''' <summary>
    ''' Stays Nothing when the response has no Members array, which makes the discovery loops throw
    ''' and return Nothing.
    ''' </summary>
    Public Members As List(Of RedfishRef)
    Public Name As String
End Class

Public Class ComponentIntegrity
    <JsonProperty(PropertyName:="@odata.id")>
    Public id As String
End Class

Public Class EventService
    <JsonProperty(PropertyName:="@odata.id")>
    Public id As String
End Class

Public Class KeyService
    <JsonProperty(PropertyName:="@odata.id")>
    Public id As String
End Class

Public Class Sessions
    <JsonProperty(PropertyName:="@odata.id")>
    Public odataid As String
End Class

Public Class Links
    Public Sessions As Sessions
End Class

Public Class Managers
    <JsonProperty(PropertyName:="@odata.id")>
    Public odataid As String
End Class

Public Class ExpandQuery
    Public ExpandAll As Boolean
    Public Levels As Boolean
    Public Links As Boolean
    Public MaxLevels As Integer
    Public NoLinks As Boolean
End Class

Public Class ProtocolFeaturesSupported
    Public ExcerptQuery As Boolean
    Public ExpandQuery As ExpandQuery
    Public FilterQuery As Boolean
    Public OnlyMemberQuery As Boolean
    Public SelectQuery As Boolean
End Class

Public Class Registries
    <JsonProperty(PropertyName:="@odata.id")>
    Public odataid As String
End Class

Public Class SessionService
    <JsonProperty(PropertyName:="@odata.id")>
    Public odataid As String
End Class

Public Class Systems
    <JsonProperty(PropertyName:="@odata.id")>
    Public odataid As String
End Class

Public Class Tasks
    <JsonProperty(PropertyName:="@odata.id")>
    Public odataid As String
End Class

Public Class UpdateService
    <JsonProperty(PropertyName:="@odata.id")>
    Public odataid As String
End Class

Public Class RootService
    <JsonProperty(PropertyName:="@odata.id")>
    Public odataid As String
    <JsonProperty(PropertyName:="@odata.type")>
    Public odatatype As String
    Public AccountService As RedfishRef
    Public CertificateService As RedfishRef
    Public Chassis As RedfishRef
    Public ComponentIntegrity As RedfishRef
    Public EventService As RedfishRef
    Public Id As String
    Public KeyService As KeyService
    Public Links As Links
    Public Managers As Managers
    ''' <summary>
    ''' These string members start as "", and with nulls ignored during parsing, a missing or null
    ''' value leaves "" rather than Nothing.
    ''' </summary>
    Public Name As String = ""
    Public ProtocolFeaturesSupported As ProtocolFeaturesSupported
    Public RedfishVersion As String
    Public Registries As RedfishRef
    Public SessionService As SessionService
    Public Systems As RedfishRef
    Public Tasks As RedfishRef
    Public UUID As String = ""
    Public UpdateService As RedfishRef
    Public Vendor As String = ""
    Public Product As String = ""

End Class
''' <summary>
''' Chassis class
''' </summary>
Public Class Chassis
    ''' <summary>
    ''' Chassis resource; numeric sizes such as DepthMm default to 0 when the property is absent or
    ''' null, because nulls are skipped for value types.
    ''' </summary>
    <JsonProperty(PropertyName:="@odata.id")>
    Public odataid As String
    <JsonProperty(PropertyName:="@odata.type")>
    Public odatatype As String
    Public AssetTag As String
    Public ChassisType As String
    Public Controls As RedfishRef
    Public DepthMm As Double
    Public EnvironmentMetrics As RedfishRef
    Public HeightMm As Double
    Public Id As String
    Public IndicatorLED As String
    Public Links As ChassisLinks
    Public Location As ChassisLocation
    Public Manufacturer As String
    Public Model As String
    Public Name As String
    Public PartNumber As String
    Public Power As RedfishRef
    Public PowerState As String
    Public PowerSubsystem As RedfishRef
    Public SKU As String
    Public Sensors As RedfishRef
    Public SerialNumber As String
    Public Status As Status
    Public Thermal As RedfishRef
    Public ThermalSubsystem As RedfishRef
    Public TrustedComponents As RedfishRef
    Public WeightKg As Double
    Public WidthMm As Double
End Class

''' <summary>
''' Computer system resource; its Storage reference is what getStorageRedfishCollection follows to
''' reach the storage collection.
''' </summary>
Public Class ComputerSystem
    <JsonProperty(PropertyName:="@odata.id")>
    Public OdataId As String
    <JsonProperty(PropertyName:="@odata.type")>
    Public OdataType As String
    ''' <summary>
    ''' Members typed as Object receive Json.NET token objects (JObject, JArray or a primitive), so
    ''' callers must read them as JSON tokens.
    ''' </summary>
    Public Actions As Object
    Public AssetTag As String
    Public Bios As RedfishRef
    Public BiosVersion As String
    Public Boot As Object
    Public BootProgress As Object
    Public Certificates As RedfishRef
    Public Description As String
    Public EthernetInterfaces As RedfishRef
    Public GraphicsControllers As RedfishRef
    Public HostName As String
    Public HostingRoles As List(Of String)
    Public Id As String
    Public IndicatorLed As String
    Public LastResetTime As String
    ''' <summary>
    ''' Reuses the root's Links type, which maps only Sessions, so any other link inside a system's
    ''' Links object is not kept.
    ''' </summary>
    Public Links As Links
    Public LogServices As RedfishRef
    Public Manufacturer As String
    Public Memory As RedfishRef
    Public MemorySummary As Object
    Public Model As String
    Public Name As String
    Public Oem As Object
    Public PartNumber As String
    Public PowerState As String
    Public ProcessorSummary As Object
    Public Processors As RedfishRef
    Public PCIeDevices As List(Of RedfishRef)
    Public PCIeFunctions As List(Of RedfishRef)
    Public Sku As String
    Public SecureBoot As RedfishRef
    Public SerialNumber As String
    Public SimpleStorage As RedfishRef
    Public Storage As RedfishRef
    Public SubModel As String
    Public SystemType As String
    Public TrustedModules As List(Of Object)
    Public UsbControllers As RedfishRef
    Public Uuid As String
    Public VirtualMedia As RedfishRef
    Public Status As Status
End Class

''' <summary>
''' Storage subsystem resource; Drives lists drive references as paths, while StorageControllers are
''' embedded objects parsed in full.
''' </summary>
Public Class Storage
    <JsonProperty(PropertyName:="@odata.id")>
    Public OdataId As String
    <JsonProperty(PropertyName:="@odata.type")>
    Public OdataType As String
    Public Controllers As RedfishRef
    Public Description As String
    Public Drives As List(Of RedfishRef)
    Public Id As String
    Public Identifiers As List(Of Identifier)
    Public Name As String
    Public Oem As Object
    Public StorageControllers As List(Of StorageController)
    Public Volumes As RedfishRef
    Public Status As Status
End Class

Public Class Identifier
    Public DurableName As String
    Public DurableNameFormat As String
End Class

Public Class StorageController
    <JsonProperty(PropertyName:="@odata.id")>
    Public OdataId As String
    Public Assembly As RedfishRef
    Public FirmwareVersion As String
    Public Manufacturer As String
    Public MemberId As String
    Public Model As String
    Public Name As String
    Public SpeedGbps As Double
    Public SupportedControllerProtocols As List(Of String)
    Public SupportedRAIDTypes As List(Of String)
    Public Status As Status
End Class

''' <summary>
''' Link to another resource; odataid is a path on the same host, which the client prefixes with
''' protocol and host before requesting it.
''' </summary>
Public Class RedfishRef
    <JsonProperty(PropertyName:="@odata.id")>
    Public odataid As String
End Class
''' <summary>
''' Link lists of a chassis; each entry is a reference path, not the linked resource itself.
''' </summary>
Public Class ChassisLinks
    Public ComputerSystems As List(Of RedfishRef)
    Public ManagedBy As List(Of RedfishRef)
    Public ManagersInChassis As List(Of RedfishRef)
End Class

Public Class ChassisLocation
    Public Placement As Placement
    Public PostalAddress As PostalAddress
End Class

Public Class Placement
    Public Rack As String
    Public RackOffset As Long
    Public RackOffsetUnits As String
    Public Row As String
End Class

Public Class PostalAddress
    Public City As String
    Public Country As String
    Public HouseNumber As Long
    Public Name As String
    Public PostalCode As Long
    Public Street As String
    Public Territory As String
End Class

''' <summary>
''' Health block shared by many resources; values are kept as the strings the service sends.
''' </summary>
Public Class Status
    Public Health As String
    Public HealthRollup As String
    Public State As String
End Class


''' <summary>
''' Result of DiscoverThermal; the lists are created up front, so a response without Fans,
''' Redundancy or Temperatures still yields empty lists rather than Nothing.
''' </summary>
Public Class Thermal
    <JsonProperty(PropertyName:="@odata.id")>
    Public OdataId As String
    <JsonProperty(PropertyName:="@odata.type")>
    Public OdataType As String
    Public Id As String
    Public Name As String
    Public Fans As New List(Of Fan)
    Public Redundancy As New List(Of Redundancy)
    Public Temperatures As New List(Of Temperature)
End Class

Public Class PCIeDevice
    <JsonProperty(PropertyName:="@odata.id")>
    Public OdataId As String
    Public AssetTag As String
    Public Description As String
    Public DeviceType As String
    Public FirmwareVersion As String
    Public ID As String
    Public Manufacturer As String
    Public Model As String
    Public Name As String
    Public PartNumber As String
    Public SKU As String
    Public SerialNumber As String
    Public Status As Status
End Class

''' <summary>
''' One fan entry of a thermal resource; readings are whole numbers in the units given by
''' ReadingUnits.
''' </summary>
Public Class Fan
    <JsonProperty(PropertyName:="@odata.id")>
    Public OdataId As String
    Public Name As String
    Public FanName As String
    Public LowerThresholdFatal As Long
    Public MaxReadingRange As Long
    Public MemberId As Long
    Public MinReadingRange As Long
    Public PhysicalContext As String
    Public Reading As Long
    Public ReadingUnits As String
    Public Redundancy As List(Of Object)
    Public RelatedItem As List(Of Object)
    Public PCIeFunction As RedfishRef
    Public Status As Status
End Class

Public Class Redundancy
    <JsonProperty(PropertyName:="@odata.id")>
    Public OdataId As String
    Public Name As String
    Public MaxNumSupported As Long
    Public MemberId As Long
    Public MinNumNeeded As Long
    Public Mode As String
    Public RedundancySet As List(Of Object)
    Public Status As Status
End Class

''' <summary>
''' One temperature entry; the threshold members default to 0 when the service omits them or sends
''' null, so 0 cannot be told apart from an absent threshold.
''' </summary>
Public Class Temperature
    <JsonProperty(PropertyName:="@odata.id")>
    Public OdataId As String
    Public Name As String
    Public MaxReadingRangeTemp As Long
    Public MemberId As Long
    Public MinReadingRangeTemp As Long
    Public PhysicalContext As String
    Public ReadingCelsius As Long
    Public RelatedItem As List(Of Object)
    Public SensorNumber As Long
    Public UpperThresholdCritical As Long
    Public UpperThresholdFatal As Long
    Public UpperThresholdNonCritical As Long
    Public LowerThresholdCritical As Long
    Public LowerThresholdFatal As Long
    Public LowerThresholdNonCritical As Long
    Public Status As Status
End Class

#End Region
