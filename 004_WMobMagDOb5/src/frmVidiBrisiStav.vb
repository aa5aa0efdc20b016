' Shows one ArtPolinja item in a pnlVidiBrisiStav panel and passes the user's answer back. The
' TrebaDaSeBrise event stores the panel's flag and closes the form, while BaraIzlez closes it with
' the flag still False. OptZal, Kolic, Paketi and AltKolic are all forwarded to the panel, and
' OptZal can also be written into it.
Imports WMobMagDOb5.frmGlavna
Imports BazaKatartCE.ArtPolinjaOpis
Imports System.Windows.Forms
Imports BazaKatartCE

Public Class frmVidiBrisiStav

  Private WithEvents pnlVidiBr As pnlVidiBrisiStav

  Private bEdnaStavka As ArtPolinja
  Private bTrebaDaSeBrise As Boolean

  Public Sub New(ByVal Naslov As String, ByVal IzbranaStavka As ArtPolinja)
    MyBase.New(Naslov)

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call
    bEdnaStavka = IzbranaStavka
    DrugoInic()
    DrugoInic1()
  End Sub

  Private Sub DrugoInic()
    pnlVidiBr = New pnlVidiBrisiStav(Me, bEdnaStavka)
    pnlVidiBr.EdnaStavka = bEdnaStavka

    DodajPanel(pnlVidiBr, Me.Text)
    ' This stays False if the panel exits through BaraIzlez.
    bTrebaDaSeBrise = False
    pnlVidiBr.Focus()

  End Sub

  Private Sub pnlVidiBr_IzbranDokr(ByVal DaSeBrise As Boolean) Handles pnlVidiBr.TrebaDaSeBrise
    bTrebaDaSeBrise = DaSeBrise
    Me.Close()
  End Sub

  Public Property TrebaDaSeBrise() As Boolean
    Get
      Return bTrebaDaSeBrise
    End Get
    Set(ByVal Value As Boolean)
      bTrebaDaSeBrise = Value
    End Set
  End Property

  Public Property OptZal() As Decimal
    Get
      Return pnlVidiBr.OptZal
    End Get
    Set(ByVal Value As Decimal)
      pnlVidiBr.OptZal = Value

    End Set
  End Property
  Private Sub pnlVidiBr_BaraIzlez(ByVal IzlStatus As IzlezniStatusi) Handles pnlVidiBr.BaraIzlez
    Me.Close()
  End Sub

  Public ReadOnly Property Kolic() As Decimal
    Get
      Kolic = pnlVidiBr.Kolic
    End Get
  End Property
  Public ReadOnly Property Paketi() As Decimal
    Get
      Paketi = pnlVidiBr.Paketi
    End Get
  End Property
  Public ReadOnly Property AltKolic() As Decimal
    Get
      AltKolic = pnlVidiBr.AltKolic
    End Get
  End Property
End Class
