' Three tab-page panels for a handheld app: a main-menu page whose popup menu sends option codes
' to MeniAktSiteCE, a document picker grid over packing-list rows loaded through BazaPakListaCE,
' and a file picker grid over a caller-supplied data set. Each panel tells its host where to go
' next through its BaraIzlez event, which carries an IzlezniStatusi value. The document picker
' also raises IzbranDokr with the chosen record. The file picker exposes its choice through
' IzbranRow. In the two picker constructors the data set must be ready before DrugoInic runs,
' because DrugoInic binds the grid to it.
Imports WMobMagDOb5.WMobGlavna
Imports WMobMagDOb5.Objekti
Imports System.Data.SqlServerCe
Imports WMobMagDOb5.TipoviPanel

''' <summary>
''' A page whose only visible control is a label carrying the context menu; the menu pops up at
''' (10,10) whenever the page gains focus or FokusPrv is called.
''' </summary>
Public Class pnlGlavnoMeni
    Inherits TabPage
    Private WithEvents MoeMeni As ContextMenu
    Private WithEvents lblMenu As Label
    Private bVoForma As OpstForm

    Public Event BaraIzlez(ByVal IzlStatus As WMobGlavna.frmGlavna.IzlezniStatusi)

    ''' <summary>
    ''' Meni_Click turns an item with this option code into an exit request with status Kraj instead
    ''' of passing it to MeniAktSiteCE.
    ''' </summary>
    Private Const KodZaKraj As String = "m-krj"


    Public Sub New(ByVal VoForma As OpstForm)
        MyBase.New()

        InitializeComponent()

        bVoForma = VoForma
        DrugoInic()
    End Sub
    Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    <System.Diagnostics.DebuggerStepThrough()> _
      Private Sub InitializeComponent()

        Me.Text = "frmGlavna"


    End Sub
    Private Sub DrugoInic()
        lblMenu = New Label
        lblMenu.Location = New Point(10, 10)
        lblMenu.Size = New System.Drawing.Size(40, 13)
        lblMenu.Text = ResNasi.Daj("i-meni")
        Me.Controls.Add(lblMenu)

        MoeMeni = New ContextMenu
        DodajMoznost(MoeMeni, "i-snimi-baza", "m-snimi")
        DodajMoznost(MoeMeni, "i-prov-poc-br", "m-oe-dok")
        DodajMoznost(MoeMeni, "i-tek-opc", "m-konfig")
        DodajMoznost(MoeMeni, "i-brisi-se", "m-brisi")
        DodajMoznost(MoeMeni, "i-tek-ver", "m-ver")

        ' Each optional item is driven by a configuration field: only the value "D" adds it, while
        ' a missing or empty field keeps the default "N", and any other value also leaves the item
        ' out.
        Dim Vred As String

        Dim ControlOperPat As String = "N"
        Vred = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("ImaTrosPatn")
        If Vred <> "" Then
            ControlOperPat = Vred
        End If
        If ControlOperPat = "D" Then
            DodajMoznost(MoeMeni, "i-tros-patn", "m-trospatn")
        End If

        Dim ImaCekovi As String = "N"
        Vred = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("ImaCekovi")
        If Vred <> "" Then
            ImaCekovi = Vred
        End If
        If ImaCekovi = "D" Then
            DodajMoznost(MoeMeni, "e-cekovi", "m-cekovi")
        End If


        Dim ImaPodelba As String = "N"
        Vred = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("ImaPodelbi")
        If Vred <> "" Then
            ImaPodelba = Vred
        End If
        If ImaPodelba = "D" Then
            DodajMoznost(MoeMeni, "i-izm-kup", "m-izmkup")
            DodajMoznost(MoeMeni, "i-izm-obj", "m-izmobj")
        End If

        ' The two GPRS items are added after the optional ones, so they always sit at the bottom
        ' of the menu.
        DodajMoznost(MoeMeni, "i-prevz-gprs", "m-zem")

        DodajMoznost(MoeMeni, "i-prati-gprs", "m-daj-g")

        lblMenu.ContextMenu = MoeMeni
    End Sub

    ''' <summary>
    ''' Looks up the caption by its resource key and pairs it with the option code in a
    ''' MeniMdiOpcija; every item built here shares Meni_Click as its handler.
    ''' </summary>
    Private Sub DodajMoznost(ByVal NekoeMeni As Menu, ByVal ImeMoznost As String, ByVal KodOpcija As String)
        Dim novoMeni As New MeniMdiOpcija(ResNasi.Daj(ImeMoznost), _
                                          AddressOf Meni_Click, KodOpcija)
        NekoeMeni.MenuItems.Add(novoMeni)
    End Sub
    ''' <summary>
    ''' Only the option code decides the action; the caption goes along to MeniAkt, followed by
    ''' three empty strings.
    ''' </summary>
    Private Sub Meni_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim item As MeniMdiOpcija = CType(sender, MeniMdiOpcija)
        If item.KodOpcija = KodZaKraj Then
            RaiseEvent BaraIzlez(WMobGlavna.frmGlavna.IzlezniStatusi.Kraj)
        Else
            MeniAktSiteCE.MeniAkt(item.KodOpcija, item.Text, "", "", "")
        End If
    End Sub
    Public Sub OdnovoDok()

    End Sub


    Public Sub FokusPrv()
        MoeMeni.Show(Me, New Point(10, 10))
    End Sub

    Private Sub pnlGlavnoMeni_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        MoeMeni.Show(Me, New Point(10, 10))
    End Sub

    ''' <summary>
    ''' A "." key press anywhere on the page asks the host to move forward; Handled stops the key
    ''' from being processed further.
    ''' </summary>
    Private Sub MoeMeni_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress

        If e.KeyChar = "." Then
            e.Handled = True
            RaiseEvent BaraIzlez(WMobGlavna.frmGlavna.IzlezniStatusi.Napred)
        End If
    End Sub

    Public Delegate Sub BaraKraj()
    Public Delegate Sub MeniKlik(ByVal sender As Object, ByVal e As System.EventArgs)

End Class

''' <summary>
''' Lists packing-list documents in a grid; picking one by tap or Enter loads the full record and
''' raises IzbranDokr, and Escape raises BaraIzlez with Nazad.
''' </summary>
Public Class pnlIzberiDok
    Inherits OpstPanel
    Public Event BaraIzlez(ByVal IzlStatus As WMobGlavna.frmGlavna.IzlezniStatusi)
    Private WithEvents bGridPrik As DataGrid
    Public Event IzbranDokr(ByVal IzbDokr As WMobMagDOb5.BazaPakListaCE.PakListaPolinja)
    Private bIzlezenStatus As WMobGlavna.frmGlavna.IzlezniStatusi
    Private WithEvents cmdOdPocetok As OpstButtonLok
    Private WithEvents cmdNaKraj As OpstButtonLok
    Dim dsDokStav As DataSet
    Dim bVoForma As OpstForm
    Public Sub New(ByVal VoForma As OpstForm)
        MyBase.New()

        InitializeComponent()

        bVoForma = VoForma
        ' InicDokStav must run first, because DrugoInic reads dsDokStav.Tables and would fail on a
        ' data set that is still Nothing.
        InicDokStav()
        DrugoInic()

    End Sub
    Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    <System.Diagnostics.DebuggerStepThrough()> _
      Private Sub InitializeComponent()

        Me.Text = "frmDokStav"


    End Sub
    Private Sub DrugoInic()
        bGridPrik = New DataGrid
        Me.Controls.Add(bGridPrik)
        bGridPrik.Location = New Drawing.Point(0, 10)
        bGridPrik.Size = New System.Drawing.Size(222, 200)
        ' On Pocket PC devices the grid widens from 222 to 239 pixels.
        If DaliPocketPC = "D" Then
            bGridPrik.Width = 239
        End If

        Dim stil As New DataGridTableStyle
        ' The style's MappingName must equal the table name that PreglNaDok fills, or the three
        ' column styles are not applied.
        stil.MappingName = BazaPakListaCE.ImeTabelaVoDataSet
        DodajStilKolona("Sifra_Oe", "k-krt-org-ed", 30, stil)
        DodajStilKolona("Broj_Pak", "k-broj", 40, stil)
        DodajStilKolona("Datum", "k-datum", 80, stil)

        bGridPrik.TableStyles.Add(stil)
        bGridPrik.DataSource = dsDokStav.Tables(BazaPakListaCE.ImeTabelaVoDataSet)
        cmdOdPocetok = New OpstButtonLok(Me, 90, 212, 65, 30, "k-prv")
        cmdNaKraj = New OpstButtonLok(Me, 175, 212, 65, 30, "k-posl")
    End Sub


    Private Sub InicDokStav()
        dsDokStav = New DataSet

        Dim IzlPr As Boolean = BazaPakListaCE.PreglNaDok(dsDokStav)

    End Sub

    Public ReadOnly Property IzlStatus() As WMobGlavna.frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get

    End Property

    ''' <summary>
    ''' Only a tap that lands on a cell selects a document; taps on headers or empty space are
    ''' ignored.
    ''' </summary>
    Private Sub GridPrik_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles bGridPrik.MouseUp
        Dim hti As DataGrid.HitTestInfo = bGridPrik.HitTest(e.X, e.Y)

        If DataGrid.HitTestType.Cell = hti.Type Then
            Dim iRow As Integer = hti.Row
            SmestiVoTxt(iRow)
        End If
    End Sub

    Private Sub GridPrik_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles bGridPrik.KeyUp
        If Kopce.EnterE(e.KeyCode) Then
            SmestiVoTxt(bGridPrik.CurrentRowIndex)
        ElseIf Kopce.EscapeE(e.KeyCode) Then
            RaiseEvent BaraIzlez(WMobGlavna.frmGlavna.IzlezniStatusi.Nazad)

        End If

    End Sub
    ''' <summary>
    ''' A negative row, such as the -1 CurrentRowIndex of an empty grid, does nothing. Otherwise the
    ''' grid row index is used directly as the index into the table's Rows. The org-unit code and
    ''' document number are read from that row, ZemiStr loads the full record, and the record is
    ''' raised through IzbranDokr.
    ''' </summary>
    Private Sub SmestiVoTxt(ByVal wRed As Integer)
        Dim RedPakList As BazaPakListaCE.PakListaPolinja
        If wRed < 0 Then
        Else
            Dim OznOe As String
            Dim BrDok As String

            Dim wRedPodatoci As DataRow = dsDokStav.Tables(BazaPakListaCE.ImeTabelaVoDataSet).Rows(wRed)
            OznOe = wRedPodatoci("Sifra_Oe").ToString()
            BrDok = wRedPodatoci("Broj_Pak").ToString()
            BazaPakListaCE.ZemiStr(OznOe, BrDok, RedPakList)
            RaiseEvent IzbranDokr(RedPakList)
        End If
    End Sub
    Private Sub pnlIzberiDok_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        bGridPrik.Focus()
    End Sub

    Private Sub cmdOdPocetok_Kliknat() Handles cmdOdPocetok.Kliknat
        OdiVoRed(0)
    End Sub
    Private Sub cmdNaKraj_Kliknat() Handles cmdNaKraj.Kliknat
        ' With 5 rows this goes to index 4; an empty table gives -1, which OdiVoRed ignores.
        OdiVoRed(dsDokStav.Tables(BazaPakListaCE.ImeTabelaVoDataSet).Rows.Count - 1)
    End Sub

    Private Sub OdiVoRed(ByVal wRed As Integer)
        If wRed < 0 Then
        Else
            ResiTekovnaStavka(wRed)
        End If
    End Sub

    ''' <summary>
    ''' Any exception from setting CurrentRowIndex or from focusing is swallowed, so the grid simply
    ''' stays on its previous row.
    ''' </summary>
    Private Sub ResiTekovnaStavka(ByVal wRed As Integer)
        If wRed >= 0 Then
            Try
                bGridPrik.CurrentRowIndex = wRed
                bGridPrik.Focus()
            Catch
            End Try

        End If
    End Sub
End Class
''' <summary>
''' Shows the first table of a supplied data set as a file list, newest first, and lets the user
''' confirm a row or go back.
''' </summary>
Public Class pnlFileIzbor
    Inherits OpstPanel

    Private WithEvents bGridPrik As DataGridTenok
    Private bIzlezenStatus As frmGlavna.IzlezniStatusi
    Private dsFileIzbor As DataSet
    Private bVoForma As OpstForm

    Public Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)

    Private WithEvents cmdPotvrdiPoPredlog As OpstButtonLok
    Private WithEvents cmdNazad As OpstButtonLok

    Dim bIzbranRow As DataRowView = Nothing

    Public Sub New(ByVal VoForma As OpstForm, ByVal dsFileIzborPrimeni As DataSet)
        MyBase.New()

        InitializeComponent()

        bVoForma = VoForma
        ' The data set must be assigned before DrugoInic, because InicGrid reads Tables(0) from
        ' it.
        dsFileIzbor = dsFileIzborPrimeni
        DrugoInic()

    End Sub
    Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    <System.Diagnostics.DebuggerStepThrough()> _
      Private Sub InitializeComponent()

        Me.Text = "Izbor"


    End Sub

    Private Sub DrugoInic()
        InicGrid()
        cmdNazad = New OpstButtonLok(Me, 10, 199, 90, 40, "k-vlevo")
        cmdPotvrdiPoPredlog = New OpstButtonLok(Me, 120, 199, 90, 40, "k-potvrdi")
    End Sub


    Private Sub InicGrid()
        bGridPrik = New DataGridTenok
        Me.Controls.Add(bGridPrik)
        bGridPrik.Location = New Drawing.Point(0, 10)
        bGridPrik.Size = New System.Drawing.Size(225, 180)

        Dim stil As New DataGridTableStyle
        Dim bDataTabela As DataTable = dsFileIzbor.Tables(0)

        Dim bDataView As DataView = bDataTabela.DefaultView
        ' A grid bound to a DataTable displays its DefaultView, so this sort sets the on-screen
        ' order. The confirm handler reads the same DefaultView, which keeps the grid index and
        ' the returned row in step.
        bDataView.Sort = "VremeFile DESC"

        bGridPrik.DataSource = bDataTabela
        stil.MappingName = bDataTabela.TableName
        DodajStilKolona("ImeFile", "k-ime", 75, stil)
        DodajStilKolona("VremeFile", "k-vreme", 120, stil)
        bGridPrik.TableStyles.Add(stil)
        bGridPrik.BackColor = Drawing.Color.Pink
        bGridPrik.ForeColor = Color.Black
    End Sub

    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property

    Private Sub pnl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        bGridPrik.Focus()
    End Sub


#Region "Kanci"
    ''' <summary>
    ''' The row is taken from the sorted DefaultView at the grid's current index. If there is no
    ''' current row or the lookup throws, bIzbranRow becomes Nothing, yet Potvrda is still raised,
    ''' so the host has to check IzbranRow for Nothing.
    ''' </summary>
    Private Sub cmdPotvrdiPoPredlog_Kliknat() Handles cmdPotvrdiPoPredlog.Kliknat
        Dim TmpRow As DataRowView = Nothing

        If (bGridPrik.CurrentRowIndex >= 0) Then
            Try

                TmpRow = dsFileIzbor.Tables(0).DefaultView(bGridPrik.CurrentRowIndex)

            Catch ex As Exception

            End Try


        End If
        bIzbranRow = TmpRow

        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Potvrda)
    End Sub


    ''' <summary>
    ''' Going back leaves IzbranRow as it was.
    ''' </summary>
    Private Sub cmdNazad_Kliknat() Handles cmdNazad.Kliknat
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Nazad)
    End Sub
#End Region

    ''' <summary>
    ''' Nothing until a confirm succeeds with a current row, and reset to Nothing by a confirm that
    ''' finds none.
    ''' </summary>
    Public ReadOnly Property IzbranRow() As DataRowView
        Get
            Return bIzbranRow
        End Get
    End Property


End Class
