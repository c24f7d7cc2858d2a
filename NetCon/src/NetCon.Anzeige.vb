' Drives what the main form shows: it shrinks the layout to the number of interfaces, reads the
' selected adapter's IP settings through WMI and matches them against the profiles in
' Settings.xml, and handles the caption buttons, help, update checks and switching to DHCP.
' CurrentConfig fills oAdapters, which Button1_Click, CheckBox1_CheckedChanged and DHCP_Click then
' walk, so it has to run before them. DHCP_Click sets booDHCPClicked and a 500 ms PollTimer
' interval, and CurrentConfig keeps that interval until the adapter shows an address. Ausblenden
' stores the shrunk height in intHeight, which the collapse caption button restores.
Partial Friend Class NetCon
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Hides the option buttons beyond the interface count and moves the controls below them up by
    ''' the freed space. Positions change relative to the current layout, so running it a second
    ''' time would shift everything again.
    ''' </summary>
    Private Sub Ausblenden()
        ' Each case hides the buttons numbered above bytAnzahlInterface. For example, 3 hides
        ' Option4 to Option10, and a value of 10, or any value outside 1 to 9, hides none.
        Select Case bytAnzahlInterface
            Case 1
                Option10.Visible = False
                Option9.Visible = False
                Option8.Visible = False
                Option7.Visible = False
                Option6.Visible = False
                Option5.Visible = False
                Option4.Visible = False
                Option3.Visible = False
                Option2.Visible = False
            Case 2
                Option10.Visible = False
                Option9.Visible = False
                Option8.Visible = False
                Option7.Visible = False
                Option6.Visible = False
                Option5.Visible = False
                Option4.Visible = False
                Option3.Visible = False
            Case 3
                Option10.Visible = False
                Option9.Visible = False
                Option8.Visible = False
                Option7.Visible = False
                Option6.Visible = False
                Option5.Visible = False
                Option4.Visible = False
            Case 4
                Option10.Visible = False
                Option9.Visible = False
                Option8.Visible = False
                Option7.Visible = False
                Option6.Visible = False
                Option5.Visible = False
            Case 5
                Option10.Visible = False
                Option9.Visible = False
                Option8.Visible = False
                Option7.Visible = False
                Option6.Visible = False
            Case 6
                Option10.Visible = False
                Option9.Visible = False
                Option8.Visible = False
                Option7.Visible = False
            Case 7
                Option10.Visible = False
                Option9.Visible = False
                Option8.Visible = False
            Case 8
                Option10.Visible = False
                Option9.Visible = False
            Case 9
                Option10.Visible = False
        End Select
        ' Each hidden button frees 16 pixels. With 3 interfaces the offset is 16 * 7 = 112, and
        ' with 10 it is 0, which leaves the layout unchanged.
        bytVersatz = 16 * (10 - bytAnzahlInterface)
        ' For one interface, 16 * 9 = 144 is cut to 138, so that layout moves up six pixels less
        ' than the pattern gives.
        If bytVersatz = 144 Then bytVersatz = 138
        butHelp.Height -= bytVersatz
        Shape1.Top -= bytVersatz
        IPAdresse.Top -= bytVersatz
        Label1.Top -= bytVersatz
        Label2.Top -= bytVersatz
        Label3.Top -= bytVersatz
        Label4.Top -= bytVersatz
        Label5.Top -= bytVersatz
        Label6.Top -= bytVersatz
        Label7.Top -= bytVersatz
        Label8.Top -= bytVersatz
        Label9.Top -= bytVersatz
        Label10.Top -= bytVersatz
        Label12.Top -= bytVersatz
        Label13.Top -= bytVersatz
        Button1.Top -= bytVersatz
        CheckBox1.Top -= bytVersatz
        LinkLabel1.Top -= bytVersatz
        LinkLabel2.Top -= bytVersatz
        Maskenbox3.Top -= bytVersatz
        Panel1.Top -= bytVersatz
        Text13.Top -= bytVersatz
        Text14.Top -= bytVersatz
        Text15.Top -= bytVersatz
        Text16.Top -= bytVersatz
        Text17.Top -= bytVersatz
        Text18.Top -= bytVersatz
        Profil3.Top -= bytVersatz
        DHCP.Top -= bytVersatz
        TextBox1.Top -= bytVersatz
        TreeView1.Top -= bytVersatz
        Me.Height -= bytVersatz
        ' intHeight has to be read after the height change above, because it keeps the shrunk
        ' height for the collapse caption button to restore.
        intHeight = Me.Height
        booAusgeblendet = True
    End Sub

    Private Sub butHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles butHelp.Click
        ' The help file is opened from strCurDir through its default handler, so a missing file
        ' surfaces as an exception from Process.Start.
        Process.Start(strCurDir & "\NetCon.chm")
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles Button1.Click
        ' The manual check needs network availability, at least one adapter in oAdapters with a
        ' default gateway, and a ping reply within 1000 ms. Failing any of these shows resNoConn.
        ' oAdapters is whatever CurrentConfig read last.
        If My.Computer.Network.IsAvailable Then
            ' UpdateTimer is switched on before the checks and turned off again only when the ping
            ' fails.
            UpdateTimer.Enabled = True
            booKeinAdapter = True
            For Each oAdapter In oAdapters
                If oAdapter.defaultipgateway.ToString <> "" Then
                    booKeinAdapter = False
                End If
            Next
            If booKeinAdapter = False Then
                If My.Computer.Network.Ping("www.netconsite.example", 1000) Then
                    ' Navigate only starts the load, and the page arrives later in WebBrowser1.
                    WebBrowser1.Navigate(New System.Uri("http://www.netconsite.example/netcon/versions.txt"))
                Else
                    UpdateTimer.Enabled = False
                    MsgBox(resNoConn)
                End If
            Else
                MsgBox(resNoConn)
            End If
        Else
            MsgBox(resNoConn)
        End If
    End Sub

    Private Sub CaptionButtonPlus1_CaptionButtonClick(ByVal sender As Object, _
        ByVal e As TaltaFen.Components.CaptionButtonEventArgs) _
        Handles CaptionButtonPlus1.CaptionButtonClick

        ' Index 0 closes the program, 1 toggles always-on-top, 2 collapses or restores the form,
        ' and 3 hides it to the tray.
        Select Case e.Index
            Case 0
                ' The five IPError entries are summed, so any nonzero entry keeps the form open
                ' with strWrongAddr.
                bytIPError = 0
                For i = 0 To 4
                    bytIPError += IPError(i)
                Next i
                If bytIPError > 0 Then
                    MsgBox(strWrongAddr)
                Else
                    ' The Leave and DropDownClosed handlers are run by hand in this order, so each
                    ' field's pending edit is processed before End stops the program without
                    ' raising further events.
                    TextBox1_Leave(0, System.EventArgs.Empty)
                    Text13_Leave(0, System.EventArgs.Empty)
                    Text14_Leave(0, System.EventArgs.Empty)
                    Maskenbox3_DropDownClosed(0, System.EventArgs.Empty)
                    Text15_Leave(0, System.EventArgs.Empty)
                    Text16_Leave(0, System.EventArgs.Empty)
                    Text17_Leave(0, System.EventArgs.Empty)
                    Text18_Leave(0, System.EventArgs.Empty)
                    ' The tray icon is hidden first, because End ends the process without
                    ' disposing it.
                    NotifyIcon1.Visible = False
                    End
                End If
            Case 1
                If Not (Me.TopMost) Then
                    Me.TopMost = True
                    CaptionButton2.ImageIndex = 2
                Else
                    Me.TopMost = False
                    CaptionButton2.ImageIndex = 1
                End If
            Case 2
                ' Any height above 100 counts as expanded. Restoring uses intHeight from
                ' Ausblenden rather than a fixed value.
                If Me.Height > 100 Then
                    CaptionButton3.ImageIndex = 4
                    Me.Height = 27
                Else
                    CaptionButton3.ImageIndex = 3
                    Me.Height = intHeight
                End If
            Case 3
                Me.Hide()
                NotifyIcon1.Visible = True
        End Select
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, _
                    ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Turning auto-update on disables the manual button and runs the same check as
        ' Button1_Click, but silently: nothing is shown when the network, gateway or ping is
        ' missing.
        If CheckBox1.Checked = True Then
            Button1.Enabled = False
            xml.DocumentElement("Settings").SetAttribute("AutoUpdate", "true")
            UpdateTimer.Enabled = True
            booKeinAdapter = True
            If My.Computer.Network.IsAvailable Then
                For Each oAdapter In oAdapters
                    If oAdapter.defaultipgateway.ToString <> "" Then
                        booKeinAdapter = False
                    End If
                Next
                If booKeinAdapter = False Then
                    If My.Computer.Network.Ping("www.netconsite.example", 1000) Then
                        WebBrowser1.Navigate(New System.Uri("http://www.netconsite.example/netcon/versions.txt"))
                    Else
                        ' Only a failed ping stops UpdateTimer; without a network or a gateway it
                        ' stays enabled.
                        UpdateTimer.Enabled = False
                    End If
                End If
            End If
        Else
            xml.DocumentElement("Settings").SetAttribute("AutoUpdate", "false")
            UpdateTimer.Enabled = False
            Button1.Enabled = True
        End If
        ' The document is saved in both branches, so xml must already hold Settings.xml, which
        ' CurrentConfig loads.
        xml.Save(strCurDir & "\Settings.xml")
    End Sub

    ''' <summary>
    ''' Fills the labels with the selected adapter's state: Label1 is the IP, Label3 the mask,
    ''' Label6 the gateway, and Label8 and Label9 the DNS servers. It then puts a matching profile
    ''' in Label13 and its group in Label10, or a status text in Label10, and sets the tray menu
    ''' text from that.
    ''' </summary>
    Sub CurrentConfig()
        If My.Computer.Network.IsAvailable = False Then
            Label10.Text = strNoIPCon
            Label13.Text = ""
            Label1.Text = "none"
            Label3.Text = "none"
            Label6.Text = "none"
            Label8.Text = "none"
            Label9.Text = ""
            ' Without a network, oAdapters is not reloaded, so the other handlers keep walking the
            ' last collection read.
            PollTimer.Interval = 5000
        Else
            ' Laden der aktuellen IP-Einstellungen
            oAdapters = GetObject("winmgmts:").execquery _
            ("SELECT * FROM Win32_NetworkAdapterConfiguration WHERE IPEnabled = True")
            For Each oAdapter In oAdapters
                ' Only the adapter whose description equals strInterface is shown. When none
                ' matches, the labels keep their previous text.
                If oAdapter.description = strInterface Then
                    If oAdapter.DHCPEnabled = True Then
                        Label10.Text = "DHCP"
                        Label13.Text = ""
                        PollTimer.Interval = 5000
                    Else
                        Label10.Text = ""
                    End If
                    ' Only the first address is kept, as with the mask below: IPv6 addresses
                    ' follow the IPv4 one, and the profile comparison below takes one address.
                    Label1.Text = Split(Join(oAdapter.IPAddress), " ")(0)
                    Label3.Text = Join(oAdapter.IPSubnet)
                    If Label3.Text.Contains(" ") Then
                        mask = Split(Label3.Text, " ")
                        Label3.Text = mask(0)
                    End If
                    ' An empty gateway string means there is no default gateway. Exit For then
                    ' leaves the adapter loop without reading DNS, but the profile search below
                    ' still runs with Label6 set to none.
                    If oAdapter.DefaultIPGateway.ToString <> "" Then
                        Label6.Text = Split(Join(oAdapter.DefaultIPGateway), " ")(0)
                    Else
                        Label6.Text = "none"
                        Label8.Text = "none"
                        Label9.Text = ""
                        Exit For
                    End If
                    ' From here to the end of the procedure, errors are skipped instead of raised,
                    ' including those in the XML lookups below.
                    On Error Resume Next
                    ' Join throws on an empty list (DBNull); the cleared entry then shows none.
                    dnss(0) = ""
                    dnss = Split(Join(oAdapter.DNSServerSearchOrder), " ")
                    If dnss(0) = "" Then
                        Label8.Text = "none"
                        Label9.Text = ""
                        Exit For
                    Else
                        Label8.Text = dnss(0)
                        Label9.Text = ""
                        If dnss.GetUpperBound(0) = 1 Then Label9.Text = dnss(1)
                    End If
                End If
            Next
            ' Laden der aktuellen Config
            xml.Load(strCurDir & "\Settings.xml")
            ' Every group is scanned for its own number of profiles. The secondary DNS is not
            ' part of the comparison.
            For j = 1 To bytAnzahlGruppe
                ' The inner bound is read once at the start of each group's loop, from the profile
                ' count of group j.
                For k = 1 To xml.DocumentElement("Interfaces").ChildNodes(bytInterface - 1).ChildNodes _
                (1).ChildNodes(j - 1).ChildNodes(1).ChildNodes.Count
                    ' The lookup is by position. Under Interfaces, entry bytInterface-1 has its
                    ' groups in child 1. Each group has its name in child 0 and its profiles in
                    ' child 1. Each profile has its name in child 0, then the IP, mask, gateway
                    ' and DNS in children 1 to 4. Inserting any node, including an XML comment,
                    ' shifts these indices. And does not short-circuit, so all four lookups run
                    ' every time.
                    If Label1.Text = xml.DocumentElement("Interfaces").ChildNodes(bytInterface - 1).ChildNodes _
                    (1).ChildNodes(j - 1).ChildNodes(1).ChildNodes(k - 1).ChildNodes(1).ChildNodes(0).Value And _
                    Label3.Text = xml.DocumentElement("Interfaces").ChildNodes(bytInterface - 1).ChildNodes _
                    (1).ChildNodes(j - 1).ChildNodes(1).ChildNodes(k - 1).ChildNodes(2).ChildNodes(0).Value And _
                    Label6.Text = xml.DocumentElement("Interfaces").ChildNodes(bytInterface - 1).ChildNodes _
                    (1).ChildNodes(j - 1).ChildNodes(1).ChildNodes(k - 1).ChildNodes(3).ChildNodes(0).Value And _
                    Label8.Text = xml.DocumentElement("Interfaces").ChildNodes(bytInterface - 1).ChildNodes _
                    (1).ChildNodes(j - 1).ChildNodes(1).ChildNodes(k - 1).ChildNodes(4).ChildNodes(0).Value Then
                        ' On a match the group name replaces Label10, even when it read DHCP. The
                        ' GoTo then skips the status checks below, so booDHCPClicked is not reset.
                        Label10.Text = xml.DocumentElement("Interfaces").ChildNodes(bytInterface - 1).ChildNodes _
                        (1).ChildNodes(j - 1).ChildNodes(0).Value
                        Label13.Text = xml.DocumentElement("Interfaces").ChildNodes(bytInterface - 1).ChildNodes _
                        (1).ChildNodes(j - 1).ChildNodes(1).ChildNodes(k - 1).ChildNodes(0).Value
                        PollTimer.Interval = 5000
                        GoTo ProfilMenue
                    End If
                Next k
            Next j
            If Label1.Text = "0.0.0.0" And booDHCPClicked = True Then
                Label10.Text = resWaitDHCP
                Label13.Text = ""
                Label1.Text = "none"
                Label3.Text = "none"
                Label6.Text = "none"
                Label8.Text = "none"
                Label9.Text = ""
            Else
                ' Any other outcome clears the flag, so the wait text lasts only until the first
                ' call that sees a real address or none.
                booDHCPClicked = False
                If Label1.Text = "0.0.0.0" Then
                    Label10.Text = strNoIPCon
                    Label13.Text = ""
                    Label1.Text = "none"
                    Label3.Text = "none"
                    Label6.Text = "none"
                    Label8.Text = "none"
                    Label9.Text = ""
                    PollTimer.Interval = 5000
                Else
                    ' An unmatched static address shows strNoProf, while an unmatched DHCP address
                    ' keeps the DHCP text.
                    If Label10.Text <> "DHCP" Then
                        Label10.Text = strNoProf
                        Label13.Text = ""
                        PollTimer.Interval = 5000
                    End If
                End If
            End If
ProfilMenue:
            ' Status texts go into the tray menu unchanged. A matched profile is shown as strProf,
            ' then group and profile in quotes joined by " - ", then strAktiv; for example, group
            ' Home with profile Office gives "Home - Office" in quotes between them.
            If Label10.Text <> "DHCP" And Label10.Text <> strNoProf And _
            Label10.Text <> strNoIPCon And Label10.Text <> resWaitDHCP Then
                ProfilToolStripMenuItem.Text = strProf & """" & Label10.Text & " - " _
                & Label13.Text & """" & strAktiv
            Else
                ProfilToolStripMenuItem.Text = Label10.Text
            End If
        End If
    End Sub

    Private Sub DHCP_Click(ByVal eventSender As Object, ByVal eventArgs _
            As System.EventArgs) Handles DHCP.Click
        For Each oAdapter In oAdapters
            If oAdapter.description = strInterface Then
                ' A DHCP adapter only has its lease released and renewed. A static one is switched
                ' to DHCP, and its DNS search order is set without a server list.
                If oAdapter.DHCPenabled = True Then
                    oAdapter.ReleaseDHCPLease
                    oAdapter.RenewDHCPLease
                Else
                    oAdapter.enableDHCP
                    oAdapter.setDNSServerSearchOrder
                End If
            End If
        Next
        ' The flag and the 500 ms interval let CurrentConfig show the wait text and keep the fast
        ' interval until the adapter reports an address.
        booDHCPClicked = True
        PollTimer.Interval = 500
    End Sub

    Private Sub DHCPToolStripMenuItem_Click(ByVal sender As Object, _
                ByVal e As System.EventArgs) Handles DHCPToolStripMenuItem.Click
        ' The menu entry reuses the button handler, so both act on the same adapter and set the
        ' same flag.
        DHCP_Click(0, System.EventArgs.Empty)
    End Sub
End Class
