' Hosts a pnlPoIme panel and turns its outcome into results for the caller. The TrebaDaSeBrise
' event records the panel's flag and closes the form, while BaraIzlez closes it with the flag
' still False. Kolic and OdbranArtikl are read live from the panel.
Imports WMobMagDOb5.frmGlavna
Imports BazaKatartCE.ArtPolinjaOpis
Imports System.Windows.Forms

Public Class frmPoIme

  Private WithEvents pnlPrebarPoIme As pnlPoIme
  Private bTrebaDaSeBrise As Boolean

  Public Sub New(ByVal Naslov As String)
    MyBase.New(Naslov)

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call
    DrugoInic()
    DrugoInic1()
  End Sub

  Private Sub DrugoInic()
    pnlPrebarPoIme = New pnlPoIme(Me)
    DodajPanel(pnlPrebarPoIme, Me.Text)
    ' False is the result the caller sees when the user leaves through BaraIzlez instead of the
    ' TrebaDaSeBrise event.
    bTrebaDaSeBrise = False
    pnlPrebarPoIme.Focus()
  End Sub

  Private Sub pnlVidiBr_IzbranDokr(ByVal DaSeBrise As Boolean) Handles pnlPrebarPoIme.TrebaDaSeBrise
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

  Private Sub pnlVidiBr_BaraIzlez(ByVal IzlStatus As IzlezniStatusi) Handles pnlPrebarPoIme.BaraIzlez
    Me.Close()
  End Sub

  Public ReadOnly Property Kolic() As Decimal
    Get
      Kolic = pnlPrebarPoIme.Kolic
    End Get
  End Property
  Public ReadOnly Property OdbranArtikl() As String
    Get
      OdbranArtikl = pnlPrebarPoIme.OdbranArtikl
    End Get
  End Property
End Class
