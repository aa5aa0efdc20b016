Public Class frmTekOeDok

    Public Sub New(ByVal Naslov As String)
        MyBase.New(Naslov)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        DrugoInic()

        DrugoInic1()
    End Sub


    Private WithEvents pnlTekOeDok As pnlOeDok

    Private bPopisPolinja As BazaPopisCE.PopisPolinja
    Private wIzbranDokr As BazaPopisCE.PopisPolinja


    Private Sub DrugoInic()

        'Panel za iscrtuvanje
        pnlTekOeDok = New pnlOeDok(Me)
        DodajPanel(pnlTekOeDok, Me.Text)

        pnlTekOeDok.Focus()
    End Sub


    ''' <summary>
    ''' Potvrda stores the panel's values with AzurOeDok before closing, Kraj closes without
    ''' storing, and any other status leaves the form open.
    ''' </summary>
    Private Sub pnlTekOeDok_BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi) Handles pnlTekOeDok.BaraIzlez

        If IzlStatus = frmGlavna.IzlezniStatusi.Kraj Then
            Me.Close()
        ElseIf IzlStatus = frmGlavna.IzlezniStatusi.Potvrda Then

            pnlTekOeDok.AzurOeDok()
            Me.Close()

        End If
    End Sub

End Class
