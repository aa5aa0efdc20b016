''' <summary>
''' Shows order or document line items in a grid and lets the user pick a mode and move back or
''' forward. The host fills the grid through NapolniTabela or NapolniTabelaDok, which rebuild the
''' single "NarStavki" table the grid is bound to; TabNar exposes that table and OdPocetok empties
''' it. The host reads the mode through the option properties. The two buttons only raise BaraIzlez
''' with Nazad or Napred, and the listener decides what happens next.
''' </summary>
Public Class pnlNar
    Inherits OpstPanel
    ''' <summary>
    ''' Listeners receive the direction the user chose when leaving the panel.
    ''' </summary>
    Public Delegate Sub BaraIzlezEventHandler(ByVal IzlStatus As frmGlavna.IzlezniStatusi)
    Public Event BaraIzlez As BaraIzlezEventHandler
    Private WithEvents cmdNazad As OpstButtonLok
    Private WithEvents cmdNapred As OpstButtonLok
    ''' <summary>
    ''' Holds only the "NarStavki" table; tblNaracka references that same table, and the grid,
    ''' TabNar and the key handler all work on it.
    ''' </summary>
    Private dsNaracka As DataSet
    Private tblNaracka As DataTable
    Private WithEvents bGridPrik As System.Windows.Forms.DataGrid
    Private WithEvents OptPriem As System.Windows.Forms.RadioButton
    Private WithEvents OptNaracka As System.Windows.Forms.RadioButton
    Private WithEvents OptLabeli As System.Windows.Forms.RadioButton
    Private WithEvents OptPrasLabeli As System.Windows.Forms.RadioButton
    Private WithEvents OptPopis As System.Windows.Forms.RadioButton
    Private lblOpis As OpstLbl

    Private bIzlezenStatus As frmGlavna.IzlezniStatusi
    Private bVoForma As OpstForm
    Public Sub New(ByVal VoForma As OpstForm)
        MyBase.New()
        InitializeComponent()
        ' The form is stored before DrugoInic runs, so the built controls can use it.
        Me.bVoForma = VoForma
        DrugoInic()
    End Sub
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Text = ""

    End Sub

    ''' <summary>
    ''' wSir is the control width, wVis the height, wGore the margin and wVis2 the top of the row
    ''' under the 172-high grid. For example, OptPriem lands at x = 4+75+4+75+4 = 162 and OptPopis
    ''' at y = 175-25-4 = 146.
    ''' </summary>
    Private Sub DrugoInic()
        Dim wSir As Integer
        Dim wGore As Integer
        Dim wVis As Integer
        Dim wVis2 As Integer

        Me.BackColor = System.Drawing.Color.LightSeaGreen
        ' Runs first because it creates the table and the grid that the rest of the layout sits
        ' under.
        InicGrid()
        wSir = 75
        wVis = 25
        wGore = 4
        wVis2 = 175

        Me.OptPopis = New System.Windows.Forms.RadioButton
        With Me.OptPopis
            .Width = wSir
            .Height = wVis
            .Location = New Point(wGore, wVis2 - wVis - wGore)
            .BackColor = Color.Red
            .Text = ResNasi.Daj("opt-popis")
        End With

        Me.OptLabeli = New System.Windows.Forms.RadioButton
        With Me.OptLabeli
            .Width = wSir
            .Height = wVis
            .Location = New Point(wGore, wVis2)
            .BackColor = Color.White
            .Text = ResNasi.Daj("opt-labeli")
        End With
        Me.Controls.Add(Me.OptLabeli)

        Me.OptPrasLabeli = New System.Windows.Forms.RadioButton
        With Me.OptPrasLabeli
            .Width = wSir
            .Height = wVis
            .Location = New Point(wGore + wSir + wGore, wVis2)
            .BackColor = Color.White
            .Text = ResNasi.Daj("opt-praslabeli")
        End With
        Me.Controls.Add(Me.OptPrasLabeli)

        Me.OptNaracka = New System.Windows.Forms.RadioButton
        With Me.OptNaracka
            .Width = wSir
            .Height = wVis
            .Location = New Point(wGore + wSir + wGore, wVis2)
            .BackColor = Color.LightGreen
            .Text = ResNasi.Daj("opt-naracka")
        End With

        Me.OptPriem = New System.Windows.Forms.RadioButton
        With Me.OptPriem
            .Width = wSir
            .Height = wVis
            .Location = New Point(wGore + wSir + wGore + wSir + wGore, wVis2)
            .BackColor = Color.LightPink
            .Text = ResNasi.Daj("opt-priem")
        End With

        Me.Controls.Add(Me.OptPriem)

        ' Priem starts selected, so PriemOpt is True until the user picks another option.
        Me.OptPriem.Checked = True

        ' The buttons sit at y 205, just below the option row, which ends at 175+25 = 200.
        cmdNazad = New OpstButtonLok(Me, 50, 205, 90, 35, "k-vlevo")
        cmdNapred = New OpstButtonLok(Me, 140, 205, 90, 35, "k-vdesno")

        ' The description label takes the 50 pixels left of cmdNazad on the button row.
        lblOpis = New OpstLbl(Me, 0, 205, 50, "")
        lblOpis.Height = 30
        lblOpis.Font = New Font(lblOpis.Font.Name, 12, FontStyle.Bold)
        Me.Controls.Add(lblOpis)

    End Sub
    ''' <summary>
    ''' Passes the code to ResNasi.UslDaj and shows the returned text in the bold label.
    ''' </summary>
    Public Sub StaviOpis(ByVal wKodOpis As String)
        Me.lblOpis.Text = ResNasi.UslDaj(wKodOpis)
    End Sub
    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property

    Private Sub pnl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        ' Focus given to the panel is passed to the forward button, the same target FokusPrv uses.
        Me.cmdNapred.Focus()
    End Sub

    Public Sub FokusPrv()
        Me.cmdNapred.Focus()
    End Sub
    '****************************************************************************
    Private Sub InicGrid()
        Dim VoTabStil As System.Windows.Forms.DataGridTableStyle
        Dim wKol As Integer
        ' The table must exist before it is assigned as DataSource below.
        Call InicTabela()
        Me.bGridPrik = New System.Windows.Forms.DataGrid
        With Me.bGridPrik
            .Location = New Point(0, 0)
            ' The grid spans the screen's working width less 8 pixels; when DaliPocketPC is "D" it
            ' is fixed at 238.
            wKol = Screen.PrimaryScreen.WorkingArea.Width - 8
            If DaliPocketPC = "D" Then
                wKol = 238
            End If
            .Size = New Size(wKol, 172)

            VoTabStil = New System.Windows.Forms.DataGridTableStyle()
            ' The style applies only because MappingName matches the table name. With a style in
            ' place, only the five styled columns appear, so EdMera stays hidden.
            VoTabStil.MappingName = "NarStavki"

            DodajStilKolona("Sifra_Art", "k-sifra", 45, VoTabStil)
            DodajStilKolona("ImeArt", "k-ime", 85, VoTabStil)
            DodajStilKolona("Paketi", "k-paket", 30, VoTabStil)
            DodajStilKolona("Kolic", "k-krt-kolic", 50, VoTabStil)
            DodajStilKolona("ImaKomerc", "k-pakuv", 40, VoTabStil)

            .TableStyles.Add(VoTabStil)
            .DataSource = tblNaracka
            Me.Controls.Add(Me.bGridPrik)
        End With
    End Sub
    '****************************************************************************
    Private Sub InicTabela()
        ' Paketi and Kolic are Decimal columns, so the strings assigned to them later are
        ' converted on assignment.
        Dim VoKolona As DataColumn

        Me.dsNaracka = New DataSet()
        Me.tblNaracka = Me.dsNaracka.Tables.Add("NarStavki")

        VoKolona = New DataColumn("Sifra_Art", Type.GetType("System.String"))
        tblNaracka.Columns.Add(VoKolona)

        VoKolona = New DataColumn("ImeArt", Type.GetType("System.String"))
        tblNaracka.Columns.Add(VoKolona)

        VoKolona = New DataColumn("EdMera", Type.GetType("System.String"))
        tblNaracka.Columns.Add(VoKolona)

        VoKolona = New DataColumn("Paketi", Type.GetType("System.Decimal"))
        tblNaracka.Columns.Add(VoKolona)

        VoKolona = New DataColumn("Kolic", Type.GetType("System.Decimal"))
        tblNaracka.Columns.Add(VoKolona)

        VoKolona = New DataColumn("ImaKomerc", Type.GetType("System.Int32"))
        tblNaracka.Columns.Add(VoKolona)
    End Sub

    Public Sub NapolniTabela(ByVal wStavkiNar() As BazaNaracki.StavkiNar)
        Dim VoKol As DataRow
        Dim wRb As Integer
        Dim wStavkaRB As BazaNaracki.StavkiNar

        ' Clearing and accepting first means the table starts empty with no pending changes. A
        ' Nothing array leaves it empty.
        tblNaracka.Clear()
        Me.tblNaracka.AcceptChanges()
        If wStavkiNar Is Nothing Then
            Exit Sub
        End If

        ' For a zero-length array UBound is -1, so the loop does not run.
        For wRb = 0 To UBound(wStavkiNar)
            VoKol = tblNaracka.NewRow()
            wStavkaRB = wStavkiNar(wRb)
            With VoKol
                .Item("Sifra_Art") = wStavkaRB.Sifra_Art
                .Item("ImeArt") = wStavkaRB.ImeArt
                .Item("EdMera") = wStavkaRB.EdMera
                ' The quantity is rounded to at most three decimals through the string, so 2.5 is
                ' stored as 2.5 and 1.23456 as 1.235.
                .Item("Kolic") = wStavkaRB.Kolic.ToString("0.###")
                .Item("ImaKomerc") = wStavkaRB.ImaKomerc

                ' Paketi is the quantity divided by the pack size, rounded to two decimals: 25 /
                ' 12 = 2.0833 is stored as 2.08. A pack size of 0 gives 0 instead of dividing by
                ' zero.
                If wStavkaRB.ImaKomerc <> 0 Then
                    .Item("Paketi") = (wStavkaRB.Kolic / wStavkaRB.ImaKomerc).ToString("0.##")
                Else
                    .Item("Paketi") = "0"
                End If
            End With
            tblNaracka.Rows.Add(VoKol)
        Next
        ' Accepting here marks the loaded rows as unchanged, so later edits are the only pending
        ' changes.
        Me.tblNaracka.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Uses the same mapping as NapolniTabela, but for document items, whose quantity comes from
    ''' Kolicina.
    ''' </summary>
    Public Sub NapolniTabelaDok(ByVal wStavkiDok() As BazaDokr.ZaStavr)
        Dim VoKol As DataRow
        Dim wRb As Integer
        Dim wStavkaRB As BazaDokr.ZaStavr

        tblNaracka.Clear()
        Me.tblNaracka.AcceptChanges()
        If wStavkiDok Is Nothing Then
            Exit Sub
        End If

        For wRb = 0 To UBound(wStavkiDok)
            VoKol = tblNaracka.NewRow()
            wStavkaRB = wStavkiDok(wRb)
            With VoKol
                .Item("Sifra_Art") = wStavkaRB.Sifra_Art
                .Item("ImeArt") = wStavkaRB.ImeArt
                .Item("EdMera") = wStavkaRB.EdMera
                .Item("Kolic") = wStavkaRB.Kolicina.ToString("0.###")
                .Item("ImaKomerc") = wStavkaRB.ImaKomerc

                If wStavkaRB.ImaKomerc <> 0 Then
                    .Item("Paketi") = (wStavkaRB.Kolicina / wStavkaRB.ImaKomerc).ToString("0.##")
                Else
                    .Item("Paketi") = "0"
                End If
            End With
            tblNaracka.Rows.Add(VoKol)
        Next
        Me.tblNaracka.AcceptChanges()
    End Sub
    '****************************************************************************
    '****************************************************************************
    Private Sub cmdNazad_Kliknat() Handles cmdNazad.Kliknat
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Nazad)
    End Sub
    Private Sub cmdNapred_Kliknat() Handles cmdNapred.Kliknat
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Napred)
    End Sub
    '****************************************************************************
    Public ReadOnly Property TabNar() As DataTable
        Get
            ' Returns the table the grid is bound to, so changes made through it appear in the
            ' grid.
            Return Me.tblNaracka
        End Get
    End Property
    '****************************************************************************
    Public Sub OdPocetok()
        ' Empties the grid the same way the fill methods do before loading.
        Me.TabNar.Clear()
        Me.TabNar.AcceptChanges()
    End Sub
    Private Sub bGridPrik_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles bGridPrik.KeyUp
        Dim VoKol As DataRow
        Dim wImeVist As String
        ' Enter on a row shows the full article name, which the 85-pixel ImeArt column may cut
        ' off.
        If EnterE(e.KeyCode) Then
            ' CurrentRowIndex is -1 when no row is selected, so nothing is shown.
            If Me.bGridPrik.CurrentRowIndex >= 0 Then
                VoKol = dsNaracka.Tables("NarStavki").Rows(Me.bGridPrik.CurrentRowIndex)
                wImeVist = ObjVoStr(VoKol("ImeArt"))
                MessageBox.Show(wImeVist)
            End If
        End If
    End Sub

    ''' <summary>
    ''' These five properties report which option is checked, so the host can pick its next step.
    ''' </summary>
    Public ReadOnly Property NarackaOpt() As Boolean
        Get
            Return Me.OptNaracka.Checked
        End Get
    End Property
    Public ReadOnly Property PriemOpt() As Boolean
        Get
            Return Me.OptPriem.Checked
        End Get
    End Property
    Public ReadOnly Property EtiketiOpt() As Boolean
        Get
            Return Me.OptLabeli.Checked
        End Get
    End Property
    Public ReadOnly Property PrasEtiketiOpt() As Boolean
        Get
            Return Me.OptPrasLabeli.Checked
        End Get
    End Property
    Public ReadOnly Property PopisOpt() As Boolean
        Get
            Return Me.OptPopis.Checked
        End Get
    End Property

End Class
