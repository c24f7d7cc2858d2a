Imports System.Drawing

''' <summary>
''' What the NetCon window does, each through the form's own controls.
''' </summary>
Public Class BedienungTests

    ''' <summary>
    ''' Reads one field of a profile in the first group of the first interface from Settings.xml, so
    ''' an assert sees what was saved rather than what the form shows. XPath positions start at 1,
    ''' so Profilwert(2, "IP") is the second profile, which the form addresses as ChildNodes(1).
    ''' </summary>
    Private Shared Function Profilwert(ByVal profil As Integer, ByVal feld As String) As String
        Return Xml("Settings.xml").SelectSingleNode("//Interface[1]//Gruppe[1]//Profil[" & profil & "]/" & feld).InnerText
    End Function

    ''' <summary>
    ''' Finds an adapter in Adapters.xml by its Description attribute; with no match
    ''' SelectSingleNode returns Nothing, and a following member access throws.
    ''' </summary>
    Private Shared Function Adapter(ByVal name As String) As Xml.XmlElement
        Return Xml("Adapters.xml").SelectSingleNode("//Adapter[@Description='" & name & "']")
    End Function

    <Fact>
    Public Sub AdapterWahlZeigtDessenKonfiguration()
        Dim form = Starten()
        Try
            ' The condition is passed as a function, so it is evaluated inside Warten rather than
            ' once here. At start eth0 matches no profile, hence Kein Profil.
            Assert.True(Warten(Function() form.Label1.Text = "192.0.2.10" AndAlso form.Label10.Text = "Kein Profil"))
            ' eth0's mask, gateway and DNS in the test data, where the DNS server equals the
            ' gateway.
            Assert.Equal({"255.255.255.0", "192.0.2.1", "192.0.2.1"}, {form.Label3.Text, form.Label6.Text, form.Label8.Text})
            ' The asserts below read the labels without waiting, so the switch to wlan0 must
            ' finish inside the Checked setter.
            form.Option2.Checked = True
            Assert.Equal("wlan0", form.SchnittstelleToolStripMenuItem.Text)
            Assert.Equal("198.51.100.20", form.Label1.Text)
            Assert.Equal("DHCP", form.Label10.Text)
            Assert.Equal("DHCP", form.ProfilToolStripMenuItem.Text)
            ' wlan0 has no DNS server; eth0's must not stay.
            Assert.Equal("none", form.Label8.Text)
            ' Without a gateway the DNS lookup is skipped.
            form.Option3.Checked = True
            Assert.Equal({"203.0.113.7", "none", "none"}, {form.Label1.Text, form.Label6.Text, form.Label8.Text})
        Finally
            Beenden(form)
        End Try
    End Sub

    <Fact>
    Public Sub ProfilBearbeitenPrueftUndSpeichertAdressen()
        Dim form = Starten()
        Try
            ' Profile nodes are counted from 0, so Nodes(1) is Profil 2.
            Klicken(form.TreeView1.Nodes(0).Nodes(1))
            Assert.Equal("Profil 2", form.Text13.Text)
            form.Text14.Focus()
            ' Clicking a field that shows its hint empties it for typing.
            Ausloesen(form.Text14, "OnClick", EventArgs.Empty)
            Assert.Equal("", form.Text14.Text)
            ' 300 exceeds 255, so the address fails: the field turns red and the file keeps none.
            Eingeben(form.Text14, "192.0.2.300", form.Text16)
            Assert.Equal(Color.Red, form.Text14.ForeColor)
            Assert.Equal("none", Profilwert(2, "IP"))
            ' Closing is refused while an address is wrong.
            Assert.Equal("Mindestens eine Adresse ist ungültig. Bitte korrigieren Sie sie vor dem Schließen.",
                         Meldung(Sub() form.ToolStripMenuItem3.PerformClick()))
            Eingeben(form.Text14, "192.0.2.77", form.Text16)
            Assert.Equal("192.0.2.77", Profilwert(2, "IP"))
            ' An emptied field is stored as none, and the box shows the gateway hint again.
            Eingeben(form.Text16, "", form.Text13)
            Assert.Equal(("none", "Standardgateway"), (Profilwert(2, "GW"), form.Text16.Text))
            form.Maskenbox3.SelectedItem = "255.255.0.0"
            ' The mask is taken when the drop-down closes, and it goes into both Text15 and the
            ' file.
            Ausloesen(form.Maskenbox3, "OnDropDownClosed", EventArgs.Empty)
            Assert.Equal(("255.255.0.0", "255.255.0.0"), (form.Text15.Text, Profilwert(2, "Mask")))
            Eingeben(form.Text13, "Büro", form.Text16)
            Assert.Equal("Büro", form.TreeView1.Nodes(0).Nodes(1).Text)
            ' The activate caption is the quoted group and profile name followed by the German
            ' resource text.
            Assert.Equal("""Gruppe 1 - Büro"" aktivieren", form.Profil3.Text)
        Finally
            Beenden(form)
        End Try
    End Sub

    <Fact>
    Public Sub ProfilAktivierenSetztAdapterUndZeigtEsAlsAktiv()
        Dim form = Starten()
        Try
            ' Profil 1, selected at start, gets a complete static configuration.
            Eingeben(form.Text14, "192.0.2.99", form.Text15)
            Eingeben(form.Text15, "255.255.255.0", form.Text16)
            Eingeben(form.Text16, "192.0.2.1", form.Text17)
            Eingeben(form.Text17, "192.0.2.53", form.Text13)
            ' Activation writes the four values into eth0's entry in Adapters.xml.
            form.Profil3.PerformClick()
            Dim eth0 = Adapter("eth0")
            Assert.Equal({"192.0.2.99", "255.255.255.0", "192.0.2.1", "192.0.2.53"},
                         {eth0("IPAddress").InnerText, eth0("IPSubnet").InnerText, eth0("DefaultIPGateway").InnerText, eth0("DNSServerSearchOrder").InnerText})
            ' Once eth0 carries those values it matches Gruppe 1 and Profil 1, so Label10 and
            ' Label13 name them.
            Assert.True(Warten(Function() form.Label10.Text = "Gruppe 1" AndAlso form.Label13.Text = "Profil 1"))
            Assert.Equal("Profil ""Gruppe 1 - Profil 1"" aktiv", form.ProfilToolStripMenuItem.Text)
        Finally
            Beenden(form)
        End Try
    End Sub

    <Fact>
    Public Sub AktivesProfilInGruppenVerschiedenerGroesse()
        Dim form = Starten()
        Try
            ' Setting Checked to the value it already has raises no change, so Option1 is cleared
            ' first to make eth0 be read again.
            Dim eth0Waehlen = Sub()
                                  form.Option1.Checked = False
                                  form.Option1.Checked = True
                              End Sub
            ' The new group goes after Gruppe 1, with three profiles holding none in every field.
            form.GruppeEinfügenToolStripMenuItem.PerformClick()
            Klicken(form.TreeView1.Nodes(0).Nodes(2))
            form.ProfilKlonenToolStripMenuItem.PerformClick()
            ' Gruppe 1, selected, holds four profiles and Neue Gruppe three; eth0 matches none.
            eth0Waehlen()
            Assert.Equal("Kein Profil", form.Label10.Text)
            ' Neue Gruppe gets five profiles, and eth0's configuration goes into the fifth.
            Klicken(form.TreeView1.Nodes(1))
            ' Nodes(2) of Neue Gruppe is Profil 3, and each clone keeps that name, so the match
            ' below reports Profil 3 although it is the fifth profile.
            Klicken(form.TreeView1.Nodes(1).Nodes(2))
            form.ProfilKlonenToolStripMenuItem.PerformClick()
            form.ProfilKlonenToolStripMenuItem.PerformClick()
            ' These are eth0's values from the test data, with the DNS equal to the gateway.
            Eingeben(form.Text14, "192.0.2.10", form.Text15)
            Eingeben(form.Text15, "255.255.255.0", form.Text16)
            Eingeben(form.Text16, "192.0.2.1", form.Text17)
            Eingeben(form.Text17, "192.0.2.1", form.Text13)
            eth0Waehlen()
            Assert.Equal(("Neue Gruppe", "Profil 3"), (form.Label10.Text, form.Label13.Text))
        Finally
            Beenden(form)
        End Try
    End Sub

    <Fact>
    Public Sub DhcpSchaltetStatischenAdapterUm()
        Dim form = Starten()
        Try
            form.DHCP.PerformClick()
            ' In the test data, switching eth0 to DHCP sets DHCPEnabled to True and yields
            ' 192.0.2.50.
            Assert.Equal(("True", "192.0.2.50"), (Adapter("eth0").GetAttribute("DHCPEnabled"), Adapter("eth0")("IPAddress").InnerText))
            Assert.True(Warten(Function() form.Label10.Text = "DHCP" AndAlso form.Label1.Text = "192.0.2.50"))
            ' usb0 is static and matches no profile; eth0's DHCP label must not stay.
            form.Option3.Checked = True
            Assert.Equal(("Kein Profil", "Kein Profil"), (form.Label10.Text, form.ProfilToolStripMenuItem.Text))
        Finally
            Beenden(form)
        End Try
    End Sub

    <Fact>
    Public Sub ProfileEinfuegenKlonenLoeschen()
        Dim form = Starten()
        Try
            ' Names of the first group's profiles in file order.
            Dim profile = Function() Namen("//Interface[1]//Gruppe[1]//Profil")
            ' Profil 1 is selected at start, so the new profile goes in right after it and becomes
            ' the selection.
            form.ProfilEinfügenToolStripMenuItem.PerformClick()
            Assert.Equal({"Profil 1", "Neues Profil", "Profil 2", "Profil 3"}, profile())
            Assert.Equal("Neues Profil", form.Text13.Text)
            ' Position 3 is Profil 3; its clone is added after it under the same name.
            Klicken(form.TreeView1.Nodes(0).Nodes(3))
            form.ProfilKlonenToolStripMenuItem.PerformClick()
            Assert.Equal({"Profil 1", "Neues Profil", "Profil 2", "Profil 3", "Profil 3"}, profile())
            Assert.Equal(5, form.TreeView1.Nodes(0).Nodes.Count)
            Klicken(form.TreeView1.Nodes(0).Nodes(1))
            ' Deletes Neues Profil at position 2; the selection moves back to position 1.
            form.LöschenToolStripMenuItem.PerformClick()
            Assert.Equal({"Profil 1", "Profil 2", "Profil 3", "Profil 3"}, profile())
            ' Four profiles remain, and each click removes the selected one: position 1 goes, 0 is
            ' raised to 1, so three clicks leave one.
            For i = 1 To 3
                form.LöschenToolStripMenuItem.PerformClick()
            Next
            Assert.Equal(1, profile().Length)
            ' A further deletion is refused with a message, and the file keeps its single profile.
            Assert.Equal("Das letzte Profil einer Gruppe kann nicht gelöscht werden.", Meldung(Sub() form.LöschenToolStripMenuItem.PerformClick()))
            Assert.Equal(1, profile().Length)
        Finally
            Beenden(form)
        End Try
    End Sub

    <Fact>
    Public Sub GruppenEinfuegenUndLoeschen()
        Dim form = Starten()
        Try
            Dim gruppen = Function() Namen("//Interface[1]//Gruppe")
            ' Gruppe 1 gets a fourth profile, which stays selected.
            Klicken(form.TreeView1.Nodes(0).Nodes(2))
            form.ProfilKlonenToolStripMenuItem.PerformClick()
            ' GruppeEinfügen leaves bytGruppe at 1, so the deletion below removes Gruppe 1 and not
            ' the new group.
            form.GruppeEinfügenToolStripMenuItem.PerformClick()
            Assert.Equal({"Gruppe 1", "Neue Gruppe"}, gruppen())
            Assert.Equal("Neue Gruppe", form.TreeView1.Nodes(1).Text)
            Assert.Equal(3, Xml("Settings.xml").SelectNodes("//Interface[1]//Gruppe[2]//Profil").Count)
            ' The group position drops to 0, which is raised to 1, and the profile position is
            ' reset to 1, so the fourth-profile selection does not carry over into a group of
            ' three.
            form.GruppeLöschenToolStripMenuItem.PerformClick()
            Assert.Equal({"Neue Gruppe"}, gruppen())
            ' Neue Gruppe has three profiles; the selection goes to its first.
            Assert.Equal("Profil 1", form.Text13.Text)
            Assert.Equal("Die letzte Gruppe kann nicht gelöscht werden.", Meldung(Sub() form.GruppeLöschenToolStripMenuItem.PerformClick()))
            Assert.Equal({"Neue Gruppe"}, gruppen())
        Finally
            Beenden(form)
        End Try
    End Sub

    <Fact>
    Public Sub EnglischBeschriftetUmUndSpeichertEs()
        Dim form = Starten()
        Try
            ' Every field is stored as none, so Text14 and Text18 show the English hint texts.
            form.RadioButton2.Checked = True
            Assert.Equal(("Network adapter:", "Use DHCP", "IP address", "2nd DNS server"), (form.Label11.Text, form.DHCP.Text, form.Text14.Text, form.Text18.Text))
            Assert.Equal("""Gruppe 1 - Profil 1"" activate", form.Profil3.Text)
            ' The language choice is written to the Sprache attribute at once.
            Assert.Equal("english", Xml("Settings.xml").SelectSingleNode("//Settings/@Sprache").Value)
            form.RadioButton1.Checked = True
            Assert.Equal(("Netzwerkkarte:", "deutsch"), (form.Label11.Text, Xml("Settings.xml").SelectSingleNode("//Settings/@Sprache").Value))
        Finally
            Beenden(form)
        End Try
    End Sub

    <Fact>
    Public Sub UpdatePruefungOhneGatewayMeldetKeineVerbindung()
        ' Every DefaultIPGateway element is removed from the three-adapter data, so no adapter has
        ' a gateway.
        Dim form = Starten(DreiAdapter.Replace("<DefaultIPGateway>192.0.2.1</DefaultIPGateway>", "").Replace("<DefaultIPGateway>198.51.100.1</DefaultIPGateway>", "") _
                             .Replace("<DefaultIPGateway>fe80::1</DefaultIPGateway>", ""))
        Try
            Assert.False(form.Button1.Enabled)
            form.CheckBox1.Checked = False
            Assert.Equal("false", Xml("Settings.xml").SelectSingleNode("//Settings/@AutoUpdate").Value)
            Assert.Equal("Keine Verbindung zum Update-Server.", Meldung(Sub() form.Button1.PerformClick()))
        Finally
            Beenden(form)
        End Try
    End Sub

    <Fact>
    Public Sub TitelknoepfeUndInfobereich()
        Dim form = Starten()
        Try
            ' Kept so the second collapse click can be checked against the original height.
            Dim hoehe As Integer = form.Height
            Titelknopf(form, 1)
            Assert.True(form.TopMost)
            Assert.Equal(2, form.CaptionButton2.ImageIndex)
            Titelknopf(form, 2)
            ' Collapsed, the form is 27 pixels high.
            Assert.Equal(27, form.Height)
            Titelknopf(form, 2)
            Assert.Equal(hoehe, form.Height)
            Titelknopf(form, 3)
            ' Hidden to the notification area; ToolStripMenuItem1 brings the form back and hides
            ' the icon.
            Assert.False(form.Visible)
            Assert.True(form.NotifyIcon1.Visible)
            form.ToolStripMenuItem1.PerformClick()
            Assert.True(form.Visible)
            Assert.False(form.NotifyIcon1.Visible)
        Finally
            Beenden(form)
        End Try
    End Sub

End Class
