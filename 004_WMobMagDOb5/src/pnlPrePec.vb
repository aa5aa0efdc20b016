''' <summary>
''' Panel with a single button that reprints a chosen packing-list document. Clicking it opens
''' frmIzberiDok modally, reads the choice from IzbranDokrPod after the dialog closes, and disposes
''' the dialog. It then calls PecDok.PecatiDok with Sifra_Oe and Broj_Pak only when Broj_Pak is
''' non-zero, so a zero Broj_Pak prints nothing. Focus on the panel moves to the button.
''' </summary>
Public Class pnlPrePec

    Private bIzlezenStatus As frmGlavna.IzlezniStatusi
    Private bVoForma As OpstForm

    Public Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)
    Private WithEvents cmdPocni As OpstButtonLok

    Public Sub New(ByVal VoForma As OpstForm)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        bVoForma = VoForma
        DrugoInic()
    End Sub


    Private Sub DrugoInic()

        cmdPocni = New OpstButtonLok(Me, 10, 160, 190, 70, "k-prepecati")

    End Sub

    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property

    Private Sub pnlIzberiDok_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        cmdPocni.Focus()
    End Sub

    Private Sub cmdPocni_Kliknat() Handles cmdPocni.Kliknat
        Dim frm As frmIzberiDok = New frmIzberiDok(ResNasi.Daj("i-izberi-dok"))

        frm.ShowDialog()

        Dim wIzbranDok As BazaPakListaCE.PakListaPolinja

        wIzbranDok = frm.IzbranDokrPod
        frm.Dispose()
        If wIzbranDok.Broj_Pak <> 0 Then PecDok.PecatiDok(wIzbranDok.Sifra_Oe, wIzbranDok.Broj_Pak)

    End Sub
End Class
