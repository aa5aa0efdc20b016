Public Class frmBrisiDok

    Public Sub New(ByVal Naslov As String)
        MyBase.New(Naslov)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        DrugoInic()

        DrugoInic1()
    End Sub


    Private WithEvents pnlBrisi As pnlBrisiDok


    Private Sub DrugoInic()

        'Panel za iscrtuvanje
        pnlBrisi = New pnlBrisiDok(Me)
        DodajPanel(pnlBrisi, Me.Text)

        pnlBrisi.Focus()
    End Sub

    ''' <summary>
    ''' Kraj closes the form. NovaLista comes after every list was deleted, so it also closes and
    ''' has the main form start a new empty list in place of the one it showed.
    ''' </summary>
    Private Sub pnlBrisi_BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi) Handles pnlBrisi.BaraIzlez

        If IzlStatus = frmGlavna.IzlezniStatusi.Kraj Then
            Me.Close()
        ElseIf IzlStatus = frmGlavna.IzlezniStatusi.NovaLista Then

            Me.Close()
            modPrv.PocniNovDok()

        End If
    End Sub

End Class
