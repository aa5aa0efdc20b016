Imports WMobMagDOb5.frmGlavna
Imports System.Windows.Forms

Public Class frmVer

  Private WithEvents pnlTekVer As pnlVer

  Public Sub New(ByVal Naslov As String)
    MyBase.New(Naslov)

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call
    DrugoInic()
    DrugoInic1()
  End Sub

  Private Sub DrugoInic()
    pnlTekVer = New pnlVer(Me)
    DodajPanel(pnlTekVer, Me.Text)
    pnlTekVer.Focus()
  End Sub

  ''' <summary>
  ''' Kraj and Potvrda both just close the form. Any other status leaves it open.
  ''' </summary>
  Private Sub pnlTekVer_BaraIzlez(ByVal IzlStatus As IzlezniStatusi) Handles pnlTekVer.BaraIzlez
    If IzlStatus = IzlezniStatusi.Kraj Then
      Me.Close()
    ElseIf IzlStatus = IzlezniStatusi.Potvrda Then
      Me.Close()
    End If
  End Sub
End Class
