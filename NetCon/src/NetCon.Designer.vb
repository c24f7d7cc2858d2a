Partial Friend Class NetCon
    Inherits System.Windows.Forms.Form

#Region " Vom Windows Form Designer generierter Code "

    ''' <summary>
    ''' Public on a member of a Friend class still limits access to this assembly.
    ''' </summary>
    Public WithEvents Option10 As System.Windows.Forms.RadioButton
    Public WithEvents Option9 As System.Windows.Forms.RadioButton
    Public WithEvents Option8 As System.Windows.Forms.RadioButton
    Public WithEvents Option7 As System.Windows.Forms.RadioButton
    Public WithEvents Option6 As System.Windows.Forms.RadioButton
    Public WithEvents TextBox1 As System.Windows.Forms.TextBox
    Public WithEvents Profil3 As System.Windows.Forms.Button
    Public WithEvents Label13 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Option1 = New System.Windows.Forms.RadioButton
        Me.Option2 = New System.Windows.Forms.RadioButton
        Me.Option3 = New System.Windows.Forms.RadioButton
        Me.Option4 = New System.Windows.Forms.RadioButton
        Me.Option5 = New System.Windows.Forms.RadioButton
        Me.Option6 = New System.Windows.Forms.RadioButton
        Me.Option7 = New System.Windows.Forms.RadioButton
        Me.Option8 = New System.Windows.Forms.RadioButton
        Me.Option9 = New System.Windows.Forms.RadioButton
        Me.Option10 = New System.Windows.Forms.RadioButton
        Me.Label11 = New System.Windows.Forms.Label
        Me.butHelp = New System.Windows.Forms.Button
        Me.Shape1 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.IPAdresse = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Text13 = New System.Windows.Forms.TextBox
        Me.Text14 = New System.Windows.Forms.TextBox
        Me.Text15 = New System.Windows.Forms.TextBox
        Me.Text16 = New System.Windows.Forms.TextBox
        Me.Text17 = New System.Windows.Forms.TextBox
        Me.Text18 = New System.Windows.Forms.TextBox
        Me.Maskenbox3 = New System.Windows.Forms.ComboBox
        Me.Profil3 = New System.Windows.Forms.Button
        Me.DHCP = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser
        Me.PollTimer = New System.Windows.Forms.Timer(Me.components)
        Me.UpdateTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.CaptionButtonPlus1 = New TaltaFen.Components.CaptionButtonPlus(Me.components)
        Me.CaptionButton1 = New TaltaFen.Components.CaptionButton
        Me.CaptionButton2 = New TaltaFen.Components.CaptionButton
        Me.CaptionButton3 = New TaltaFen.Components.CaptionButton
        Me.CaptionButton4 = New TaltaFen.Components.CaptionButton
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ContextMenuStrip3 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem
        Me.SchnittstelleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ProfilToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Profil3AktivierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DHCPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.ProfilAktivierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ProfilEinfügenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ProfilKlonenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LöschenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GruppeEinfügenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.GruppeLöschenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.ContextMenuStrip3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(8, 4)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(330, 16)
        Me.Label11.TabIndex = 0
        '
        'Option1
        '
        Me.Option1.Location = New System.Drawing.Point(8, 20)
        Me.Option1.Name = "Option1"
        Me.Option1.Size = New System.Drawing.Size(330, 16)
        Me.Option1.TabIndex = 1
        '
        'Option2
        '
        Me.Option2.Location = New System.Drawing.Point(8, 36)
        Me.Option2.Name = "Option2"
        Me.Option2.Size = New System.Drawing.Size(330, 16)
        Me.Option2.TabIndex = 2
        '
        'Option3
        '
        Me.Option3.Location = New System.Drawing.Point(8, 52)
        Me.Option3.Name = "Option3"
        Me.Option3.Size = New System.Drawing.Size(330, 16)
        Me.Option3.TabIndex = 3
        '
        'Option4
        '
        Me.Option4.Location = New System.Drawing.Point(8, 68)
        Me.Option4.Name = "Option4"
        Me.Option4.Size = New System.Drawing.Size(330, 16)
        Me.Option4.TabIndex = 4
        '
        'Option5
        '
        Me.Option5.Location = New System.Drawing.Point(8, 84)
        Me.Option5.Name = "Option5"
        Me.Option5.Size = New System.Drawing.Size(330, 16)
        Me.Option5.TabIndex = 5
        '
        'Option6
        '
        Me.Option6.Location = New System.Drawing.Point(8, 100)
        Me.Option6.Name = "Option6"
        Me.Option6.Size = New System.Drawing.Size(330, 16)
        Me.Option6.TabIndex = 6
        '
        'Option7
        '
        Me.Option7.Location = New System.Drawing.Point(8, 116)
        Me.Option7.Name = "Option7"
        Me.Option7.Size = New System.Drawing.Size(330, 16)
        Me.Option7.TabIndex = 7
        '
        'Option8
        '
        Me.Option8.Location = New System.Drawing.Point(8, 132)
        Me.Option8.Name = "Option8"
        Me.Option8.Size = New System.Drawing.Size(330, 16)
        Me.Option8.TabIndex = 8
        '
        'Option9
        '
        Me.Option9.Location = New System.Drawing.Point(8, 148)
        Me.Option9.Name = "Option9"
        Me.Option9.Size = New System.Drawing.Size(330, 16)
        Me.Option9.TabIndex = 9
        '
        'Option10
        '
        Me.Option10.Location = New System.Drawing.Point(8, 164)
        Me.Option10.Name = "Option10"
        Me.Option10.Size = New System.Drawing.Size(330, 16)
        Me.Option10.TabIndex = 10
        '
        'butHelp
        '
        Me.butHelp.Location = New System.Drawing.Point(350, 20)
        Me.butHelp.Name = "butHelp"
        Me.butHelp.Size = New System.Drawing.Size(42, 160)
        Me.butHelp.TabIndex = 11
        Me.butHelp.Text = "?"
        '
        'Shape1
        '
        Me.Shape1.Location = New System.Drawing.Point(4, 184)
        Me.Shape1.Name = "Shape1"
        Me.Shape1.Size = New System.Drawing.Size(392, 114)
        Me.Shape1.TabIndex = 12
        Me.Shape1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(8, 188)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(384, 16)
        Me.Label12.TabIndex = 13
        Me.Label12.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
        '
        'IPAdresse
        '
        Me.IPAdresse.Location = New System.Drawing.Point(8, 206)
        Me.IPAdresse.Name = "IPAdresse"
        Me.IPAdresse.Size = New System.Drawing.Size(100, 16)
        Me.IPAdresse.TabIndex = 14
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(110, 206)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(140, 16)
        Me.Label1.TabIndex = 15
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 222)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 16)
        Me.Label2.TabIndex = 16
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(110, 222)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(140, 16)
        Me.Label3.TabIndex = 17
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 238)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 16)
        Me.Label4.TabIndex = 18
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(110, 238)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(140, 16)
        Me.Label6.TabIndex = 19
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 254)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 16)
        Me.Label5.TabIndex = 20
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(110, 254)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(140, 16)
        Me.Label8.TabIndex = 21
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(250, 254)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(140, 16)
        Me.Label9.TabIndex = 22
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 276)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(100, 16)
        Me.Label7.TabIndex = 23
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(110, 276)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(140, 16)
        Me.Label10.TabIndex = 24
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(250, 276)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(140, 16)
        Me.Label13.TabIndex = 25
        '
        'TreeView1
        '
        Me.TreeView1.Location = New System.Drawing.Point(8, 304)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(150, 148)
        Me.TreeView1.TabIndex = 26
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(166, 304)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(226, 20)
        Me.TextBox1.TabIndex = 27
        '
        'Text13
        '
        Me.Text13.Location = New System.Drawing.Point(166, 330)
        Me.Text13.Name = "Text13"
        Me.Text13.Size = New System.Drawing.Size(226, 20)
        Me.Text13.TabIndex = 28
        '
        'Text14
        '
        Me.Text14.Location = New System.Drawing.Point(166, 356)
        Me.Text14.Name = "Text14"
        Me.Text14.Size = New System.Drawing.Size(226, 20)
        Me.Text14.TabIndex = 29
        '
        'Text15
        '
        Me.Text15.Location = New System.Drawing.Point(166, 382)
        Me.Text15.Name = "Text15"
        Me.Text15.Size = New System.Drawing.Size(110, 20)
        Me.Text15.TabIndex = 30
        '
        'Maskenbox3
        '
        Me.Maskenbox3.Location = New System.Drawing.Point(282, 382)
        Me.Maskenbox3.Name = "Maskenbox3"
        Me.Maskenbox3.Size = New System.Drawing.Size(110, 21)
        Me.Maskenbox3.TabIndex = 31
        Me.Maskenbox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Maskenbox3.Items.AddRange(New Object() {"255.0.0.0", "255.128.0.0", "255.192.0.0", "255.224.0.0", "255.240.0.0", "255.248.0.0", "255.252.0.0", "255.254.0.0", "255.255.0.0", "255.255.128.0", "255.255.192.0", "255.255.224.0", "255.255.240.0", "255.255.248.0", "255.255.252.0", "255.255.254.0", "255.255.255.0", "255.255.255.128", "255.255.255.192", "255.255.255.224", "255.255.255.240", "255.255.255.248", "255.255.255.252"})
        '
        'Text16
        '
        Me.Text16.Location = New System.Drawing.Point(166, 408)
        Me.Text16.Name = "Text16"
        Me.Text16.Size = New System.Drawing.Size(226, 20)
        Me.Text16.TabIndex = 32
        '
        'Text17
        '
        Me.Text17.Location = New System.Drawing.Point(166, 434)
        Me.Text17.Name = "Text17"
        Me.Text17.Size = New System.Drawing.Size(110, 20)
        Me.Text17.TabIndex = 33
        '
        'Text18
        '
        Me.Text18.Location = New System.Drawing.Point(282, 434)
        Me.Text18.Name = "Text18"
        Me.Text18.Size = New System.Drawing.Size(110, 20)
        Me.Text18.TabIndex = 34
        '
        'Profil3
        '
        Me.Profil3.Location = New System.Drawing.Point(8, 460)
        Me.Profil3.Name = "Profil3"
        Me.Profil3.Size = New System.Drawing.Size(250, 24)
        Me.Profil3.TabIndex = 35
        '
        'DHCP
        '
        Me.DHCP.Location = New System.Drawing.Point(266, 460)
        Me.DHCP.Name = "DHCP"
        Me.DHCP.Size = New System.Drawing.Size(126, 24)
        Me.DHCP.TabIndex = 36
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(8, 490)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(160, 24)
        Me.Panel1.TabIndex = 37
        '
        'RadioButton1
        '
        Me.RadioButton1.Location = New System.Drawing.Point(0, 2)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(80, 20)
        Me.RadioButton1.TabIndex = 38
        Me.RadioButton1.Text = "Deutsch"
        '
        'RadioButton2
        '
        Me.RadioButton2.Location = New System.Drawing.Point(80, 2)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(80, 20)
        Me.RadioButton2.TabIndex = 39
        Me.RadioButton2.Text = "English"
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(176, 490)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(216, 24)
        Me.CheckBox1.TabIndex = 40
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(8, 518)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(100, 24)
        Me.Button1.TabIndex = 41
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Location = New System.Drawing.Point(116, 522)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(130, 16)
        Me.LinkLabel1.TabIndex = 42
        '
        'LinkLabel2
        '
        Me.LinkLabel2.Location = New System.Drawing.Point(250, 522)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(140, 16)
        Me.LinkLabel2.TabIndex = 43
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.TabIndex = 44
        Me.WebBrowser1.Visible = False
        '
        'PollTimer
        '
        Me.PollTimer.Enabled = True
        Me.PollTimer.Interval = 500
        '
        'UpdateTimer
        '
        Me.UpdateTimer.Interval = 2000
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        ' Leere Platzhalter: 0 Schließen, 1/2 Immer im Vordergrund aus/an, 3/4 Einklappen/Ausklappen, 5 Infobereich
        For i = 0 To 5
            Me.ImageList1.Images.Add(New System.Drawing.Bitmap(16, 16))
        Next
        '
        'CaptionButton1
        '
        Me.CaptionButton1.ImageIndex = 0
        '
        'CaptionButton2
        '
        Me.CaptionButton2.ImageIndex = 1
        '
        'CaptionButton3
        '
        Me.CaptionButton3.ImageIndex = 3
        '
        'CaptionButton4
        '
        Me.CaptionButton4.ImageIndex = 5
        '
        'CaptionButtonPlus1
        '
        Me.CaptionButtonPlus1.Form = Me
        Me.CaptionButtonPlus1.ImageList = Me.ImageList1
        Me.CaptionButtonPlus1.Buttons.AddRange(New TaltaFen.Components.CaptionButton() {Me.CaptionButton1, Me.CaptionButton2, Me.CaptionButton3, Me.CaptionButton4})
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.NotifyIcon1.Icon = Me.Icon
        Me.NotifyIcon1.Text = "NetCon"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem4, Me.SchnittstelleToolStripMenuItem, Me.ProfilToolStripMenuItem, Me.Profil3AktivierenToolStripMenuItem, Me.DHCPToolStripMenuItem, Me.ToolStripSeparator1, Me.ToolStripMenuItem3})
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Enabled = False
        '
        'SchnittstelleToolStripMenuItem
        '
        Me.SchnittstelleToolStripMenuItem.Name = "SchnittstelleToolStripMenuItem"
        '
        'ProfilToolStripMenuItem
        '
        Me.ProfilToolStripMenuItem.Name = "ProfilToolStripMenuItem"
        '
        'Profil3AktivierenToolStripMenuItem
        '
        Me.Profil3AktivierenToolStripMenuItem.Name = "Profil3AktivierenToolStripMenuItem"
        '
        'DHCPToolStripMenuItem
        '
        Me.DHCPToolStripMenuItem.Name = "DHCPToolStripMenuItem"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ProfilAktivierenToolStripMenuItem, Me.ProfilEinfügenToolStripMenuItem, Me.ProfilKlonenToolStripMenuItem, Me.LöschenToolStripMenuItem})
        '
        'ProfilAktivierenToolStripMenuItem
        '
        Me.ProfilAktivierenToolStripMenuItem.Name = "ProfilAktivierenToolStripMenuItem"
        '
        'ProfilEinfügenToolStripMenuItem
        '
        Me.ProfilEinfügenToolStripMenuItem.Name = "ProfilEinfügenToolStripMenuItem"
        '
        'ProfilKlonenToolStripMenuItem
        '
        Me.ProfilKlonenToolStripMenuItem.Name = "ProfilKlonenToolStripMenuItem"
        '
        'LöschenToolStripMenuItem
        '
        Me.LöschenToolStripMenuItem.Name = "LöschenToolStripMenuItem"
        '
        'ContextMenuStrip3
        '
        Me.ContextMenuStrip3.Name = "ContextMenuStrip3"
        Me.ContextMenuStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GruppeEinfügenToolStripMenuItem, Me.GruppeLöschenToolStripMenuItem})
        '
        'GruppeEinfügenToolStripMenuItem
        '
        Me.GruppeEinfügenToolStripMenuItem.Name = "GruppeEinfügenToolStripMenuItem"
        '
        'GruppeLöschenToolStripMenuItem
        '
        Me.GruppeLöschenToolStripMenuItem.Name = "GruppeLöschenToolStripMenuItem"
        '
        'NetCon
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(400, 568)
        Me.ControlBox = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "NetCon"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "NetCon 2.0.1"
        Me.Controls.Add(Me.Option1)
        Me.Controls.Add(Me.Option2)
        Me.Controls.Add(Me.Option3)
        Me.Controls.Add(Me.Option4)
        Me.Controls.Add(Me.Option5)
        Me.Controls.Add(Me.Option6)
        Me.Controls.Add(Me.Option7)
        Me.Controls.Add(Me.Option8)
        Me.Controls.Add(Me.Option9)
        Me.Controls.Add(Me.Option10)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.butHelp)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.IPAdresse)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Text13)
        Me.Controls.Add(Me.Text14)
        Me.Controls.Add(Me.Text15)
        Me.Controls.Add(Me.Text16)
        Me.Controls.Add(Me.Text17)
        Me.Controls.Add(Me.Text18)
        Me.Controls.Add(Me.Maskenbox3)
        Me.Controls.Add(Me.Profil3)
        Me.Controls.Add(Me.DHCP)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.RadioButton1)
        Me.Controls.Add(Me.RadioButton2)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.LinkLabel2)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me.Shape1)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.ContextMenuStrip3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
