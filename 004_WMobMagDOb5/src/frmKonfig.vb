Imports BazaKonfigCE
Imports WMobMagDOb5.frmGlavna
Imports System.Windows.Forms

Public Class frmKonfig

  Private WithEvents pnlTekKonfig As pnlKonfig

  Private bKonfigPolinja As KonfigPolinja

  Public Sub New(ByVal Naslov As String)
    MyBase.New(Naslov)
    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call
    DrugoInic()
    DrugoInic1()
  End Sub

  Private Sub DrugoInic()
    pnlTekKonfig = New pnlKonfig(Me)
    DodajPanel(pnlTekKonfig, Me.Text)
    pnlTekKonfig.Focus()
  End Sub

  ''' <summary>
  ''' Only Potvrda saves, through AzurKonfig, before closing. Kraj closes without saving, and any
  ''' other status leaves the form open.
  ''' </summary>
  Private Sub pnlTekKonfig_BaraIzlez(ByVal IzlStatus As IzlezniStatusi) Handles pnlTekKonfig.BaraIzlez
    If IzlStatus = IzlezniStatusi.Kraj Then
      Me.Close()
    ElseIf IzlStatus = IzlezniStatusi.Potvrda Then
      pnlTekKonfig.AzurKonfig()
      Me.Close()
    End If
  End Sub
End Class
