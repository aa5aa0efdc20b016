Partial Class pnlArtStav
    Inherits WMobMagDOb5.OpstPanel

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Text = ""
    End Sub

    Private WithEvents cmdNazad As WMobMagDOb5.OpstButtonLok
    Private WithEvents cmdNapred As WMobMagDOb5.OpstButtonLok
    Private WithEvents bGridPrik As System.Windows.Forms.DataGrid
    Private lblFokus As System.Windows.Forms.Label
    Private WithEvents txtFokus As WMobMagDOb5.OpstTextBox
    Private lblPaketi As WMobMagDOb5.OpstLbl
    Private lblKolic As System.Windows.Forms.Label
    Private WithEvents txtKolic As WMobMagDOb5.OpstTextBox
    Private lblAltKolic As System.Windows.Forms.Label
    Private WithEvents txtAltKolic As WMobMagDOb5.OpstTextBox
    Private lblImeArt As OpstLbl
    Private lblCena As OpstLbl
    Private lblImaKomerc As OpstLbl
    Private lblZalihaOdOe As OpstLbl
    Private WithEvents lblBrojPaketi As OpstLbl
    Private lblPaket As System.Windows.Forms.Label
    Private WithEvents txtPaket As WMobMagDOb5.OpstTextBox
End Class
