''' <summary>
''' Abstract base panel that shows a NasDataGrid and reacts to its keys. The constructor does not
''' build the grid; a subclass calls InicRazno. InicRazno creates the grid, runs the subclass's
''' InicStav, and then places the grid at the given position and size and copies the host form's
''' text into the panel. Because the grid is created first, InicStav can already use bGridPrik. On
''' key release, Enter passes the current row index to SmestiVoTxt, which does nothing unless
''' overridden, and Escape raises BaraIzlez with Nazad. Focus on the panel moves to the grid.
''' </summary>
Public MustInherit Class pnlPreglOpst

    Protected WithEvents bGridPrik As NasDataGrid

    Private bIzlezenStatus As frmGlavna.IzlezniStatusi
    Private bVoForma As OpstForm

    Public Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)
    Private PorakaCekaj As JaviPor

    Public Sub New(ByVal VoForma As OpstForm)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        bVoForma = VoForma
    End Sub

    Protected Sub InicRazno(ByVal xKoor As Integer, ByVal yKoor As Integer, ByVal Sirina As Integer, ByVal Visina As Integer)
        bGridPrik = New NasDataGrid(False)

        InicStav()
        DrugoInic(xKoor, yKoor, Sirina, Visina)

    End Sub

    Protected MustOverride Sub InicStav()

    Private Sub DrugoInic(ByVal xKoor As Integer, ByVal yKoor As Integer, ByVal Sirina As Integer, ByVal Visina As Integer)

        Me.Text = bVoForma.Text
        Me.Controls.Add(bGridPrik)
        bGridPrik.Location = New Point(xKoor, yKoor)
        bGridPrik.Size = New Size(Sirina, Visina)

    End Sub

    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property

    Private Sub GridPrik_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles bGridPrik.KeyUp
        If Kopce.EnterE(e.KeyCode) Then
            SmestiVoTxt(bGridPrik.CurrentRowIndex)
        ElseIf Kopce.EscapeE(e.KeyCode) Then
            RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Nazad)
        End If

    End Sub

    Protected Overridable Sub SmestiVoTxt(ByVal wRed As Integer)

    End Sub


    Private Sub pnlIzberiDok_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        bGridPrik.Focus()
    End Sub

End Class
