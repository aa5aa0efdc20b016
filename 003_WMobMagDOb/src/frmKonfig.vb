Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Public Class frmKonfig
    Inherits OpstForm

    Private WithEvents pnlTekKonfig As pnlKonfig
    Private bKonfigPolinja As BazaKonfigCE.KonfigPolinja
    Public Sub New(ByVal Naslov As String)
        'Parametarot za vo ce Menuto
        MyBase.New(Naslov)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        DrugoInic()
    End Sub

    Private Sub DrugoInic()
        pnlTekKonfig = New pnlKonfig(Me)
        DodajPanel(pnlTekKonfig, Me.Text)
        pnlTekKonfig.Focus()
    End Sub
    ''' <summary>
    ''' Potvrda saves through AzurKonfig and then closes. Kraj closes without saving. Other statuses
    ''' are ignored.
    ''' </summary>
    Private Sub pnlTekKonfig_BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi) Handles pnlTekKonfig.BaraIzlez
        If IzlStatus = frmGlavna.IzlezniStatusi.Kraj Then
            Me.Close()
        ElseIf IzlStatus = frmGlavna.IzlezniStatusi.Potvrda Then
            pnlTekKonfig.AzurKonfig()
            Me.Close()
        End If
    End Sub
End Class
