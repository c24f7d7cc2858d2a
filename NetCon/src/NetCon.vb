Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Xml

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class NetCon

    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Contained components are released only on an explicit Dispose. On the finalizer path
        ' other managed objects may already be gone.
        If Disposing AndAlso components IsNot Nothing Then
            ' Disposing the container disposes each component that was added to it.
            components.Dispose()
        End If
        ' Always runs, even when Disposing is False, so the base form can release its window
        ' handle.
        MyBase.Dispose(Disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Text13 holds the selected profile's name, and Text14 to Text18 hold its IP, mask, gateway,
    ''' DNS and second DNS, in the order GetProfile reads the profile's children 0 to 5; a field
    ''' stored as none shows its hint text instead.
    ''' </summary>
    Public WithEvents Text18 As System.Windows.Forms.TextBox
    Public WithEvents Text17 As System.Windows.Forms.TextBox
    Public WithEvents Text16 As System.Windows.Forms.TextBox
    Public WithEvents Text15 As System.Windows.Forms.TextBox
    Public WithEvents Text14 As System.Windows.Forms.TextBox
    Public WithEvents Text13 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Each option stands for one network adapter; checking one shows that adapter's address, mask,
    ''' gateway and DNS in the labels, and in Label10 the matching profile's group, DHCP or Kein
    ''' Profil.
    ''' </summary>
    Public WithEvents Option5 As System.Windows.Forms.RadioButton
    Public WithEvents Option4 As System.Windows.Forms.RadioButton
    Public WithEvents Option3 As System.Windows.Forms.RadioButton
    Public WithEvents Option2 As System.Windows.Forms.RadioButton
    Public WithEvents Option1 As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Switches the selected adapter to DHCP.
    ''' </summary>
    Public WithEvents DHCP As System.Windows.Forms.Button
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Shape1 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents IPAdresse As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents PollTimer As System.Windows.Forms.Timer
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents CaptionButtonPlus1 As TaltaFen.Components.CaptionButtonPlus
    Friend WithEvents CaptionButton1 As TaltaFen.Components.CaptionButton
    Friend WithEvents CaptionButton2 As TaltaFen.Components.CaptionButton
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents CaptionButton3 As TaltaFen.Components.CaptionButton
    Friend WithEvents CaptionButton4 As TaltaFen.Components.CaptionButton
    ''' <summary>
    ''' Visible only while the form is hidden; restoring the form hides it again.
    ''' </summary>
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents butHelp As System.Windows.Forms.Button
    Friend WithEvents Maskenbox3 As System.Windows.Forms.ComboBox
    Friend WithEvents DHCPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' GetProfile copies Profil3's caption here, so both show the same quoted group and profile
    ''' name.
    ''' </summary>
    Friend WithEvents Profil3AktivierenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SchnittstelleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProfilToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents UpdateTimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' Top-level nodes are the groups of the selected interface. GetProfile fills profile children
    ''' only under the selected group, with ContextMenuStrip3 on group nodes and ContextMenuStrip2
    ''' on profile nodes.
    ''' </summary>
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents LöschenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProfilEinfügenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip3 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents GruppeEinfügenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GruppeLöschenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProfilAktivierenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Unchecking it writes false to the AutoUpdate attribute in Settings.xml.
    ''' </summary>
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Disabled when no adapter has a default gateway.
    ''' </summary>
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ProfilKlonenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' RadioButton1 selects German and RadioButton2 English. GetProfile checks one of them from the
    ''' Sprache attribute, and bytSprache mirrors the choice as 0 or 1.
    ''' </summary>
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' The base form has to be constructed before InitializeComponent adds controls to it.
        MyBase.New()
        InitializeComponent()
        ' The application's event is raised again as this form's own event, which
        ' Me_StartupNextInstance handles to activate the running window. The lambda's parameters
        ' take their types from the event's delegate.
        AddHandler My.Application.StartupNextInstance, Sub(sender, e) RaiseEvent StartupNextInstance(sender, e)
    End Sub

#Region " IM-Regions "

#Region " Deklaration "

    ''' <summary>
    ''' Uses the application's delegate type, so the forwarded sender and arguments pass through
    ''' unchanged.
    ''' </summary>
    Public Event StartupNextInstance As StartupNextInstanceEventHandler

    ''' <summary>
    ''' Returns the 32-bit id of the running process.
    ''' </summary>
    Private Declare Function GetCurrentProcessId Lib "kernel32" () As Integer

    ''' <summary>
    ''' VB array bounds are upper indexes, so this holds two entries, index 0 and 1.
    ''' </summary>
    Dim dnss(1) As String
    ''' <summary>
    ''' Two entries, index 0 and 1, as with dnss.
    ''' </summary>
    Dim mask(1) As String

    ''' <summary>
    ''' Class-level loop counters shared by methods: GetProfile counts with i and GruppeEinfügen
    ''' with j, so a loop that calls one of them must not count with the same variable.
    ''' </summary>
    Dim i As Integer
    Dim intHeight As Integer
    Dim j As Integer
    Dim k As Integer

    ''' <summary>
    ''' Language-dependent hint texts. A profile field stored as none shows the matching text, and
    ''' GetProfile compares each field against it to choose light grey or black.
    ''' </summary>
    Dim resDNS As String
    Dim resDNS2 As String
    Dim resGW As String
    Dim resIP As String
    Dim resMask As String
    ''' <summary>
    ''' Name text given to each group created by GruppeEinfügen.
    ''' </summary>
    Dim resNewGroup As String
    Dim resNewProf As String
    Dim resNoConn As String
    Dim resWaitDHCP As String
    Dim strAktiv As String
    Dim strAktVer As String
    ''' <summary>
    ''' Directory of Settings.xml; every load and save builds the path from it.
    ''' </summary>
    Dim strCurDir As String
    ''' <summary>
    ''' strIP to strDNS2 hold the selected profile's stored values, copied before any none is
    ''' replaced by a hint text.
    ''' </summary>
    Dim strDNS As String
    Dim strDNS2 As String
    ''' <summary>
    ''' Name of the selected group, read from the group's first child text node and shown in
    ''' TextBox1.
    ''' </summary>
    Dim strGruppe As String
    Dim strGW As String
    Dim strInterface As String
    Dim strIP As String
    ''' <summary>
    ''' Messages shown when a delete would remove the last group or the last profile of a group.
    ''' </summary>
    Dim strLastGroup As String
    Dim strLastProfile As String
    Dim strMask As String
    Dim strNewVer1 As String
    Dim strNewVer2 As String
    Dim strNoIPCon As String
    Dim strNoProf As String
    ''' <summary>
    ''' Prefix for the names of a new group's profiles; GruppeEinfügen appends 1, 2 and 3.
    ''' </summary>
    Dim strProf As String
    Dim strProfil3 As String
    Dim strWrongAddr As String

    Dim bytAnzahlInterface As Byte
    ''' <summary>
    ''' Profile count of the selected group; deleting a profile is refused while it is 1.
    ''' </summary>
    Dim bytAnzahlProfil As Byte
    ''' <summary>
    ''' bytGruppe and bytProfile are 1-based positions. Deleting the first entry leaves 0, which
    ''' GetProfile raises to 1; deleting group 1 of 2 thus selects the former group 2.
    ''' </summary>
    Dim bytGruppe As Byte
    ''' <summary>
    ''' 1-based position among the Interfaces children; every XML path subtracts 1 from it.
    ''' </summary>
    Dim bytInterface As Byte
    Dim bytIPError As Byte
    ''' <summary>
    ''' 0 for German and 1 for English; GetProfile adds it to 19 to pick String19 or String20.
    ''' bytSpracheAlt is the copy GetProfile takes after reading the file.
    ''' </summary>
    Dim bytSprache As Byte
    Dim bytSpracheAlt As Byte
    Dim bytProfile As Byte
    Dim bytVersatz As Byte
    ''' <summary>
    ''' Six entries, index 0 to 5.
    ''' </summary>
    Dim IPError(5) As Byte

    ''' <summary>
    ''' Declared as Object, so member calls on these are resolved at run time. A misspelt member
    ''' fails only when that line executes.
    ''' </summary>
    Dim oAdapter As Object
    Dim oAdapters As Object

    ''' <summary>
    ''' True while GetProfile runs, so a call raised by its own control changes returns at once;
    ''' GetProfile clears it in Finally.
    ''' </summary>
    Dim GetProfileAktiv As Boolean = False
    Dim GetSpracheAktiv As Boolean = False
    Dim booAusgeblendet As Boolean = False
    Dim booDHCPClicked As Boolean = False
    ''' <summary>
    ''' Starts True, so the no-adapter state holds until some code clears it.
    ''' </summary>
    Dim booKeinAdapter As Boolean = True

    Dim sPattern As String = "^((25[0-5]{1}|2[0-4]{1}[0-9]{1}|1{0,1}[0-9]{0,1}[0-9]{1})\.{1}){3}(25[0-5]{1}|2[0-4]{1}[0-9]{1}|1{0,1}[0-9]{0,1}[0-9]{1}){1}$"

    ''' <summary>
    ''' One document per form instance, shared by every method that reads or writes it.
    ''' </summary>
    Dim xml As New XmlDocument
    ''' <summary>
    ''' Scratch references reused while GruppeEinfügen builds a group; each holds only the element
    ''' created last, and xmlText is reassigned for every text node.
    ''' </summary>
    Dim xmlInterfaces As XmlElement
    Dim xmlInterface As XmlElement
    Dim xmlGruppen As XmlElement
    Dim xmlGruppe As XmlElement
    Dim xmlProfile As XmlElement
    Dim xmlProfil As XmlElement
    Dim xmlFeld As XmlElement
    Dim xmlText As XmlText

    Dim fileReader As String

    ''' <summary>
    ''' While True, GetProfile returns at once without reading the file.
    ''' </summary>
    Dim booLaden As Boolean
    Dim contr As Control

#End Region

#End Region

End Class
