' Shows a pnlNerascisteni panel built from the DataSet passed to the constructor, and records how
' the user left it. The panel's BaraIzlez event is turned into bIzlezenStatus and closes the form.
' The caller then reads the outcome through IzlezenStatus.
Imports WMobMagDOb5.frmGlavna
Imports System.Data
Imports System.Windows.Forms
Imports WMobMagDOb5.clStaticGolem
Imports BazaICFGlob1
Imports OpstiGolemFormi
Imports LokalBazaSystemCE
Imports BazaIzborstavkCE

Public Class frmNerascisteni

  Private WithEvents pnlTekPreglObj As pnlNerascisteni
  Private bIzlezenStatus As frmGlavna.IzlezniStatusi = frmGlavna.IzlezniStatusi.Nisto

  Public Sub New(ByVal Naslov As String, ByVal dsZaSporedba As DataSet)
    MyBase.New(Naslov)
    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call
    DrugoInic(dsZaSporedba)
    DrugoInic1()
  End Sub

  Private Sub DrugoInic(ByVal dsZaSporedba As DataSet)
    pnlTekPreglObj = New pnlNerascisteni(Me, dsZaSporedba, "")
    DodajPanel(pnlTekPreglObj, Me.Text)
    pnlTekPreglObj.Focus()
  End Sub
  Private Sub pnlTekPreglObj_BaraIzlez(ByVal IzlStatus As IzlezniStatusi) Handles pnlTekPreglObj.BaraIzlez
    ' The status is reset first so each exit reflects only this request. Kraj closes with Nisto,
    ' while Potvrda and Nazad close with their own status. Any other status leaves Nisto and keeps
    ' the form open.
    bIzlezenStatus = frmGlavna.IzlezniStatusi.Nisto
    If IzlStatus = IzlezniStatusi.Kraj Then
      Me.Close()
    ElseIf IzlStatus = IzlezniStatusi.Potvrda Then
      bIzlezenStatus = frmGlavna.IzlezniStatusi.Potvrda
      Me.Close()
    ElseIf IzlStatus = IzlezniStatusi.Nazad Then
      bIzlezenStatus = frmGlavna.IzlezniStatusi.Nazad
      Me.Close()
    End If
  End Sub
  Public ReadOnly Property IzlezenStatus() As frmGlavna.IzlezniStatusi
    Get
      Return bIzlezenStatus
    End Get
  End Property

End Class
