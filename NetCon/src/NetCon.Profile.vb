' Loads the groups and profiles of the current interface from Settings.xml into the tree view and
' the profile's address fields, and lets the user add or delete groups and profiles. The shared
' XmlDocument xml and the 1-based indices bytInterface, bytGruppe and bytProfile tie the methods
' together. Each editing handler changes xml, saves it, and then calls GetProfile. That order
' matters because GetProfile reloads the file, and it also refreshes the bytAnzahlGruppe and
' bytAnzahlProfil counts that the delete handlers check.
Partial Class NetCon
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Reloads the file on every call, so any change made to xml must be saved first or it is lost.
	''' The GetProfileAktiv flag turns away nested calls, for example from control events raised
	''' while the fields are being filled.
	''' </summary>
	Private Sub GetProfile()
		If GetProfileAktiv = True Then
			Exit Sub
		End If

		' booLaden is tested before the flag is set, so this early return leaves GetProfileAktiv
		' unchanged.
		If booLaden = True Then Exit Sub
		GetProfileAktiv = True
		' The flag is cleared in Finally, so a failed lookup does not leave every later call
		' returning at once.
		Try

		xml.Load(strCurDir & "\Settings.xml")

		' Any value other than exactly "deutsch" selects language 1.
		If xml.DocumentElement("Settings").GetAttribute("Sprache") = "deutsch" Then
			bytSprache = 0
			RadioButton1.Checked = True
		Else
			bytSprache = 1
			RadioButton2.Checked = True
		End If
		bytSpracheAlt = bytSprache

		'Prüfen, ob derzeit gültige Gruppe und Profil ausgewählt
		If bytGruppe = 0 Then bytGruppe = 1
		' Every lookup below subtracts 1, so 0 must become 1. After the first profile is deleted,
		' bytProfile is 0 and becomes 1 here.
		If bytProfile = 0 Then bytProfile = 1

		strGruppe = xml.DocumentElement("Interfaces").ChildNodes(bytInterface - 1)("Gruppen").ChildNodes(bytGruppe - 1).ChildNodes(0).Value
		bytAnzahlGruppe = xml.DocumentElement("Interfaces").ChildNodes(bytInterface - 1)("Gruppen").ChildNodes.Count
		bytAnzahlProfil = xml.DocumentElement("Interfaces").ChildNodes(bytInterface - 1)("Gruppen").ChildNodes(bytGruppe - 1)("Profile").ChildNodes.Count

		TreeView1.Height = 1000

		' Adds blank nodes only while there are too few. Every group node then gets
		' ContextMenuStrip3.
		For i = 1 To bytAnzahlGruppe
			If TreeView1.Nodes.Count < bytAnzahlGruppe Then
				TreeView1.Nodes.Add("")
			End If
			TreeView1.Nodes(i - 1).ContextMenuStrip = ContextMenuStrip3
		Next
		' Surplus nodes are removed from the front. Their labels are rewritten below, but their
		' child profile nodes move with them.
		Do While TreeView1.Nodes.Count <> bytAnzahlGruppe
			TreeView1.Nodes(0).Remove()
		Loop

		' Only the selected group's profile nodes are matched to the file. Other groups keep
		' whatever children they already had.
		For i = 1 To bytAnzahlProfil
			If TreeView1.Nodes(bytGruppe - 1).Nodes.Count < bytAnzahlProfil Then
				TreeView1.Nodes(bytGruppe - 1).Nodes.Add("")
			End If
		Next
		'Delete remaining entries, if xml.node was deleted
		Do While TreeView1.Nodes(bytGruppe - 1).Nodes.Count <> bytAnzahlProfil
			TreeView1.Nodes(bytGruppe - 1).Nodes(0).Remove()
		Loop


		'Gruppe, die man gerade verwendet, im Treeview aktualisieren
		TreeView1.Nodes(bytGruppe - 1).Text = strGruppe

		'Alle Gruppen im Treeview je einmal anzeigen lassen
		For i = 1 To bytAnzahlGruppe
			TreeView1.Nodes(i - 1).Text = xml.DocumentElement("Interfaces").ChildNodes(bytInterface - 1)("Gruppen").ChildNodes(i - 1).ChildNodes(0).Value
		Next

		'Alle Profile einer Gruppe im Treeview je einmal anzeigen lassen
		For i = 1 To bytAnzahlProfil
			TreeView1.Nodes(bytGruppe - 1).Nodes(i - 1).Text = xml.DocumentElement("Interfaces").ChildNodes(bytInterface - 1)("Gruppen").ChildNodes(bytGruppe - 1)("Profile").ChildNodes(i - 1).ChildNodes(0).Value
			TreeView1.Nodes(bytGruppe - 1).Nodes(i - 1).ContextMenuStrip = ContextMenuStrip2
		Next

		TreeView1.Height = 148

		TextBox1.Text = strGruppe

		' Picks the resource key by language: "String19" for language 0 and "String20" for
		' language 1.
		resstring = "String" & (19 + bytSprache)

		Text13.Text = xml.DocumentElement("Interfaces").ChildNodes(bytInterface - 1)("Gruppen").ChildNodes(bytGruppe - 1)("Profile").ChildNodes(bytProfile - 1).ChildNodes(0).Value
		Profil3.Text = """" & TextBox1.Text & " - " & Text13.Text & """" & My.Resources.ResourceManager.GetString(resstring)
		Profil3AktivierenToolStripMenuItem.Text = Profil3.Text
		' A profile's child 0 is its name text. Children 1 to 5 are the IP, Mask, GW, DNS and DNS2
		' elements, each holding one text node, which is the layout that GruppeEinfügen builds.
		Text14.Text = xml.DocumentElement("Interfaces").ChildNodes(bytInterface - 1)("Gruppen").ChildNodes(bytGruppe - 1)("Profile").ChildNodes(bytProfile - 1).ChildNodes(1).ChildNodes(0).Value
		Text15.Text = xml.DocumentElement("Interfaces").ChildNodes(bytInterface - 1)("Gruppen").ChildNodes(bytGruppe - 1)("Profile").ChildNodes(bytProfile - 1).ChildNodes(2).ChildNodes(0).Value
		Text16.Text = xml.DocumentElement("Interfaces").ChildNodes(bytInterface - 1)("Gruppen").ChildNodes(bytGruppe - 1)("Profile").ChildNodes(bytProfile - 1).ChildNodes(3).ChildNodes(0).Value
		Text17.Text = xml.DocumentElement("Interfaces").ChildNodes(bytInterface - 1)("Gruppen").ChildNodes(bytGruppe - 1)("Profile").ChildNodes(bytProfile - 1).ChildNodes(4).ChildNodes(0).Value
		Text18.Text = xml.DocumentElement("Interfaces").ChildNodes(bytInterface - 1)("Gruppen").ChildNodes(bytGruppe - 1)("Profile").ChildNodes(bytProfile - 1).ChildNodes(5).ChildNodes(0).Value
		' The strIP to strDNS2 values are copied before the placeholder substitution below, so
		' they still hold "none" rather than the hint text.
		strIP = Text14.Text
		strMask = Text15.Text
		strGW = Text16.Text
		strDNS = Text17.Text
		strDNS2 = Text18.Text
		Maskenbox3.SelectedItem = strMask

		' An empty value, stored as "none" or as the resource text, is shown as the light-gray
		' hint resIP. Any other value is shown in black. The four blocks below follow the same
		' pattern.
		If Text14.Text = "none" OrElse Text14.Text = My.Resources.String5 Then
			Text14.Text = resIP
		End If
		If Text14.Text = resIP Then
			Text14.ForeColor = Color.LightGray
		Else
			Text14.ForeColor = Color.Black
		End If
		If Text15.Text = "none" OrElse Text15.Text = My.Resources.String7 Then
			Text15.Text = resMask
		End If
		If Text15.Text = resMask Then
			Text15.ForeColor = Color.LightGray
		Else
			Text15.ForeColor = Color.Black
		End If
		If Text16.Text = "none" OrElse Text16.Text = My.Resources.String9 Then
			Text16.Text = resGW
		End If
		If Text16.Text = resGW Then
			Text16.ForeColor = Color.LightGray
		Else
			Text16.ForeColor = Color.Black
		End If
		If Text17.Text = "none" OrElse Text17.Text = My.Resources.String11 Then
			Text17.Text = resDNS
		End If
		If Text17.Text = resDNS Then
			Text17.ForeColor = Color.LightGray
		Else
			Text17.ForeColor = Color.Black
		End If
		If Text18.Text = "none" OrElse Text18.Text = My.Resources.String67 Then
			Text18.Text = resDNS2
		End If
		If Text18.Text = resDNS2 Then
			Text18.ForeColor = Color.LightGray
		Else
			Text18.ForeColor = Color.Black
		End If

		Finally
		GetProfileAktiv = False
		End Try
	End Sub

	''' <summary>
	''' Builds the new group directly after the selected one. It gets the resNewGroup name and three
	''' profiles named strProf &amp; 1 to strProf &amp; 3, each with five fields set to "none".
	''' </summary>
	Private Sub GruppeEinfügenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GruppeEinfügenToolStripMenuItem.Click
		xmlGruppen = xml.DocumentElement("Interfaces").ChildNodes(bytInterface - 1)("Gruppen")
		xmlGruppe = xml.CreateElement("Gruppe")
		xmlGruppen.InsertAfter(xmlGruppe, xmlGruppen.ChildNodes(bytGruppe - 1))
		xmlText = xml.CreateTextNode(resNewGroup)
		xmlGruppe.AppendChild(xmlText)

		xmlProfile = xml.CreateElement("Profile")
		xmlGruppe.AppendChild(xmlProfile)
		For j = 1 To 3  'Anzahl der Profile
			xmlProfil = xml.CreateElement("Profil")
			xmlProfile.AppendChild(xmlProfil)
			xmlText = xml.CreateTextNode(strProf & j)
			xmlProfil.AppendChild(xmlText)
			xmlFeld = xml.CreateElement("IP")
			xmlProfil.AppendChild(xmlFeld)
			' "none" is the value GetProfile treats as an empty field.
			xmlText = xml.CreateTextNode("none")
			xmlFeld.AppendChild(xmlText)
			xmlFeld = xml.CreateElement("Mask")
			xmlProfil.AppendChild(xmlFeld)
			xmlText = xml.CreateTextNode("none")
			xmlFeld.AppendChild(xmlText)
			xmlFeld = xml.CreateElement("GW")
			xmlProfil.AppendChild(xmlFeld)
			xmlText = xml.CreateTextNode("none")
			xmlFeld.AppendChild(xmlText)
			xmlFeld = xml.CreateElement("DNS")
			xmlProfil.AppendChild(xmlFeld)
			xmlText = xml.CreateTextNode("none")
			xmlFeld.AppendChild(xmlText)
			xmlFeld = xml.CreateElement("DNS2")
			xmlProfil.AppendChild(xmlFeld)
			xmlText = xml.CreateTextNode("none")
			xmlFeld.AppendChild(xmlText)
		Next


		' Saved before GetProfile because GetProfile reloads the file.
		xml.Save(strCurDir & "\Settings.xml")

		GetProfile()
	End Sub

	Private Sub GruppeLöschenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GruppeLöschenToolStripMenuItem.Click
		' bytAnzahlGruppe comes from the last GetProfile call. This check keeps at least one group
		' in the interface.
		If bytAnzahlGruppe = 1 Then
			MsgBox(strLastGroup)
		Else
			' Removes the element of the selected group from the current interface's groups.
			xml.DocumentElement("Interfaces").ChildNodes(bytInterface - 1)("Gruppen").RemoveChild(xml.DocumentElement("Interfaces").ChildNodes(bytInterface - 1)("Gruppen").ChildNodes(bytGruppe - 1))
			xml.Save(strCurDir & "\Settings.xml")
			' The deleted group's node goes with it, so the other nodes keep their own profiles.
			TreeView1.Nodes(bytGruppe - 1).Remove()
			' The selection moves to the previous group and its first profile. Deleting the first
			' group gives 0, which GetProfile raises to 1.
			bytGruppe = bytGruppe - 1
			bytProfile = 1

			GetProfile()
		End If
	End Sub

	Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
		' Opens the contact address with the default mail handler and then marks the link as
		' visited.
		System.Diagnostics.Process.Start("mailto:info@homepage.example")
		LinkLabel1.LinkVisited = True
	End Sub

	Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
		' Opens the project page with the default URL handler and then marks the link as visited.
		System.Diagnostics.Process.Start("http://www.homepage.example/netcon/")
		LinkLabel2.LinkVisited = True
	End Sub

	Private Sub LöschenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LöschenToolStripMenuItem.Click
		' Keeps at least one profile in the group, using the count from the last GetProfile call.
		If bytAnzahlProfil = 1 Then
			MsgBox(strLastProfile)
		Else
			xml.DocumentElement("Interfaces").ChildNodes(bytInterface - 1)("Gruppen").ChildNodes(bytGruppe - 1)("Profile").RemoveChild(xml.DocumentElement("Interfaces").ChildNodes(bytInterface - 1)("Gruppen").ChildNodes(bytGruppe - 1)("Profile").ChildNodes(bytProfile - 1))
			xml.Save(strCurDir & "\Settings.xml")
			' The selection moves to the previous profile. Deleting the first profile gives 0,
			' which GetProfile raises to 1.
			bytProfile = bytProfile - 1

			GetProfile()
		End If
	End Sub

	''' <summary>
	''' Brings this running instance's window to the front, using the process ID returned by
	''' GetCurrentProcessId, when another instance starts.
	''' </summary>
	Public Sub Me_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
		AppActivate(GetCurrentProcessId())
	End Sub

End Class
