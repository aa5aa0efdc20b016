' Shows a pnlSiteNaracki panel set up from the constructor arguments and returns the user's pick.
' The IzbranaNaracka event copies its three strings into Sifra_OE, Sifra_Nar and Broj_Nar and
' closes the form. BrStavki is read live from the panel.
Imports WMobMagDOb5.frmGlavna
Imports System.Windows.Forms

Public Class frmSiteNaracki

  Private WithEvents pnlSiteNar As pnlSiteNaracki

  Public Sifra_OE As String
  Public Sifra_Nar As String
  Public Broj_Nar As String

  Private bDenoviNanazad As Integer
  Private bBrOe As Integer
  Private bSifNar As Integer
  Private bSamoNeReal As String = ""

  Public Sub New(ByVal Naslov As String, ByVal wDenoviNanazad As Integer, ByVal wBrOe As Integer, ByVal wSifNar As Integer, _
                 ByVal wSamoNereal As String)
    MyBase.New(Naslov)

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call
    bDenoviNanazad = wDenoviNanazad
    bBrOe = wBrOe
    bSifNar = wSifNar
    bSamoNeReal = wSamoNereal
    DrugoInic()
    DrugoInic1()
  End Sub

  Private Sub DrugoInic()
    pnlSiteNar = New pnlSiteNaracki(Me, bDenoviNanazad, bBrOe, bSifNar, bSamoNeReal)
    DodajPanel(pnlSiteNar, Me.Text)
    pnlSiteNar.Focus()
  End Sub

  Private Sub pnlTekVer_BaraIzlez(ByVal IzlStatus As IzlezniStatusi) Handles pnlSiteNar.BaraIzlez
    ' Kraj and Potvrda close the form, leaving the public fields Nothing unless IzbranaNaracka
    ' already filled them. Any other status keeps the form open.
    If IzlStatus = IzlezniStatusi.Kraj Then
      Me.Close()
    ElseIf IzlStatus = IzlezniStatusi.Potvrda Then
      Me.Close()
    End If
  End Sub
  Public ReadOnly Property BrStavki() As Integer
    Get
      Return pnlSiteNar.BrStavki
    End Get
  End Property

  Private Sub pnlSiteNar_IzbranaNaracka(ByVal SifraOE As String, ByVal SifraNar As String, _
                ByVal BrojNar As String) Handles pnlSiteNar.IzbranaNaracka
    Sifra_OE = SifraOE
    Sifra_Nar = SifraNar
    Broj_Nar = BrojNar
    Me.Close()
  End Sub
End Class
