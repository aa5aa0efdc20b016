' Wraps a pnlOeDokBr panel and exposes the document data it holds. ImaDok, StavkiDokSite and
' SitePolinjaDok are read straight from the panel at call time, so the form keeps no state of its
' own for them. Each of the three focus handlers pushes focus to the panel's first field through
' FokusPrv: when panel 0 is chosen, when the tab control gains focus on tab 0, and when the form
' itself gains focus. Any BaraIzlez status closes the form.
Imports WMobMagDOb5.frmGlavna
Imports OpstiGolemFormi
Imports BazaKatart.KatPoPodvoj
Imports WMobMagDOb5.clStaticGolem
Imports LokalBazaSystemCE
Imports BazaIzborstavkCE
Imports System.Windows.Forms

Public Class frmOeDokBr

  Private WithEvents pnlOeDokBroj As pnlOeDokBr

  Private bDokrPolinja As BazaDokr.DokrPolinja
  Private wIzbranDokr As BazaDokr.DokrPolinja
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
    pnlOeDokBroj = New pnlOeDokBr(Me, bOpcDrziKonekcija)
    DodajPanel(pnlOeDokBroj, Me.Text)
    ' Only Sifra_Oe is cleared here. IzbranDokrPod returns this value until a caller sets it,
    ' because nothing in this form assigns it from the panel.
    wIzbranDokr.Sifra_Oe = 0
  End Sub

  Public Property IzbranDokrPod() As BazaDokr.DokrPolinja
    Get
      Return wIzbranDokr
    End Get
    Set(ByVal Value As BazaDokr.DokrPolinja)
      wIzbranDokr = Value
    End Set
  End Property
  Public ReadOnly Property ImaDok() As Boolean
    Get
      Return pnlOeDokBroj.ImaDok
    End Get
  End Property


  Private Sub frmOeDokBr_IzbranPanel(ByVal KojPanel As Integer) Handles Me.IzbranPanel
    If KojPanel = 0 Then
      pnlOeDokBroj.FokusPrv()
    End If
  End Sub
  Private Sub TabCel_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabCel.GotFocus
    If TabCel.SelectedIndex = 0 Then
      pnlOeDokBroj.FokusPrv()
    End If
  End Sub
  Private Sub frmOeNarBr_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
    TabCel.SelectedIndex = 0
    pnlOeDokBroj.FokusPrv()
  End Sub

  Private Sub pnlOeDokBroj_BaraIzlez(ByVal IzlStatus As IzlezniStatusi) Handles pnlOeDokBroj.BaraIzlez
    If IzlStatus = IzlezniStatusi.Napred Then

    End If
    Me.Close()
  End Sub

  Public ReadOnly Property StavkiDokSite() As BazaDokr.ZaStavr()
    Get
      Return pnlOeDokBroj.StavkiDokSite
    End Get
  End Property

  Public ReadOnly Property SitePolinjaDok() As BazaDokr.DokrPolinja
    Get
      Return pnlOeDokBroj.SitePolinjaDok
    End Get
  End Property

End Class
