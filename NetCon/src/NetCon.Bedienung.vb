Imports System.Text.RegularExpressions
Imports System.Xml

Partial Friend Class NetCon
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The resource text number for the current language: German at StringN, English at StringN+1.
    ''' </summary>
    Private Function Res(ByVal nummer As Integer) As String
        Return My.Resources.ResourceManager.GetString("String" & nummer + bytSprache)
    End Function

    ''' <summary>
    ''' Sets every text of the window, the menus and the messages for bytSprache (0 German,
    ''' 1 English), then shows the current profile again so that the hints follow.
    ''' </summary>
    Private Sub Sprache()
        Label11.Text = Res(1)
        Label12.Text = Res(3)
        IPAdresse.Text = Res(13)
        Label2.Text = Res(15)
        Label4.Text = Res(17)
        Label5.Text = Res(21)
        Label7.Text = Res(23)
        DHCP.Text = Res(25)
        DHCPToolStripMenuItem.Text = Res(25)
        CheckBox1.Text = Res(27)
        Button1.Text = Res(29)
        LinkLabel1.Text = Res(31)
        LinkLabel2.Text = Res(33)
        ToolStripMenuItem1.Text = Res(35)
        ToolStripMenuItem3.Text = Res(37)
        ToolStripMenuItem4.Text = Res(39)
        ProfilAktivierenToolStripMenuItem.Text = Res(41)
        ProfilEinfügenToolStripMenuItem.Text = Res(43)
        ProfilKlonenToolStripMenuItem.Text = Res(45)
        LöschenToolStripMenuItem.Text = Res(47)
        GruppeEinfügenToolStripMenuItem.Text = Res(49)
        GruppeLöschenToolStripMenuItem.Text = Res(51)

        strWrongAddr = Res(53)
        strLastGroup = Res(55)
        strLastProfile = Res(57)
        resNoConn = Res(59)
        resNewGroup = Res(61)
        resNewProf = Res(63)
        resWaitDHCP = Res(65)
        resIP = Res(5)
        resMask = Res(7)
        resGW = Res(9)
        resDNS = Res(11)
        resDNS2 = Res(67)
        strNoIPCon = Res(69)
        strNoProf = Res(71)
        strProf = Res(73)
        strAktiv = Res(75)
        strNewVer1 = Res(77)
        strNewVer2 = Res(79)

        GetProfile()
    End Sub

    ''' <summary>
    ''' The Profile element of the selected group.
    ''' </summary>
    Private Function ProfilListe() As XmlElement
        Return xml.DocumentElement("Interfaces").ChildNodes(bytInterface - 1)("Gruppen").ChildNodes(bytGruppe - 1)("Profile")
    End Function

    ''' <summary>
    ''' Child n of the selected profile: 0 is the name text, 1 to 5 are IP, Mask, GW, DNS and DNS2.
    ''' </summary>
    Private Function ProfilFeld(ByVal n As Integer) As XmlNode
        If n = 0 Then Return ProfilListe().ChildNodes(bytProfile - 1).ChildNodes(0)
        Return ProfilListe().ChildNodes(bytProfile - 1).ChildNodes(n).ChildNodes(0)
    End Function

    Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
    Handles Option1.CheckedChanged, Option2.CheckedChanged, Option3.CheckedChanged, Option4.CheckedChanged, _
    Option5.CheckedChanged, Option6.CheckedChanged, Option7.CheckedChanged, Option8.CheckedChanged, _
    Option9.CheckedChanged, Option10.CheckedChanged
        If booLaden = True OrElse eventSender.Checked = False Then Exit Sub
        bytInterface = CByte(Mid(eventSender.Name, 7))
        strInterface = eventSender.Text
        SchnittstelleToolStripMenuItem.Text = strInterface
        ' Groups and profiles of another adapter start at the first ones.
        bytGruppe = 1
        bytProfile = 1
        TreeView1.Nodes.Clear()
        GetProfile()
        TreeView1.ExpandAll()
        CurrentConfig()
    End Sub

    Private Sub TreeView1_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) _
    Handles TreeView1.NodeMouseClick
        If e.Node.Parent Is Nothing Then
            bytGruppe = e.Node.Index + 1
            bytProfile = 1
        Else
            bytGruppe = e.Node.Parent.Index + 1
            bytProfile = e.Node.Index + 1
        End If
        GetProfile()
    End Sub

    Private Sub PollTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PollTimer.Tick
        CurrentConfig()
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged
        ' GetProfile and Sprache set these buttons themselves; that must not switch again.
        If GetSpracheAktiv OrElse GetProfileAktiv OrElse booLaden OrElse sender.Checked = False Then Exit Sub
        If sender Is RadioButton2 Then bytSprache = 1 Else bytSprache = 0
        If bytSprache = bytSpracheAlt Then Exit Sub
        GetSpracheAktiv = True
        If bytSprache = 0 Then
            xml.DocumentElement("Settings").SetAttribute("Sprache", "deutsch")
        Else
            xml.DocumentElement("Settings").SetAttribute("Sprache", "english")
        End If
        xml.Save(strCurDir & "\Settings.xml")
        Sprache()
        GetSpracheAktiv = False
    End Sub

    Private Sub Text_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles TextBox1.Click, Text13.Click, Text14.Click, Text15.Click, Text16.Click, Text17.Click, Text18.Click
        Dim feld As TextBox = sender
        ' Grey text is a hint, not a value.
        If feld.ForeColor = Color.LightGray Then
            feld.Text = ""
            feld.ForeColor = Color.Black
        End If
    End Sub

    Private Sub TextBox1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Leave
        ProfilListe().ParentNode.ChildNodes(0).Value = TextBox1.Text
        xml.Save(strCurDir & "\Settings.xml")
        GetProfile()
    End Sub

    Private Sub Text13_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text13.Leave
        ProfilFeld(0).Value = Text13.Text
        xml.Save(strCurDir & "\Settings.xml")
        GetProfile()
    End Sub

    ''' <summary>
    ''' Stores a good address in profile field n (1 IP ... 5 DNS2) and clears its IPError entry; an
    ''' empty field stores "none" and shows the hint again. A wrong address is kept marked in IPError
    ''' (entry n - 1), so closing is refused.
    ''' </summary>
    Private Sub AdresseSpeichern(ByVal feld As TextBox, ByVal n As Integer, ByVal hinweis As String)
        Dim wert As String = feld.Text
        If wert = "" OrElse wert = hinweis Then
            wert = "none"
            feld.Text = hinweis
            feld.ForeColor = Color.LightGray
        ElseIf Regex.IsMatch(wert, sPattern) Then
            feld.ForeColor = Color.Black
        Else
            IPError(n - 1) = 1
            feld.ForeColor = Color.Red
            Exit Sub
        End If
        IPError(n - 1) = 0
        ProfilFeld(n).Value = wert
        xml.Save(strCurDir & "\Settings.xml")
    End Sub

    Private Sub Text14_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text14.Leave
        AdresseSpeichern(Text14, 1, resIP)
    End Sub

    Private Sub Text15_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text15.Leave
        AdresseSpeichern(Text15, 2, resMask)
        Maskenbox3.SelectedItem = ProfilFeld(2).Value
    End Sub

    Private Sub Text16_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text16.Leave
        AdresseSpeichern(Text16, 3, resGW)
    End Sub

    Private Sub Text17_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text17.Leave
        AdresseSpeichern(Text17, 4, resDNS)
    End Sub

    Private Sub Text18_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Text18.Leave
        AdresseSpeichern(Text18, 5, resDNS2)
    End Sub

    Private Sub Maskenbox3_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Maskenbox3.DropDownClosed
        If Maskenbox3.SelectedIndex >= 0 Then
            Text15.Text = Maskenbox3.SelectedItem
            Text15_Leave(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Gives the selected adapter the stored IP, mask, gateway and DNS of the shown profile through
    ''' WMI; fields holding "none" are skipped.
    ''' </summary>
    Private Sub Profil3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Profil3.Click
        Dim dnsListe As New List(Of String)
        For n As Integer = 4 To 5
            If ProfilFeld(n).Value <> "none" Then dnsListe.Add(ProfilFeld(n).Value)
        Next
        For Each oAdapter In oAdapters
            If oAdapter.description = strInterface Then
                If ProfilFeld(1).Value <> "none" Then
                    oAdapter.EnableStatic(New String() {ProfilFeld(1).Value}, New String() {ProfilFeld(2).Value})
                End If
                If ProfilFeld(3).Value <> "none" Then oAdapter.SetGateways(New String() {ProfilFeld(3).Value})
                If dnsListe.Count > 0 Then oAdapter.SetDNSServerSearchOrder(dnsListe.ToArray())
            End If
        Next
        ' Polling runs fast until CurrentConfig shows the new state, as after DHCP_Click.
        PollTimer.Interval = 500
    End Sub

    Private Sub Profil3AktivierenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles Profil3AktivierenToolStripMenuItem.Click
        Profil3_Click(0, System.EventArgs.Empty)
    End Sub

    Private Sub ProfilAktivierenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles ProfilAktivierenToolStripMenuItem.Click
        Profil3_Click(0, System.EventArgs.Empty)
    End Sub

    Private Sub ProfilEinfügenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles ProfilEinfügenToolStripMenuItem.Click
        xmlProfil = xml.CreateElement("Profil")
        xmlProfil.AppendChild(xml.CreateTextNode(resNewProf))
        For Each strFeld As String In New String() {"IP", "Mask", "GW", "DNS", "DNS2"}
            xmlFeld = xml.CreateElement(strFeld)
            xmlProfil.AppendChild(xmlFeld)
            xmlFeld.AppendChild(xml.CreateTextNode("none"))
        Next
        ProfilHinzufügen(xmlProfil)
    End Sub

    Private Sub ProfilKlonenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles ProfilKlonenToolStripMenuItem.Click
        ProfilHinzufügen(ProfilListe().ChildNodes(bytProfile - 1).CloneNode(True))
    End Sub

    ''' <summary>
    ''' Inserts a profile after the selected one, saves and shows it.
    ''' </summary>
    Private Sub ProfilHinzufügen(ByVal profil As XmlNode)
        ProfilListe().InsertAfter(profil, ProfilListe().ChildNodes(bytProfile - 1))
        xml.Save(strCurDir & "\Settings.xml")
        bytProfile += 1
        GetProfile()
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        NotifyIcon1_DoubleClick(0, Nothing)
    End Sub

    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        CaptionButtonPlus1_CaptionButtonClick(0, New TaltaFen.Components.CaptionButtonEventArgs(0))
    End Sub

    ''' <summary>
    ''' Waits for WebBrowser1 to hold versions.txt, whose first line is the newest version, and tells
    ''' the user when it is newer than the running one.
    ''' </summary>
    Private Sub UpdateTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles UpdateTimer.Tick
        If WebBrowser1.ReadyState <> WebBrowserReadyState.Complete OrElse WebBrowser1.Document Is Nothing _
        OrElse WebBrowser1.Document.Body Is Nothing Then Exit Sub
        UpdateTimer.Enabled = False
        fileReader = Split(Trim(WebBrowser1.Document.Body.InnerText), vbLf)(0).Trim()
        strAktVer = Strings.Right(Me.Text, 5)
        If New Version(fileReader) > New Version(strAktVer) Then
            MsgBox(strNewVer1 & fileReader & strNewVer2)
        End If
    End Sub

End Class
