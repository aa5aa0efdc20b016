''' <summary>
''' Hosts the configuration panel and closes when the panel asks to exit, saving first only when the
''' panel confirms.
''' </summary>
Public Class frmKonfig

    Public Sub New(ByVal Naslov As String)
        MyBase.New(Naslov)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        DrugoInic()

        DrugoInic1()
    End Sub


    Private WithEvents pnlTekKonfig As pnlKonfig

    Private bKonfigPolinja As BazaKonfigCE.KonfigPolinja


    Private Sub DrugoInic()


        pnlTekKonfig = New pnlKonfig(Me)
        DodajPanel(pnlTekKonfig, Me.Text)

        pnlTekKonfig.Focus()
    End Sub


    Private Sub pnlTekKonfig_BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi) Handles pnlTekKonfig.BaraIzlez

        ' Kraj closes without saving, and Potvrda saves through AzurKonfig before closing; any
        ' other status leaves the form open.
        If IzlStatus = frmGlavna.IzlezniStatusi.Kraj Then
            Me.Close()
        ElseIf IzlStatus = frmGlavna.IzlezniStatusi.Potvrda Then

            pnlTekKonfig.AzurKonfig()
            Me.Close()

        End If
    End Sub

End Class
