' Lets the user pick a PakListaPolinja record: the form hosts a pnlIzberiDok panel, whose
' IzbranDokr event stores the picked record and closes the form. The caller then reads the record
' through IzbranDokrPod.
Imports BazaPakListaCE
Imports WMobMagDOb5.frmGlavna
Imports System.Windows.Forms

Public Class frmIzberiDok

  Private WithEvents pnlDok As pnlIzberiDok

  Private bDokrPolinja As PakListaPolinja
  Private wIzbranDokr As PakListaPolinja

  Public Sub New(ByVal Naslov As String)
    MyBase.New(Naslov)
    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call
    DrugoInic()
    DrugoInic1()
  End Sub

  Private Sub DrugoInic()
    pnlDok = New pnlIzberiDok(Me)
    DodajPanel(pnlDok, Me.Text)
    ' Sifra_Oe and Broj_Pak start at zero, and IzbranDokrPod still returns these zeros if the
    ' panel closes the form through BaraIzlez without raising IzbranDokr.
    wIzbranDokr.Sifra_Oe = 0
    wIzbranDokr.Broj_Pak = 0
    pnlDok.Focus()
  End Sub

  Private Sub pnlDok_IzbranDokr(ByVal IzbDokr As PakListaPolinja) Handles pnlDok.IzbranDokr
    wIzbranDokr = IzbDokr
    Me.Close()
  End Sub

  Public Property IzbranDokrPod() As PakListaPolinja
    Get
      Return wIzbranDokr
    End Get
    Set(ByVal Value As PakListaPolinja)
      wIzbranDokr = Value
    End Set
  End Property

  Private Sub pnlDok_BaraIzlez(ByVal IzlStatus As IzlezniStatusi) Handles pnlDok.BaraIzlez
    Me.Close()
  End Sub
End Class
