''' <summary>
''' Lists unresolved items from the first table of a DataSet supplied by the host, optionally
''' narrowed by a row filter, and offers a confirm button. The constructor stores the form, the
''' DataSet and the filter before DrugoInic builds the grid, because InicGrid reads them. Confirming
''' only raises BaraIzlez with Potvrda for the listener to handle.
''' </summary>
Public Class pnlNerascisteni
    Inherits OpstPanel
    Private WithEvents bGridPrik As DataGridTenok
    Private bIzlezenStatus As frmGlavna.IzlezniStatusi
    Private dsNerascisteni As DataSet
    Private bVoForma As OpstForm
    Private bFilterText As String
    Public Delegate Sub BaraIzlezEventHandler(ByVal IzlStatus As frmGlavna.IzlezniStatusi)
    Public Event BaraIzlez As BaraIzlezEventHandler
    Private WithEvents cmdPotvrdiPoPredlog As OpstButtonLok
    Private WithEvents cmdKorekcija As OpstButtonLok
    Public Sub New(ByVal VoForma As OpstForm, ByVal dsZaNerascisteni As DataSet, ByVal FilterText As String)
        MyBase.New()
        InitializeComponent()
        Me.bVoForma = VoForma
        Me.dsNerascisteni = dsZaNerascisteni
        Me.bFilterText = FilterText
        DrugoInic()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Text = "Unresolved Items"

    End Sub

    Private Sub DrugoInic()
        Dim wBaza As Integer

        PostaviBojaRGB(255, 0, 0)
        ' wBaza is the y of the button row; the grid above it is wBaza - 10 = 189 high, starting
        ' at y 5.
        wBaza = 199
        InicGrid(wBaza)
        Me.cmdPotvrdiPoPredlog = New OpstButtonLok(Me, 140, wBaza, 90, 40, "k-potvrdi")
        Me.cmdPotvrdiPoPredlog.BackColor = Color.FromArgb(204, 232, 214)
    End Sub

    Private Sub InicGrid(ByVal wBaza As Integer)
        Dim VoTabStil As System.Windows.Forms.DataGridTableStyle
        Dim VoView As DataView
        Me.bGridPrik = New DataGridTenok
        Me.Controls.Add(Me.bGridPrik)

        With bGridPrik
            .Location = New Point(0, 5)
            .Size = New Size(230, wBaza - 10)
            VoTabStil = New System.Windows.Forms.DataGridTableStyle()
            ' With an empty filter the grid binds straight to the table. Otherwise a DataView
            ' applies bFilterText as a RowFilter expression, and the style still maps by table
            ' name.
            If Me.bFilterText = "" Then
                Me.bGridPrik.DataSource = Me.dsNerascisteni.Tables(0)
                VoTabStil.MappingName = Me.dsNerascisteni.Tables(0).TableName
            Else
                VoView = New DataView()
                VoView.Table = Me.dsNerascisteni.Tables(0)
                VoView.RowFilter = bFilterText
                Me.bGridPrik.DataSource = VoView
                VoTabStil.MappingName = Me.dsNerascisteni.Tables(0).TableName
            End If


            ' Only these four columns appear in the grid.
            DodajStilKolona("Rbr", "k-rbr", 25, VoTabStil)
            DodajStilKolona("Nom", "k-barkod", 81, VoTabStil)
            DodajStilKolona("Sifra_Art", "k-sifra", 50, VoTabStil)
            DodajStilKolona("Tezina", "k-kolic", 40, VoTabStil)

            .TableStyles.Add(VoTabStil)


        End With
    End Sub
    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property
    Private Sub pnl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        Me.bGridPrik.Focus()
    End Sub

    Private Sub cmdPotvrdiPoPredlog_Kliknat() Handles cmdPotvrdiPoPredlog.Kliknat
        ' Confirmation is reported as Potvrda; the listener decides what to do with the items.
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Potvrda)
    End Sub
    Private Sub cmdKorekcija_Kliknat() Handles cmdKorekcija.Kliknat
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Nazad)
    End Sub

End Class
