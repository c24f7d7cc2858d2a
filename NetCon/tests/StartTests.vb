Imports System.IO

''' <summary>
''' Checks NetCon's start-up against the three-adapter file from Testumgebung: a fresh start must
''' write default settings and show one option per adapter, a start whose Settings.xml cannot be
''' read must leave that file as it was, and a second launch must reach the running instance. Each
''' test tears down in Finally through Beenden, which hides the tray icon and deletes both XML
''' files, so the next test starts without leftovers; the tests share those files, which is why
''' parallel runs are disabled.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub FrischerStartSchreibtStandardUndZeigtDreiAdapter()
        ' This form is never shown, so its height is the baseline for the shrink checked below.
        Dim form As New Global.NetCon.NetCon
        Dim hoehe As Integer = form.Height
        form.Dispose()
        form = Starten()
        Try
            Dim einstellungen = Xml("Settings.xml")
            ' Ten interface slots, each in Gruppe 1; 30 profiles fit three per slot, and 150
            ' 'none' children fit five per profile.
            Assert.Equal(10, einstellungen.SelectNodes("/NetCon/Interfaces/Interface").Count)
            Assert.Equal(10, einstellungen.SelectNodes("//Gruppe[text()='Gruppe 1']").Count)
            Assert.Equal(30, einstellungen.SelectNodes("//Profil").Count)
            Assert.Equal(150, einstellungen.SelectNodes("//Profil/*[text()='none']").Count)
            ' The three adapter descriptions fill the first slots in file order, and the remaining
            ' slots get generic names.
            Assert.Equal({"eth0", "wlan0", "usb0", "Interface 4"}, Namen("//Interface").Take(4).ToArray())
            Assert.Equal("Gruppe 1", form.TreeView1.Nodes(0).Text)
            Assert.Equal({"Profil 1", "Profil 2", "Profil 3"}, (From n As TreeNode In form.TreeView1.Nodes(0).Nodes Select n.Text).ToArray())
            Assert.Equal({"eth0", "wlan0", "usb0"}, {form.Option1.Text, form.Option2.Text, form.Option3.Text})
            ' Only three adapters exist, so the fourth option is hidden and the shown form is 112
            ' pixels shorter than the baseline.
            Assert.True(form.Option3.Visible)
            Assert.False(form.Option4.Visible)
            Assert.Equal(112, hoehe - form.Height)
            Assert.Equal("Netzwerkkarte:", form.Label11.Text)
            Assert.Equal("IP-Adresse", form.Text14.Text)
        Finally
            Beenden(form)
        End Try
    End Sub

    <Fact>
    Public Sub GesperrteEinstellungenWerdenNichtUeberschrieben()
        ' The exact text is compared after the start, so any rewrite would fail the test.
        Dim gespeichert As String = "<NetCon Version=""1.0.0""/>"
        File.WriteAllText(Datei("Adapters.xml"), DreiAdapter)
        File.WriteAllText(Datei("Settings.xml"), gespeichert)
        Dim form As New Global.NetCon.NetCon
        Try
            ' Another holder of the file lets writers in but no reader, so loading it fails.
            Using sperre As New FileStream(Datei("Settings.xml"), FileMode.Open, FileAccess.Read, FileShare.Write)
                form.Show()
            End Using
            Assert.Equal(gespeichert, File.ReadAllText(Datei("Settings.xml")))
        Finally
            Beenden(form)
        End Try
    End Sub

    <Fact>
    Public Sub ZweiterStartErreichtDasLaufendeFenster()
        Dim form = Starten()
        Try
            Dim erreicht As Boolean = False
            AddHandler form.StartupNextInstance, Sub(sender, e) erreicht = True
            ' Calls the protected OnStartupNextInstance on My.Application by reflection, imitating
            ' a second launch without a second process; the handler added above records whether it
            ' was raised.
            GetType(ApplicationServices.WindowsFormsApplicationBase).GetMethod("OnStartupNextInstance", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(
                Global.NetCon.My.Application, {New ApplicationServices.StartupNextInstanceEventArgs(New ObjectModel.ReadOnlyCollection(Of String)({}), True)})
            Assert.True(erreicht)
        Finally
            Beenden(form)
        End Try
    End Sub

End Class
