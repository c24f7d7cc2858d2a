' Stand-in for WMI (the "winmgmts:" moniker and Win32_NetworkAdapterConfiguration), which Mono
' lacks: its GetObject with a moniker always throws. This module lies in NetCon's root namespace,
' so NetCon's unqualified GetObject calls reach it before Interaction.GetObject. The adapters are
' kept in Adapters.xml beside NetCon.exe; a missing file is filled from this machine's own network
' interfaces. Every method that changes an adapter saves the file. The DHCP lease is plain:
' releasing leaves 0.0.0.0, enabling DHCP or renewing gives the adapter its Lease address.
Imports System.IO
Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Xml

Module Wmi

    ''' <summary>
    ''' "winmgmts:" gives the WMI stand-in; any other name goes to Interaction.GetObject.
    ''' </summary>
    Function GetObject(ByVal PathName As String) As Object
        If PathName = "winmgmts:" Then
            Return New WmiDienst(Path.Combine(Application.StartupPath, "Adapters.xml"))
        End If
        Return Interaction.GetObject(PathName)
    End Function

End Module

Friend Class WmiDienst

    Private ReadOnly strDatei As String

    Friend Sub New(ByVal datei As String)
        strDatei = datei
    End Sub

    ''' <summary>
    ''' Evaluates "SELECT * FROM class [WHERE property = value]". Only Win32_NetworkAdapterConfiguration
    ''' has instances here.
    ''' </summary>
    Public Function ExecQuery(ByVal wql As String) As List(Of WmiAdapter)
        ' The value must be a bare word; real WQL quotes string values, as in Description =
        ' 'eth0', which this pattern rejects with an ArgumentException.
        Dim treffer As Match = Regex.Match(wql, "^\s*SELECT\s+\*\s+FROM\s+(\w+)(?:\s+WHERE\s+(\w+)\s*=\s*(\w+))?\s*$", RegexOptions.IgnoreCase)
        If Not treffer.Success Then Throw New ArgumentException("Invalid query: " & wql)
        Dim ergebnis As New List(Of WmiAdapter)
        ' Any other class gives an empty list here, whereas real WMI returns that class's
        ' instances.
        If String.Compare(treffer.Groups(1).Value, "Win32_NetworkAdapterConfiguration", True) <> 0 Then Return ergebnis
        Dim xml As New XmlDocument
        If Not File.Exists(strDatei) Then AusDiesemRechner(strDatei)
        xml.Load(strDatei)
        For Each element As XmlElement In xml.DocumentElement.SelectNodes("Adapter")
            If Not treffer.Groups(2).Success OrElse _
                String.Compare(element.GetAttribute(treffer.Groups(2).Value), treffer.Groups(3).Value, True) = 0 Then
                ergebnis.Add(New WmiAdapter(element, strDatei))
            End If
        Next
        Return ergebnis
    End Function

    ''' <summary>
    ''' Writes the interfaces of this machine that have an IPv4 address.
    ''' </summary>
    Private Shared Sub AusDiesemRechner(ByVal datei As String)
        Dim xml As New XmlDocument
        xml.LoadXml("<Adapters/>")
        For Each schnittstelle As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            If schnittstelle.NetworkInterfaceType = NetworkInterfaceType.Loopback Then Continue For
            Dim eigenschaften As IPInterfaceProperties = schnittstelle.GetIPProperties()
            Dim element As XmlElement = xml.CreateElement("Adapter")
            Dim dhcp As Boolean = False
            Try
                dhcp = eigenschaften.GetIPv4Properties().IsDhcpEnabled
            Catch
            End Try
            element.SetAttribute("Description", schnittstelle.Description)
            element.SetAttribute("IPEnabled", "True")
            element.SetAttribute("DHCPEnabled", dhcp.ToString())
            For Each adresse As UnicastIPAddressInformation In eigenschaften.UnicastAddresses
                If adresse.Address.AddressFamily = AddressFamily.InterNetwork Then
                    Wert(element, "IPAddress", adresse.Address.ToString())
                    Wert(element, "IPSubnet", If(adresse.IPv4Mask Is Nothing, "255.255.255.0", adresse.IPv4Mask.ToString()))
                    element.SetAttribute("Lease", adresse.Address.ToString())
                End If
            Next
            For Each gateway As GatewayIPAddressInformation In eigenschaften.GatewayAddresses
                If gateway.Address.AddressFamily = AddressFamily.InterNetwork Then Wert(element, "DefaultIPGateway", gateway.Address.ToString())
            Next
            For Each dns As System.Net.IPAddress In eigenschaften.DnsAddresses
                If dns.AddressFamily = AddressFamily.InterNetwork Then Wert(element, "DNSServerSearchOrder", dns.ToString())
            Next
            If element("IPAddress") IsNot Nothing Then xml.DocumentElement.AppendChild(element)
        Next
        xml.Save(datei)
    End Sub

    Friend Shared Sub Wert(ByVal element As XmlElement, ByVal name As String, ByVal inhalt As String)
        element.AppendChild(element.OwnerDocument.CreateElement(name)).InnerText = inhalt
    End Sub

End Class

''' <summary>
''' One Win32_NetworkAdapterConfiguration instance. The list properties are String arrays, or
''' DBNull.Value when empty, as WMI gives them.
''' </summary>
Friend Class WmiAdapter

    Private ReadOnly xmlAdapter As XmlElement
    Private ReadOnly strDatei As String

    Friend Sub New(ByVal element As XmlElement, ByVal datei As String)
        xmlAdapter = element
        strDatei = datei
    End Sub

    Public ReadOnly Property Description() As String
        Get
            Return xmlAdapter.GetAttribute("Description")
        End Get
    End Property

    Public ReadOnly Property DHCPEnabled() As Boolean
        Get
            Return String.Compare(xmlAdapter.GetAttribute("DHCPEnabled"), "True", True) = 0
        End Get
    End Property

    Public ReadOnly Property IPAddress() As Object
        Get
            Return Liste("IPAddress")
        End Get
    End Property

    Public ReadOnly Property IPSubnet() As Object
        Get
            Return Liste("IPSubnet")
        End Get
    End Property

    Public ReadOnly Property DefaultIPGateway() As Object
        Get
            Return Liste("DefaultIPGateway")
        End Get
    End Property

    Public ReadOnly Property DNSServerSearchOrder() As Object
        Get
            Return Liste("DNSServerSearchOrder")
        End Get
    End Property

    ''' <summary>
    ''' The addresses are stored unchecked and 0 is always returned; real WMI validates them and
    ''' reports failures through nonzero return codes.
    ''' </summary>
    Public Function EnableStatic(ByVal IPAddress As String(), ByVal SubnetMask As String()) As Integer
        Setzen("IPAddress", IPAddress)
        Setzen("IPSubnet", SubnetMask)
        xmlAdapter.SetAttribute("DHCPEnabled", "False")
        Return Speichern()
    End Function

    Public Function SetGateways(ByVal DefaultIPGateway As String()) As Integer
        Setzen("DefaultIPGateway", DefaultIPGateway)
        Return Speichern()
    End Function

    Public Function SetDNSServerSearchOrder(Optional ByVal DNSServerSearchOrder As String() = Nothing) As Integer
        Setzen("DNSServerSearchOrder", DNSServerSearchOrder)
        Return Speichern()
    End Function

    Public Function EnableDHCP() As Integer
        xmlAdapter.SetAttribute("DHCPEnabled", "True")
        Return RenewDHCPLease()
    End Function

    Public Function ReleaseDHCPLease() As Integer
        Setzen("IPAddress", New String() {"0.0.0.0"})
        Return Speichern()
    End Function

    ''' <summary>
    ''' Renews whether or not DHCPEnabled is set; real WMI reports an error code for an adapter
    ''' without DHCP.
    ''' </summary>
    Public Function RenewDHCPLease() As Integer
        Setzen("IPAddress", New String() {xmlAdapter.GetAttribute("Lease")})
        Return Speichern()
    End Function

    Private Function Liste(ByVal name As String) As Object
        Dim werte As New List(Of String)
        For Each element As XmlElement In xmlAdapter.SelectNodes(name)
            werte.Add(element.InnerText)
        Next
        If werte.Count = 0 Then Return DBNull.Value
        Return werte.ToArray()
    End Function

    Private Sub Setzen(ByVal name As String, ByVal werte As String())
        Dim alte As XmlNodeList = xmlAdapter.SelectNodes(name)
        For i As Integer = alte.Count - 1 To 0 Step -1
            xmlAdapter.RemoveChild(alte(i))
        Next
        If werte Is Nothing Then Exit Sub
        For Each wert As String In werte
            WmiDienst.Wert(xmlAdapter, name, wert)
        Next
    End Sub

    Private Function Speichern() As Integer
        ' The whole document, with every adapter, is saved; a failed save throws here instead of
        ' returning a WMI error code.
        xmlAdapter.OwnerDocument.Save(strDatei)
        Return 0
    End Function

End Class
