Public Class frmZemiVer

    Public Sub New(ByVal Naslov As String)
        MyBase.New(Naslov)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        DrugoInic()

        DrugoInic1()
    End Sub


    Private WithEvents pnlNovaVer As pnlZemiVer


    Private Sub DrugoInic()


        'Panel za iscrtuvanje
        pnlNovaVer = New pnlZemiVer(Me)
        DodajPanel(pnlNovaVer, Me.Text)

        pnlNovaVer.Focus()
    End Sub

    ''' <summary>
    ''' Bound to pnlNovaVer by its Handles clause despite the name. Kraj and Potvrda both just
    ''' close, and other statuses leave the form open.
    ''' </summary>
    Private Sub pnlTekVer_BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi) Handles pnlNovaVer.BaraIzlez

        If IzlStatus = frmGlavna.IzlezniStatusi.Kraj Then
            Me.Close()
        ElseIf IzlStatus = frmGlavna.IzlezniStatusi.Potvrda Then

            Me.Close()

        End If
    End Sub

End Class
