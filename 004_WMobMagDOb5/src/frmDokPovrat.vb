' Wraps a single pnlDokPovrat panel, built over the DataTable passed to the constructor, in an
' OpstForm tab. Focus events move the cursor to the panel's first field. Any exit request from the
' panel closes the form. Callers then read the panel's item state and table through the two
' read-only properties.
Partial Public Class frmDokPovrat
    Inherits OpstForm

    Private WithEvents pnlPovr As pnlDokPovrat
    Private bDokrPolinja As BazaPakListaCE.PakListaPolinja
    Private wIzbranDokr As BazaPakListaCE.PakListaPolinja
    Private bTblPodat As DataTable

    Public Sub New(ByVal Naslov As String, ByVal tblPodat As DataTable)
        MyBase.New(Naslov)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        bTblPodat = tblPodat
        ' DrugoInic builds the panel from bTblPodat, so the table must be stored before this call.
        DrugoInic()

    End Sub

    Private Sub DrugoInic()
        pnlPovr = New pnlDokPovrat(Me, bTblPodat)
        DodajPanel(pnlPovr, ResNasi.Daj("art-vrati"))
    End Sub

    Private Sub frmDokPovrat_IzbranPanel(ByVal KojPanel As Integer) Handles Me.IzbranPanel
        If KojPanel = 0 Then
            pnlPovr.FokusPrv()
        End If
    End Sub

    Private Sub TabCel_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
         Handles TabCel.GotFocus
        ' Only tab index 0 is treated as the return panel, so focus on other tabs is left alone.
        If TabCel.SelectedIndex = 0 Then
            pnlPovr.FokusPrv()
        End If
    End Sub

    Private Sub frmDokPovrat_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ' Tab 0 is selected before FokusPrv, which is the same index the other focus handlers
        ' check for the panel.
        TabCel.SelectedIndex = 0
        pnlPovr.FokusPrv()
    End Sub

    Private Sub pnlPovr_BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi) Handles pnlPovr.BaraIzlez
        If IzlStatus = frmGlavna.IzlezniStatusi.Napred Then
        End If
        ' Every exit status closes the form, so the caller tells the outcome apart through
        ' ImaArtZaPovrat and TabelaPovrat.
        Me.Close()
    End Sub
    ''' <summary>
    ''' Both properties read straight from pnlPovr, which is created during construction.
    ''' </summary>
    Public ReadOnly Property ImaArtZaPovrat() As Boolean
        Get
            Return pnlPovr.ImaStavki
        End Get
    End Property
    Public ReadOnly Property TabelaPovrat() As DataTable
        Get
            Return pnlPovr.TabelaPovrat
        End Get
    End Property
End Class
