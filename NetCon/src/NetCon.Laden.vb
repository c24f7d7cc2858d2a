' Loads the stored interface, group and profile settings from Settings.xml in the executable's
' folder and fills the form from them. When no usable file exists, it first builds and saves a
' default tree of ten interfaces, each with one group of three profiles. The IP-enabled adapters
' reported by WMI are then written, without duplicates, onto the ten interface option buttons and
' into the matching Interface name nodes, and the file is saved again. The language is chosen,
' Sprache() runs, and the tree view labels are read from the shared document using the index
' fields set earlier. Double-clicking the tray icon brings the form back.
Imports System.Xml

Partial Friend Class NetCon
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resource key for the profile caption suffix, built from a base number plus bytSprache so
    ''' each language gets its own string.
    ''' </summary>
    Private resstring As String

    ''' <summary>
    ''' Upper bound of the loop that labels the tree view's root nodes with group names; it is not
    ''' assigned in this file, and at zero that loop runs no times.
    ''' </summary>
    Private bytAnzahlGruppe As Byte

    ''' <summary>
    ''' Settings element of the shared document; created with defaults when the file is rebuilt, and
    ''' read back from the document after loading in either case.
    ''' </summary>
    Private xmlSettings As XmlElement

#Region " Event Handlers "

    Private Sub NetCon_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The address fields start as "none", the same placeholder the default profiles store for
        ' unset values.
        strIP = "none"
        strMask = "none"
        strGW = "none"
        strDNS = "none"
        strDNS2 = "none"

        ' Settings.xml is read from and written to the executable's folder, not the current
        ' working directory.
        strCurDir = Application.StartupPath

        Try
            ' A missing file, or one that holds no valid XML, falls through to a fresh default
            ' document, which is then saved over the file. Any other load failure (a locked or
            ' unreadable file) is raised, so the stored profiles are not overwritten.
            xml.Load(strCurDir & "\Settings.xml")
        Catch ex As Exception When Not IO.File.Exists(strCurDir & "\Settings.xml") OrElse TypeOf ex Is XmlException
            xml.LoadXml( _
            "<?xml version=""1.0"" encoding=""ISO-8859-1""?><NetCon/>")
            ' The root Version attribute takes the last five characters of the form caption; it is
            ' set again the same way after the adapter scan, so loaded files get it too.
            xml.DocumentElement.SetAttribute("Version", Strings.Right(Me.Text, 5))
            xmlSettings = xml.CreateElement("Settings")
            xml.DocumentElement.AppendChild(xmlSettings)
            xmlSettings.SetAttribute("AutoUpdate", "true")

            xmlSettings.SetAttribute("Sprache", "deutsch")
            ' 0 goes with "deutsch"; the value 1 is set further down when the stored language is
            ' "english".
            bytSprache = 0

            xmlInterfaces = xml.CreateElement("Interfaces")
            xml.DocumentElement.AppendChild(xmlInterfaces)

            ' Each Interface element gets its name text node as its first child, then Gruppen with
            ' one Gruppe holding a Profile list of three Profil entries whose IP, Mask, GW, DNS
            ' and DNS2 are "none". Later code reaches names through ChildNodes(0), so this child
            ' order must be kept.
            For i = 1 To 10
                xmlInterface = xml.CreateElement("Interface")
                xmlInterfaces.AppendChild(xmlInterface)
                xmlText = xml.CreateTextNode("Interface " & i)
                xmlInterface.AppendChild(xmlText)

                xmlGruppen = xml.CreateElement("Gruppen")
                xmlInterface.AppendChild(xmlGruppen)

                xmlGruppe = xml.CreateElement("Gruppe")
                xmlGruppen.AppendChild(xmlGruppe)
                xmlText = xml.CreateTextNode("Gruppe 1")
                xmlGruppe.AppendChild(xmlText)

                xmlProfile = xml.CreateElement("Profile")
                xmlGruppe.AppendChild(xmlProfile)

                For j = 1 To 3
                    xmlProfil = xml.CreateElement("Profil")
                    xmlProfile.AppendChild(xmlProfil)
                    xmlText = xml.CreateTextNode("Profil " & j)
                    xmlProfil.AppendChild(xmlText)

                    xmlFeld = xml.CreateElement("IP")
                    xmlProfil.AppendChild(xmlFeld)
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
            Next
            ' The default document is written to disk at once, before the adapter scan changes it.
            xml.Save(strCurDir & "\Settings.xml")
        End Try
        ' Late-bound WMI query; only adapter configurations with IP enabled are returned, and the
        ' collection is enumerated below.
        oAdapters = GetObject("winmgmts:").execquery( _
        "SELECT * FROM Win32_NetworkAdapterConfiguration WHERE IPEnabled = True")

        xmlSettings = xml.DocumentElement.Item("Settings")
        ' Only the exact string "true" ticks the box; any other value disables the update timer
        ' instead.
        If xmlSettings.GetAttribute("AutoUpdate") = "true" Then
            CheckBox1.Checked = True
        Else
            UpdateTimer.Enabled = False
        End If

        bytInterface = 1
        bytIPError = 0
        bytProfile = 1
        bytGruppe = 1

        booLaden = True

        Option1.Select()

        Panel1.Controls.Add(RadioButton1)
        Panel1.Controls.Add(RadioButton2)

        bytInterface = 1
        i = 0
        ' i counts filled slots. An adapter goes into slot i only if its description differs from
        ' every slot already filled; otherwise i is stepped back so the next adapter tries the
        ' same slot. Example: descriptions A, A, B put A in Option1, drop the second A with i back
        ' at 1, and put B in Option2, leaving i = 2.
        For Each oAdapter In oAdapters
            i += 1
            Select Case i
                Case 1
                    Option1.Text = oAdapter.description
                    ' ChildNodes(0) of the first Interface element is its name text node, so this
                    ' renames interface 1 in the document to the adapter description.
                    xml.DocumentElement.Item("Interfaces").ChildNodes(0).ChildNodes(0).Value = oAdapter.description
                Case 2
                    If oAdapter.description <> Option1.Text Then
                        Option2.Text = oAdapter.description
                        xml.DocumentElement.Item("Interfaces").ChildNodes(1).ChildNodes(0).Value = oAdapter.description
                    Else
                        i -= 1
                    End If
                Case 3
                    If oAdapter.description <> Option1.Text AndAlso _
                    oAdapter.description <> Option2.Text Then
                        Option3.Text = oAdapter.description
                        xml.DocumentElement.Item("Interfaces").ChildNodes(2).ChildNodes(0).Value = oAdapter.description
                    Else
                        i -= 1
                    End If
                Case 4
                    If oAdapter.description <> Option1.Text AndAlso _
                    oAdapter.description <> Option2.Text AndAlso _
                    oAdapter.description <> Option3.Text Then
                        Option4.Text = oAdapter.description
                        xml.DocumentElement.Item("Interfaces").ChildNodes(3).ChildNodes(0).Value = oAdapter.description
                    Else
                        i -= 1
                    End If
                Case 5
                    If oAdapter.description <> Option1.Text AndAlso _
                    oAdapter.description <> Option2.Text AndAlso _
                    oAdapter.description <> Option3.Text AndAlso _
                    oAdapter.description <> Option4.Text Then
                        Option5.Text = oAdapter.description
                        xml.DocumentElement.Item("Interfaces").ChildNodes(4).ChildNodes(0).Value = oAdapter.description
                    Else
                        i -= 1
                    End If
                Case 6
                    If oAdapter.description <> Option1.Text AndAlso _
                    oAdapter.description <> Option2.Text AndAlso _
                    oAdapter.description <> Option3.Text AndAlso _
                    oAdapter.description <> Option4.Text AndAlso _
                    oAdapter.description <> Option5.Text Then
                        Option6.Text = oAdapter.description
                        xml.DocumentElement.Item("Interfaces").ChildNodes(5).ChildNodes(0).Value = oAdapter.description
                    Else
                        i -= 1
                    End If
                Case 7
                    If oAdapter.description <> Option1.Text AndAlso _
                    oAdapter.description <> Option2.Text AndAlso _
                    oAdapter.description <> Option3.Text AndAlso _
                    oAdapter.description <> Option4.Text AndAlso _
                    oAdapter.description <> Option5.Text AndAlso _
                    oAdapter.description <> Option6.Text Then
                        Option7.Text = oAdapter.description
                        xml.DocumentElement.Item("Interfaces").ChildNodes(6).ChildNodes(0).Value = oAdapter.description
                    Else
                        i -= 1
                    End If
                Case 8
                    If oAdapter.description <> Option1.Text AndAlso _
                    oAdapter.description <> Option2.Text AndAlso _
                    oAdapter.description <> Option3.Text AndAlso _
                    oAdapter.description <> Option4.Text AndAlso _
                    oAdapter.description <> Option5.Text AndAlso _
                    oAdapter.description <> Option6.Text AndAlso _
                    oAdapter.description <> Option7.Text Then
                        Option8.Text = oAdapter.description
                        xml.DocumentElement.Item("Interfaces").ChildNodes(7).ChildNodes(0).Value = oAdapter.description
                    Else
                        i -= 1
                    End If
                Case 9
                    If oAdapter.description <> Option1.Text AndAlso _
                    oAdapter.description <> Option2.Text AndAlso _
                    oAdapter.description <> Option3.Text AndAlso _
                    oAdapter.description <> Option4.Text AndAlso _
                    oAdapter.description <> Option5.Text AndAlso _
                    oAdapter.description <> Option6.Text AndAlso _
                    oAdapter.description <> Option7.Text AndAlso _
                    oAdapter.description <> Option8.Text Then
                        Option9.Text = oAdapter.description
                        xml.DocumentElement.Item("Interfaces").ChildNodes(8).ChildNodes(0).Value = oAdapter.description
                    Else
                        i -= 1
                    End If
                Case 10
                    If oAdapter.description <> Option1.Text AndAlso _
                    oAdapter.description <> Option2.Text AndAlso _
                    oAdapter.description <> Option3.Text AndAlso _
                    oAdapter.description <> Option4.Text AndAlso _
                    oAdapter.description <> Option5.Text AndAlso _
                    oAdapter.description <> Option6.Text AndAlso _
                    oAdapter.description <> Option7.Text AndAlso _
                    oAdapter.description <> Option8.Text AndAlso _
                    oAdapter.description <> Option9.Text Then
                        Option10.Text = oAdapter.description
                        xml.DocumentElement.Item("Interfaces").ChildNodes(9).ChildNodes(0).Value = oAdapter.description
                    Else
                        i -= 1
                    End If
                Case Else
                    ' There are only ten buttons and slots; further adapters get none.
                    i -= 1
            End Select
        Next oAdapter
        xml.DocumentElement.SetAttribute("Version", Strings.Right(Me.Text, 5))
        ' Stores the adapter names written during the scan together with the refreshed version.
        xml.Save(strCurDir & "\Settings.xml")
        ' Number of distinct adapters placed, from 0 to 10.
        bytAnzahlInterface = i
        strInterface = Option1.Text

        ' booLaden is True only while the adapter list is being set up here.
        booLaden = False

        ' Only the exact value "english" switches to 1; otherwise bytSprache keeps whatever value
        ' it already has at this point.
        If xml.DocumentElement.Item("Settings").GetAttribute("Sprache") = "english" Then
            bytSprache = 1
        End If
        Sprache()
        For i = 1 To bytAnzahlGruppe
            ' Names come from the Gruppen element of the current interface, with bytInterface - 1
            ' as its zero-based index; the tree view must already hold at least bytAnzahlGruppe
            ' root nodes.
            TreeView1.Nodes(i - 1).Text = xml.DocumentElement.Item("Interfaces").ChildNodes(bytInterface - 1).Item("Gruppen").ChildNodes(i - 1).ChildNodes(0).Value
            TreeView1.Nodes(i - 1).ContextMenuStrip = ContextMenuStrip3
        Next
        ' Scrolls the first child of the top node into view; the top node needs at least one child
        ' for this to work.
        TreeView1.TopNode.Nodes(0).EnsureVisible()
        If booAusgeblendet = False Then
            Ausblenden()
        End If
        SchnittstelleToolStripMenuItem.Text = strInterface

        ' + binds tighter than &, so the number is added first: bytSprache 0 gives "String19" and
        ' 1 gives "String20".
        resstring = "String" & 19 + bytSprache
        ' The caption is the quoted "TextBox1 - Text13" text followed by the localized resource
        ' string.
        Profil3.Text = """" & TextBox1.Text & " - " & Text13.Text _
        & """" & My.Resources.ResourceManager.GetString(resstring)
        ' Tab stops are cleared for every top-level control and the first two panel children, then
        ' set again only for TextBox1 and Text13 to Text18, so the Tab key moves only among those
        ' text boxes.
        For Each contr In Me.Controls
            contr.TabStop = False
        Next
        Panel1.Controls.Item(0).TabStop = False
        Panel1.Controls.Item(1).TabStop = False

        TextBox1.TabStop = True

        Text13.TabStop = True
        Text14.TabStop = True
        Text15.TabStop = True
        Text16.TabStop = True
        Text17.TabStop = True
        Text18.TabStop = True
    End Sub

    Private Sub NotifyIcon1_DoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
		' Restores the form from the tray and hides the tray icon.
		Me.Show()
        NotifyIcon1.Visible = False
	End Sub

#End Region

End Class
