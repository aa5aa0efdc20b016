' Shows one pnlIzberiDok panel for picking a document. When the panel raises IzbranDokr, the
' chosen fields are kept and the form closes, and the caller reads them back through
' IzbranDokrPod.
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Public Class frmIzberiDok
    Inherits OpstForm

    Private WithEvents pnlDok As pnlIzberiDok
    Private bDokrPolinja As BazaPakListaCE.PakListaPolinja
    Private wIzbranDokr As BazaPakListaCE.PakListaPolinja
    Public Sub New(ByVal Naslov As String)
        MyBase.New(Naslov)

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        DrugoInic()
    End Sub

    Private Sub DrugoInic()
        pnlDok = New pnlIzberiDok(Me)
        DodajPanel(pnlDok, Me.Text)
        ' Zeroed first, so a close through BaraIzlez without a selection leaves Sifra_Oe and
        ' Broj_Pak at 0.
        wIzbranDokr.Sifra_Oe = 0
        wIzbranDokr.Broj_Pak = 0
        pnlDok.Focus()
    End Sub
    Private Sub pnlDok_IzbranDokr(ByVal IzbDokr As BazaPakListaCE.PakListaPolinja) Handles pnlDok.IzbranDokr
        wIzbranDokr = IzbDokr
        Me.Close()
    End Sub
    Public Property IzbranDokrPod() As BazaPakListaCE.PakListaPolinja
        Set(ByVal Value As BazaPakListaCE.PakListaPolinja)
            wIzbranDokr = Value
        End Set
        Get
            Return wIzbranDokr
        End Get
    End Property
    Private Sub pnlDok_BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi) Handles pnlDok.BaraIzlez
        Me.Close()
    End Sub
End Class
