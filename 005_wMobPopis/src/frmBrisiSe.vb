Public Class frmBrisiSe

    Public Sub New(ByVal Naslov As String)
        MyBase.New(Naslov)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        DrugoInic()

        DrugoInic1()
    End Sub


    Private WithEvents pnlBrisi As pnlBrisiSe


    Private Sub DrugoInic()

        'Panel za iscrtuvanje
        pnlBrisi = New pnlBrisiSe(Me)
        DodajPanel(pnlBrisi, Me.Text)

        pnlBrisi.Focus()
    End Sub

    ''' <summary>
    ''' The panel raises only Kraj, from its exit button, and that closes the form.
    ''' </summary>
    Private Sub pnlBrisi_BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi) Handles pnlBrisi.BaraIzlez

        If IzlStatus = frmGlavna.IzlezniStatusi.Kraj Then
            Me.Close()
        End If
    End Sub

End Class
