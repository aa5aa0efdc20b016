Public Class frmVer

    Public Sub New(ByVal Naslov As String)
        MyBase.New(Naslov)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        DrugoInic()

        DrugoInic1()
    End Sub


    Private WithEvents pnlTekVer As pnlVer


    Private Sub DrugoInic()


        'Panel za iscrtuvanje
        pnlTekVer = New pnlVer(Me)
        DodajPanel(pnlTekVer, Me.Text)

        pnlTekVer.Focus()
    End Sub

    ''' <summary>
    ''' Kraj and Potvrda both just close, as this form has nothing to save. Other statuses leave it
    ''' open.
    ''' </summary>
    Private Sub pnlTekVer_BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi) Handles pnlTekVer.BaraIzlez

        If IzlStatus = frmGlavna.IzlezniStatusi.Kraj Then
            Me.Close()
        ElseIf IzlStatus = frmGlavna.IzlezniStatusi.Potvrda Then

            Me.Close()

        End If
    End Sub
End Class
