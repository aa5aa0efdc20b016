''' <summary>
''' Shows the application name, version, build and date in four disabled label-text fields, with an
''' exit button and a button that opens frmZemiVer as a modal dialog. DrugoInic lays out the
''' controls and then calls Prikazi to fill them from the class's fixed string fields, so the fields
''' must exist before Prikazi runs. The fetch button is hidden when zemiUrl.ftpServer is blank or
''' whitespace. The exit button raises BaraIzlez with Kraj for the owning form to act on, and
''' focusing the panel moves focus to that button.
''' </summary>
Public Class pnlVer
    Private bIzlezenStatus As frmGlavna.IzlezniStatusi
    Private wVer As String = "14007"
    Private wBuild As String = "1.6"
    Private wDatum As String = "03.06.2014"
    ''' <summary>
    ''' Shared and Public, so it can be read without an instance of this panel.
    ''' </summary>
    Public Shared AppOvaa As String = "DORRONO-DOB-MK"
    Private bVoForma As OpstForm
    Public Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)

    Private txtApp As OpstParLblTxt
    Private txtVer As OpstParLblTxt
    Private txtBuild As OpstParLblTxt
    Private txtDatum As OpstParLblTxt

    Private WithEvents cmdZemiVer As OpstButtonLok
    Private WithEvents cmdIzlez As OpstButtonLok

    Sub New(ByVal VoForma As OpstForm)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        ' Add any initialization after the InitializeComponent() call.
        bVoForma = VoForma

        DrugoInic()

    End Sub

    Private Sub DrugoInic()

        txtApp = New OpstParLblTxt(Me, 80, 10, 110, ResNasi.Daj("aplikacija") & ":")
        txtVer = New OpstParLblTxt(Me, 80, 35, 110, ResNasi.Daj("verzija") & ":")
        txtBuild = New OpstParLblTxt(Me, 80, 60, 110, "Build:")
        txtDatum = New OpstParLblTxt(Me, 80, 85, 110, ResNasi.Daj("datum") & ":")

        cmdIzlez = New OpstButtonLok(Me, 120, 190, 100, 30, "k-izlez")
        cmdZemiVer = New OpstButtonLok(Me, 10, 190, 100, 30, "k-zemiver")
        ' Trim makes a server value of only spaces count as empty, which also hides the button.
        If zemiUrl.ftpServer.Trim = "" Then
            cmdZemiVer.Visible = False
        End If


        Prikazi()

    End Sub

    Private Sub Prikazi()

        txtApp.Text = AppOvaa
        txtVer.Text = wVer
        txtBuild.Text = wBuild
        txtDatum.Text = wDatum
        ' Disabling the fields keeps the shown values from being edited.
        txtApp.Enabled = False
        txtVer.Enabled = False
        txtBuild.Enabled = False
        txtDatum.Enabled = False


    End Sub

    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property


    Private Sub pnlIzberiDok_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.GotFocus

        cmdIzlez.Focus()

    End Sub

    Private Sub cmdIzlez_Kliknat() Handles cmdIzlez.Kliknat

        CistoPonisti()

    End Sub

    Private Sub CistoPotvrdi()
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Potvrda)
    End Sub
    Private Sub CistoPonisti()
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Kraj)
    End Sub


    Private Sub Selekt_GotFocus(ByVal sender As Object, ByVal e As EventArgs)
        CType(sender, TextBox).SelectAll()
    End Sub


    Private Sub cmdIzlez_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdIzlez.KeyPress
        If e.KeyChar = "I" Then
        ElseIf e.KeyChar = "i" Then

        End If
    End Sub

    Private Sub cmdZemiVer_Kliknat() Handles cmdZemiVer.Kliknat
        Dim Forma As New frmZemiVer("Zemi Verzija")
        ' ShowDialog blocks until the dialog closes, and a form shown this way is not disposed on
        ' close, hence the explicit Dispose.
        Forma.ShowDialog()
        Forma.Dispose()
    End Sub
End Class
