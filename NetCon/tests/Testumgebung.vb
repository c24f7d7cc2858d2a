Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Xml

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the real NetCon form on Adapters.xml for the WMI stand-in. The program's folder is
''' Application.StartupPath, which under vstest is the test host's folder.
''' </summary>
Module Testumgebung

    ''' <summary>
    ''' eth0 has IPv6 beside IPv4, as WMI lists it: the IPv4 entry first.
    ''' </summary>
    Public Const DreiAdapter As String = "<Adapters>" &
        "<Adapter Description=""eth0"" IPEnabled=""True"" DHCPEnabled=""False"" Lease=""192.0.2.50""><IPAddress>192.0.2.10</IPAddress><IPAddress>fe80::10</IPAddress>" &
        "<IPSubnet>255.255.255.0</IPSubnet><IPSubnet>64</IPSubnet><DefaultIPGateway>192.0.2.1</DefaultIPGateway><DefaultIPGateway>fe80::1</DefaultIPGateway>" &
        "<DNSServerSearchOrder>192.0.2.1</DNSServerSearchOrder></Adapter>" &
        "<Adapter Description=""wlan0"" IPEnabled=""True"" DHCPEnabled=""True"" Lease=""198.51.100.20""><IPAddress>198.51.100.20</IPAddress>" &
        "<IPSubnet>255.255.255.0</IPSubnet><DefaultIPGateway>198.51.100.1</DefaultIPGateway></Adapter>" &
        "<Adapter Description=""usb0"" IPEnabled=""True"" DHCPEnabled=""False"" Lease=""203.0.113.7""><IPAddress>203.0.113.7</IPAddress>" &
        "<IPSubnet>255.255.255.0</IPSubnet></Adapter></Adapters>"

    <DllImport("user32.dll")>
    Private Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    End Function

    Function Datei(ByVal name As String) As String
        Return Path.Combine(Application.StartupPath, name)
    End Function

    ''' <summary>
    ''' A fresh start without Settings.xml on the given adapters.
    ''' </summary>
    Function Starten(Optional ByVal adapter As String = DreiAdapter) As Global.NetCon.NetCon
        File.Delete(Datei("Settings.xml"))
        File.WriteAllText(Datei("Adapters.xml"), adapter)
        Dim form As New Global.NetCon.NetCon
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    Sub Beenden(ByVal form As Global.NetCon.NetCon)
        form.NotifyIcon1.Visible = False
        form.Dispose()
        File.Delete(Datei("Settings.xml"))
        File.Delete(Datei("Adapters.xml"))
    End Sub

    ''' <summary>
    ''' Lets the message loop run (PollTimer) until the condition holds, five seconds at most.
    ''' </summary>
    Function Warten(ByVal bedingung As Func(Of Boolean)) As Boolean
        Dim ende As Date = Now.AddSeconds(5)
        Do Until bedingung() OrElse Now > ende
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return bedingung()
    End Function

    Function Xml(ByVal name As String) As XmlDocument
        Dim dokument As New XmlDocument
        dokument.Load(Datei(name))
        Return dokument
    End Function

    ''' <summary>
    ''' The names (first text child) of the Settings.xml nodes at the XPath.
    ''' </summary>
    Function Namen(ByVal xpath As String) As String()
        Return (From n As XmlNode In Xml("Settings.xml").SelectNodes(xpath) Select n.FirstChild.Value).ToArray()
    End Function

    ''' <summary>
    ''' Runs the action and closes the message box it shows; returns that box's text, or Nothing.
    ''' </summary>
    Function Meldung(ByVal aktion As Action) As String
        Dim text As String = Nothing
        Dim zeitgeber As New Timer With {.Interval = 100}
        AddHandler zeitgeber.Tick, Sub()
                                       For Each box As Form In Application.OpenForms
                                           If Not TypeOf box Is Global.NetCon.NetCon Then
                                               text = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)
                                               box.Close()
                                               Exit For
                                           End If
                                       Next
                                   End Sub
        zeitgeber.Start()
        aktion()
        zeitgeber.Dispose()
        Return text
    End Function

    ''' <summary>
    ''' Raises a control's event through its own On... method, as the control does on user input.
    ''' </summary>
    Sub Ausloesen(ByVal steuerelement As Control, ByVal methode As String, ByVal e As EventArgs)
        steuerelement.GetType().GetMethod(methode, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(steuerelement, {e})
    End Sub

    Sub Klicken(ByVal knoten As TreeNode)
        Ausloesen(knoten.TreeView, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(knoten, MouseButtons.Left, 1, 0, 0))
    End Sub

    ''' <summary>
    ''' Types into a field and moves the focus on, so that its Leave handler runs.
    ''' </summary>
    Sub Eingeben(ByVal feld As TextBox, ByVal wert As String, ByVal weiter As Control)
        feld.Focus()
        Application.DoEvents()
        feld.Text = wert
        weiter.Focus()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Presses and releases caption button index of the form through the Win32 messages, found by
    ''' scanning the caption from the right for points the buttons claim.
    ''' </summary>
    Sub Titelknopf(ByVal form As Form, ByVal index As Integer)
        Dim y As Integer = form.Top + 10
        Dim gefunden As Integer = -1
        Dim drin As Boolean = False
        For x As Integer = form.Right - 1 To form.Left Step -1
            Dim lParam As Integer = (y << 16) Or x
            Dim beansprucht As Boolean = SendMessage(form.Handle, &H84, 0, lParam) = 18
            If beansprucht AndAlso Not drin Then gefunden += 1
            drin = beansprucht
            If beansprucht AndAlso gefunden = index Then
                SendMessage(form.Handle, &HA1, 18, lParam)
                SendMessage(form.Handle, &H202, 0, ((y - form.Top) << 16) Or (x - form.Left))
                Application.DoEvents()
                Exit Sub
            End If
        Next
        Throw New InvalidOperationException("caption button " & index & " not found")
    End Sub

End Module
