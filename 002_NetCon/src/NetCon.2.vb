Imports TaltaFen.Components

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
#End Region

End Class
