' Shows a pnlSiteDok panel set up from the three integers given to the constructor, and returns
' the user's pick. The IzbranDok event copies its three strings into the public fields and closes
' the form. BrStavki is read live from the panel.
Imports WMobMagDOb5.frmGlavna
Imports System.Windows.Forms

Public Class frmSiteDok

  Private WithEvents pnlSiteDok As pnlSiteDok

  Public Sifra_OE As String
  Public Sifra_Dok As String
  Public Broj_Dok As String

  Private bDenoviNanazad As Integer
  Private bBrOe As Integer
  Private bSifDok As Integer

  Public Sub New(ByVal Naslov As String, _
          ByVal wDenoviNanazad As Integer, ByVal wBrOe As Integer, ByVal wSifDok As Integer)
    MyBase.New(Naslov)

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call
    bDenoviNanazad = wDenoviNanazad
    bBrOe = wBrOe
    bSifDok = wSifDok
    DrugoInic()
    DrugoInic1()
  End Sub

  Private Sub DrugoInic()
    pnlSiteDok = New pnlSiteDok(Me, bDenoviNanazad, bBrOe, bSifDok)
    DodajPanel(pnlSiteDok, Me.Text)
    pnlSiteDok.Focus()
  End Sub

  Private Sub pnlTekVer_BaraIzlez(ByVal IzlStatus As IzlezniStatusi) Handles pnlSiteDok.BaraIzlez
    ' Kraj and Potvrda close without touching Sifra_OE, Sifra_Dok or Broj_Dok, so those stay
    ' Nothing unless IzbranDok fired. Any other status keeps the form open.
    If IzlStatus = IzlezniStatusi.Kraj Then
      Me.Close()
    ElseIf IzlStatus = IzlezniStatusi.Potvrda Then
      Me.Close()
    End If
  End Sub
  Public ReadOnly Property BrStavki() As Integer
    Get
      Return pnlSiteDok.BrStavki
    End Get
  End Property

  Private Sub pnlSiteNar_IzbranDok(ByVal SifraOE As String, ByVal SifraDok As String, _
                ByVal BrojDok As String) Handles pnlSiteDok.IzbranDok
    Sifra_OE = SifraOE
    Sifra_Dok = SifraDok
    Broj_Dok = BrojDok
    Me.Close()
  End Sub
End Class
