' Wraps a pnlOeNarBr panel and exposes the data it holds. ImaNaracka, StavkiNarSite and
' SitePolinjaNar are read straight from the panel at call time, so the form stores no copy of
' them. Focus always goes to the panel's first field through FokusPrv: when panel 0 is chosen,
' when the tab control gains focus on tab 0, and when the form itself gains focus. Any BaraIzlez
' status, Napred included, simply closes the form.
Imports WMobMagDOb5.frmGlavna
Imports BazaPakListaCE
Imports BazaNaracki
Imports OpstiGolemFormi
Imports BazaKatart.KatPoPodvoj
Imports WMobMagDOb5.clStaticGolem
Imports LokalBazaSystemCE
Imports BazaIzborstavkCE
Imports System.Windows.Forms

Public Class frmOeNarBr

  Private WithEvents pnlOeNarBroj As pnlOeNarBr

  Private bDokrPolinja As PakListaPolinja
  Private wIzbranDokr As PakListaPolinja
  Private bOpcDrziKonekcija As Boolean

  Public Sub New(ByVal Naslov As String, ByVal wOpcDrziKonekcija As Boolean)
    MyBase.New(Naslov)

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call
    bOpcDrziKonekcija = wOpcDrziKonekcija
    DrugoInic()
    DrugoInic1()
  End Sub

  Private Sub DrugoInic()
    pnlOeNarBroj = New pnlOeNarBr(Me, bOpcDrziKonekcija)
    DodajPanel(pnlOeNarBroj, Me.Text)
    ' Sifra_Oe and Broj_Pak start at zero and stay that way unless a caller sets IzbranDokrPod,
    ' since this form never fills them from the panel.
    wIzbranDokr.Sifra_Oe = 0
    wIzbranDokr.Broj_Pak = 0
  End Sub

  Public Property IzbranDokrPod() As PakListaPolinja
    Get
      Return wIzbranDokr
    End Get
    Set(ByVal Value As PakListaPolinja)
      wIzbranDokr = Value
    End Set
  End Property
  Public ReadOnly Property ImaNaracka() As Boolean
    Get
      Return pnlOeNarBroj.ImaNaracka
    End Get
  End Property


  Private Sub frmOeNarBr_IzbranPanel(ByVal KojPanel As Integer) Handles Me.IzbranPanel
    If KojPanel = 0 Then
      pnlOeNarBroj.FokusPrv()
    End If
  End Sub
  Private Sub TabCel_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabCel.GotFocus
    If TabCel.SelectedIndex = 0 Then
      pnlOeNarBroj.FokusPrv()
    End If
  End Sub
  Private Sub frmOeNarBr_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
    TabCel.SelectedIndex = 0
    pnlOeNarBroj.FokusPrv()
  End Sub

  Private Sub pnlOeNarBroj_BaraIzlez(ByVal IzlStatus As IzlezniStatusi) Handles pnlOeNarBroj.BaraIzlez
    If IzlStatus = IzlezniStatusi.Napred Then

    End If
    Me.Close()
  End Sub

  Public ReadOnly Property StavkiNarSite() As BazaNaracki.StavkiNar()
    Get
      Return pnlOeNarBroj.StavkiNarSite
    End Get
  End Property

  Public ReadOnly Property SitePolinjaNar() As BazaNaracki.NarackaPolinja
    Get
      Return pnlOeNarBroj.SitePolinjaNar
    End Get
  End Property

End Class
