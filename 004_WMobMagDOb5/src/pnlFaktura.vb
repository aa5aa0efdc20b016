' Shows merged invoice items from a scan in a grid, with a total and back/forward buttons for the
' hosting form. NapolniTabela takes the scan table, fills each item with article data (an online
' lookup or empty placeholders) and merges the items with NapolniVoPoleOdRascisteniStavki. It then
' writes them through CistoNapolniTabela, which computes each line value and adds it to the Shared
' wSuma shown in lblSuma. The Shared helpers can run without a panel, but every caller shares that
' one wSuma, so it must be reset before a fill. The buttons only raise BaraIzlez and leave
' navigation to the listener.
Partial Public Class pnlFaktura

    Private bIzlezenStatus As frmGlavna.IzlezniStatusi
    ''' <summary>
    ''' Owning form, read by NapolniTabela for OnlineArt, OnlineReuse and OptimArt.
    ''' </summary>
    Private bVoForma As frmGlavna

    ''' <summary>
    ''' Raised with Nazad by the back button and with Napred by the forward button.
    ''' </summary>
    Public Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)

    Private WithEvents cmdNazad As OpstButtonLok
    Private WithEvents cmdNapred As OpstButtonLok

    ''' <summary>
    ''' Both are created by InicTabela through ByRef in inicGrid; tblFaktura is the grid's
    ''' DataSource, so clearing or filling it updates the grid directly.
    ''' </summary>
    Private dsFaktura As DataSet
    Private tblFaktura As DataTable

    Private WithEvents bGridPrik As DataGrid
    Public lblOpis As OpstLbl
    Public lblSuma As OpstLbl
    ''' <summary>
    ''' Shared by all instances and by the Shared CistoNapolniTabela, which only adds to it;
    ''' NapolniTabela zeroes it before each fill.
    ''' </summary>
    Private Shared wSuma As Decimal = 0

    Public Sub New(ByVal VoForma As frmGlavna)
        MyBase.New()
        InitializeComponent()
        bVoForma = VoForma
        ' Runs after InitializeComponent and after bVoForma is set, so the added controls sit on
        ' the finished panel.
        DrugoInic()
    End Sub

    Private Sub DrugoInic()
        PostaviBojaRGB(214, 214, 231)

        ' Built first, so tblFaktura exists before any other member can touch it.
        inicGrid()

        ' Placed at y=205, just below the 203-pixel-high grid.
        cmdNazad = New OpstButtonLok(Me, 50, 205, 90, 35, "k-vlevo")
        cmdNapred = New OpstButtonLok(Me, 140, 205, 90, 35, "k-vdesno")
        cmdNazad.BackColor = Color.FromArgb(48, 136, 207)
        cmdNapred.BackColor = Color.FromArgb(48, 136, 207)

        lblOpis = New OpstLbl(Me, 0, 205, 50, "")
        lblOpis.Height = 30
        lblOpis.Font = New Font(lblOpis.Font.Name, 12, FontStyle.Bold)
        Me.Controls.Add(lblOpis)

        ' Sits under the forward button at the same x (140), below the description label.
        lblSuma = New OpstLbl(Me, 140, 240, 90, "")
        lblSuma.Height = 30
        lblSuma.Font = New Font(lblOpis.Font.Name, 11, FontStyle.Bold)
        Me.Controls.Add(lblSuma)
    End Sub

    Public Sub StaviOpis(ByVal wKodOpis As String)
        ' The label text comes from ResNasi.UslDaj for the given code, not from the code itself.
        lblOpis.Text = ResNasi.UslDaj(wKodOpis)
    End Sub

    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property

    ''' <summary>
    ''' Focus on the panel goes straight to the forward button, as FokusPrv does.
    ''' </summary>
    Private Sub pnl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles Me.GotFocus
        cmdNapred.Focus()
    End Sub

    Public Sub FokusPrv()
        cmdNapred.Focus()
    End Sub

    Private Sub inicGrid()

        ' The ByRef call fills dsFaktura and tblFaktura on this instance before the grid binds to
        ' them.
        pnlFaktura.InicTabela(dsFaktura, tblFaktura)

        bGridPrik = New DataGrid
        bGridPrik.Location = New System.Drawing.Point(0, 0)
        Dim wW As Integer = 232
        ' A PocketPC ("D") gets a 238-pixel grid instead of 232.
        If DaliPocketPC = "D" Then
            wW = 238
        End If
        bGridPrik.Size = New System.Drawing.Size(wW, 203)

        Dim oTableStyle As New DataGridTableStyle
        ' Must equal the table name set in InicTabela, or the DataGrid ignores this style and
        ' shows default columns.
        oTableStyle.MappingName = "FaktStavki"
        UnvGrid.DodajStilKolona("Br", "#", 20, oTableStyle)
        UnvGrid.DodajStilKolona("Nom", "k-barkod", 61, oTableStyle)
        UnvGrid.DodajStilKolona("Sifra_Art", "k-sifra", 45, oTableStyle)
        UnvGrid.DodajStilKolona("ImeArt", "k-ime", 50, oTableStyle)
        UnvGrid.DodajStilKolona("Kolic", "k-krt-kolic", 40, oTableStyle)
        UnvGrid.DodajStilKolona("DokCena", "k-nab-cena", 60, oTableStyle)
        UnvGrid.DodajStilKolona("MagCena", "k-prod-cena", 60, oTableStyle)
        UnvGrid.DodajStilKolona("Uces", "k-rabat", 60, oTableStyle)
        UnvGrid.DodajStilKolona("ImaKomerc", "k-pakuv", 60, oTableStyle)
        UnvGrid.DodajStilKolona("ProcOsn", "k-proc-ddv", 60, oTableStyle)
        UnvGrid.DodajStilKolona("Sifra_Tar", "k-tar", 60, oTableStyle)
        UnvGrid.DodajStilKolona("DokVredn", "k-nab-vredn", 70, oTableStyle)
        ' Width 0 keeps AltKolic in the style but invisible; EdMera has no style entry, so it is
        ' never shown.
        UnvGrid.DodajStilKolona("AltKolic", "k-broevi", 0, oTableStyle)

        bGridPrik.TableStyles.Add(oTableStyle)
        bGridPrik.DataSource = tblFaktura
        bGridPrik.RowHeadersVisible = False
        Me.Controls.Add(bGridPrik)
    End Sub

    ''' <summary>
    ''' Each call replaces both arguments with a new DataSet and its table; column names and types
    ''' here must match the names used by CistoNapolniTabela and the grid style.
    ''' </summary>
    Public Shared Sub InicTabela(ByRef dsFaktura As DataSet, _
                                 ByRef tblFaktura As DataTable)
        dsFaktura = New DataSet
        tblFaktura = dsFaktura.Tables.Add("FaktStavki")

        Dim oColumn As DataColumn
        oColumn = New DataColumn("Br", System.Type.GetType("System.Int16"))
        tblFaktura.Columns.Add(oColumn)
        oColumn = New DataColumn("Nom", System.Type.GetType("System.String"))
        tblFaktura.Columns.Add(oColumn)
        oColumn = New DataColumn("Sifra_Art", System.Type.GetType("System.String"))
        tblFaktura.Columns.Add(oColumn)
        oColumn = New DataColumn("ImeArt", System.Type.GetType("System.String"))
        tblFaktura.Columns.Add(oColumn)
        oColumn = New DataColumn("EdMera", System.Type.GetType("System.String"))
        tblFaktura.Columns.Add(oColumn)
        oColumn = New DataColumn("Kolic", System.Type.GetType("System.Decimal"))
        tblFaktura.Columns.Add(oColumn)
        oColumn = New DataColumn("ImaKomerc", System.Type.GetType("System.Int32"))
        tblFaktura.Columns.Add(oColumn)
        oColumn = New DataColumn("Uces", System.Type.GetType("System.Decimal"))
        tblFaktura.Columns.Add(oColumn)
        oColumn = New DataColumn("DokCena", System.Type.GetType("System.Decimal"))
        tblFaktura.Columns.Add(oColumn)
        oColumn = New DataColumn("MagCena", System.Type.GetType("System.Decimal"))
        tblFaktura.Columns.Add(oColumn)
        oColumn = New DataColumn("ProcOsn", System.Type.GetType("System.Decimal"))
        tblFaktura.Columns.Add(oColumn)
        oColumn = New DataColumn("Sifra_Tar", System.Type.GetType("System.String"))
        tblFaktura.Columns.Add(oColumn)
        oColumn = New DataColumn("DokVredn", System.Type.GetType("System.Decimal"))
        tblFaktura.Columns.Add(oColumn)
        oColumn = New DataColumn("AltKolic", System.Type.GetType("System.Decimal"))
        tblFaktura.Columns.Add(oColumn)
    End Sub

    ''' <summary>
    ''' Builds a merged item array from a scan table (Sifra_Art, BarKodPak, Kolicina). Rows with a
    ''' real code merge by code and rows with a blank or default code merge by barcode, with
    ''' quantities summed. For example, A/2, A/3, blank/X/1 and blank/X/4 give two items: A with 5,
    ''' and DefArt with barcode X and 5.
    ''' </summary>
    Public Shared Sub NapolniVoPoleOdTblPakListaStav(ByVal tblSken As DataTable, _
                                                     ByRef wStavkiFakt() As BazaNaracki.StavkiNar)
        ' A Nothing table returns at once and leaves wStavkiFakt as the caller passed it.
        If tblSken Is Nothing Then Exit Sub

        Dim nStavbr, nStav, nRedov As Integer
        Dim nVkStav As Integer = tblSken.Rows.Count

        ' Starts with 101 slots (0..100) and grows by 50 when full; the real count is set at the
        ' end.
        nStavbr = 100
        Dim wSifArt, wNom As String
        Dim oRow As DataRow

        ' Index of the last filled slot; -1 means none yet, which also limits the searches below.
        Dim nMatStav As Integer = -1
        ReDim wStavkiFakt(nStavbr)
        For nStav = 0 To nVkStav - 1
            oRow = tblSken.Rows(nStav)
            With oRow
                wSifArt = Konv.ObjVoStr(.Item("Sifra_Art")).Trim
                wNom = Konv.ObjVoStr(.Item("BarKodPak")).Trim
                If Not (wSifArt.Equals("")) AndAlso Not (wSifArt = frmGlavna.DefArt) Then
                    nRedov = pnlFaktura.NajdiKadePoSifra(wStavkiFakt, nMatStav, wSifArt)
                    ' With PosebniStavkiIstaSifra = "D", every row gets its own slot even when the
                    ' code repeats, so the search result is discarded.
                    If PosebniStavkiIstaSifra = "D" OrElse nRedov < 0 Then
                        nMatStav += 1
                        ' Once slot 101 is needed, the upper bound rises to 150, keeping filled
                        ' slots through Preserve.
                        If nMatStav > nStavbr Then
                            nStavbr += 50
                            ReDim Preserve wStavkiFakt(nStavbr)
                        End If
                        nRedov = nMatStav
                    End If
                    With wStavkiFakt(nRedov)
                        .Sifra_Art = wSifArt
                        .ImeArt = "?"
                        .EdMera = ""
                        ' Summed, so merged rows add their quantities; the other fields are simply
                        ' reset on each merge.
                        .Kolic += Konv.ObjVoDec(oRow.Item("Kolicina"))
                        .ImaKomerc = 0
                        .PTar = frmGlavna.DefTar
                        .POsn = frmGlavna.DefPOsn
                        .Uces = 0
                        .DokCena = 0
                        .MagCena = 0
                        ' On a merge, the barcode of the latest row wins.
                        .BarKod = wNom
                    End With
                ElseIf wSifArt = "" OrElse wSifArt = frmGlavna.DefArt Then
                    ' On a barcode match, wSifArt is overwritten with the stored code, so the
                    ' assignment below keeps the slot's existing code.
                    nRedov = pnlFaktura.NajdiKadePoBarKod(wStavkiFakt, nMatStav, wNom, wSifArt)
                    If nRedov < 0 Then
                        nMatStav += 1
                        If nMatStav > nStavbr Then
                            nStavbr += 50
                            ReDim Preserve wStavkiFakt(nStavbr)
                        End If
                        nRedov = nMatStav
                    End If
                    With wStavkiFakt(nRedov)
                        .Sifra_Art = wSifArt
                        ' A blank code is stored as DefArt, so later barcode matches return DefArt
                        ' rather than blank.
                        If wSifArt = "" Then
                            wStavkiFakt(nRedov).Sifra_Art = frmGlavna.DefArt
                        End If
                        .ImeArt = "?"
                        .EdMera = ""
                        .Kolic += Konv.ObjVoDec(oRow.Item("Kolicina"))
                        .ImaKomerc = 0
                        .PTar = frmGlavna.DefTar
                        .POsn = frmGlavna.DefPOsn
                        .Uces = 0
                        .DokCena = 0
                        .MagCena = 0
                        .BarKod = wNom
                    End With
                Else
                    nMatStav += 1
                    If nMatStav > nStavbr Then
                        nStavbr += 50
                        ReDim Preserve wStavkiFakt(nStavbr)
                    End If
                    nRedov = nMatStav
                    With wStavkiFakt(nRedov)
                        .Sifra_Art = frmGlavna.DefArt
                        .POsn = frmGlavna.DefPOsn
                        .PTar = frmGlavna.DefTar
                        .ImeArt = "?"
                        .EdMera = ""
                        .Kolic = Konv.ObjVoDec(oRow.Item("Kolicina"))
                        .ImaKomerc = 0
                        .Uces = 0
                        .DokCena = 0
                        .MagCena = 0
                        .BarKod = wNom
                    End With
                End If
            End With
        Next nStav
        ' Trims the array to the filled slots; with no rows nMatStav is -1, which yields an empty
        ' array rather than Nothing.
        ReDim Preserve wStavkiFakt(nMatStav)
    End Sub

    ''' <summary>
    ''' Same slot selection and growth as NapolniVoPoleOdTblPakListaStav, but it copies article data
    ''' from items that are already filled. On a merge Br and Kolic are summed, while names, prices
    ''' and rates take the latest item's values.
    ''' </summary>
    Public Shared Sub NapolniVoPoleOdRascisteniStavki(ByVal acRascisteniStavki() As BazaNaracki.StavkiNar, _
                                                      ByRef wStavkiFakt() As BazaNaracki.StavkiNar)
        ' A Nothing input leaves wStavkiFakt unchanged; NapolniTabela then sees Nothing and stops.
        If acRascisteniStavki Is Nothing Then Exit Sub

        Dim nStavbr, nStav, nRedov As Integer
        Dim nVkStav As Integer = acRascisteniStavki.Length

        nStavbr = 100
        Dim wNom As String
        Dim oStavRow As BazaNaracki.StavkiNar
        Dim wSifArt As String

        Dim nMatStav As Integer = -1
        ReDim wStavkiFakt(nStavbr)
        For nStav = 0 To nVkStav - 1
            oStavRow = acRascisteniStavki(nStav)
            wSifArt = oStavRow.Sifra_Art.Trim
            wNom = oStavRow.BarKod
            If Not (wSifArt.Equals("")) AndAlso Not (wSifArt = frmGlavna.DefArt) Then
                nRedov = pnlFaktura.NajdiKadePoSifra(wStavkiFakt, nMatStav, wSifArt)
                If PosebniStavkiIstaSifra = "D" OrElse nRedov < 0 Then
                    nMatStav += 1
                    If nMatStav > nStavbr Then
                        nStavbr += 50
                        ReDim Preserve wStavkiFakt(nStavbr)
                    End If
                    nRedov = nMatStav
                End If
                With wStavkiFakt(nRedov)
                    ' Br accumulates too, so a merged slot carries the sum of the merged items' Br
                    ' values.
                    .Br += oStavRow.Br
                    .Sifra_Art = wSifArt
                    .ImeArt = oStavRow.ImeArt
                    .EdMera = oStavRow.EdMera
                    .Kolic += oStavRow.Kolic
                    .ImaKomerc = oStavRow.ImaKomerc
                    .PTar = oStavRow.PTar
                    .Uces = oStavRow.Uces
                    .DokCena = oStavRow.DokCena
                    .MagCena = oStavRow.MagCena
                    .POsn = oStavRow.POsn
                    .BarKod = wNom
                    .AltKolic = oStavRow.AltKolic
                End With
            ElseIf wSifArt = "" OrElse wSifArt = frmGlavna.DefArt Then
                nRedov = pnlFaktura.NajdiKadePoBarKod(wStavkiFakt, nMatStav, wNom, wSifArt)
                If nRedov < 0 Then
                    nMatStav += 1
                    If nMatStav > nStavbr Then
                        nStavbr += 50
                        ReDim Preserve wStavkiFakt(nStavbr)
                    End If
                    nRedov = nMatStav
                End If
                With wStavkiFakt(nRedov)
                    .Sifra_Art = wSifArt
                    If wSifArt = "" Then
                        wStavkiFakt(nRedov).Sifra_Art = frmGlavna.DefArt
                    End If
                    .Br += oStavRow.Br
                    .ImeArt = oStavRow.ImeArt
                    .EdMera = oStavRow.EdMera
                    .Kolic += oStavRow.Kolic
                    .ImaKomerc = oStavRow.ImaKomerc
                    .PTar = oStavRow.PTar
                    .Uces = oStavRow.Uces
                    .DokCena = oStavRow.DokCena
                    .MagCena = oStavRow.MagCena
                    .POsn = oStavRow.POsn
                    .BarKod = wNom
                End With
            Else
                nMatStav += 1
                If nMatStav > nStavbr Then
                    nStavbr += 50
                    ReDim Preserve wStavkiFakt(nStavbr)
                End If
                nRedov = nMatStav
                With wStavkiFakt(nRedov)
                    .Br += oStavRow.Br
                    .Sifra_Art = frmGlavna.DefArt
                    .POsn = frmGlavna.DefPOsn
                    .PTar = frmGlavna.DefTar
                    .ImeArt = "?"
                    .EdMera = ""
                    .Kolic = oStavRow.Kolic
                    .ImaKomerc = 0
                    .Uces = 0
                    .DokCena = 0
                    .MagCena = 0
                    .BarKod = wNom
                End With
            End If
            If oStavRow.Sifra_Art = frmGlavna.DefArt Then
                oStavRow.ImeArt = "?"
            End If
        Next nStav
        ' Drops unused slots; an empty input gives a zero-length array that CistoNapolniTabela
        ' skips.
        ReDim Preserve wStavkiFakt(nMatStav)
    End Sub

    ''' <summary>
    ''' Linear search over slots 0..wTekInde that returns the first slot whose code matches, or -1.
    ''' It also returns -1 for a Nothing array or for DefArt, so default-code items never merge by
    ''' code.
    ''' </summary>
    Private Shared Function NajdiKadePoSifra(ByRef wStavkiFakt() As BazaNaracki.StavkiNar, _
                                             ByVal wTekInde As Integer, _
                                             ByVal wSifArt As String) As Integer
        Dim nI, nStavbr As Integer
        Dim nRedov As Integer = -1

        If wStavkiFakt Is Nothing Then
            Return nRedov
        End If
        If wSifArt = frmGlavna.DefArt Then
            Return nRedov
        End If
        nStavbr = UBound(wStavkiFakt)
        For nI = 0 To wTekInde
            If wStavkiFakt(nI).Sifra_Art = wSifArt Then
                nRedov = nI
                Exit For
            End If
        Next nI

        Return nRedov
    End Function

    ''' <summary>
    ''' Like NajdiKadePoSifra but matches on barcode. A blank barcode never matches, so each such
    ''' item gets its own slot. On a match the slot's code is written back through wSifArt.
    ''' </summary>
    Private Shared Function NajdiKadePoBarKod(ByRef wStavkiFakt() As BazaNaracki.StavkiNar, _
                                              ByVal wTekInde As Integer, _
                                              ByVal wNom As String, _
                                              ByRef wSifArt As String) As Integer
        Dim nI, nStavbr As Integer
        Dim nRedov As Integer = -1

        If wStavkiFakt Is Nothing Then
            Return nRedov
        End If
        If wNom = "" Then
            Return nRedov
        End If
        nStavbr = UBound(wStavkiFakt)
        For nI = 0 To wTekInde
            If wStavkiFakt(nI).BarKod = wNom Then
                nRedov = nI
                wSifArt = wStavkiFakt(nI).Sifra_Art
                Exit For
            End If
        Next nI

        Return nRedov
    End Function

    Private Sub cmdNazad_Kliknat() Handles cmdNazad.Kliknat
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Nazad)
    End Sub

    Private Sub cmdNapred_Kliknat() Handles cmdNapred.Kliknat
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Napred)
    End Sub

    ''' <summary>
    ''' Returns the same table bound to the grid, so a caller's edits appear on screen.
    ''' </summary>
    Public ReadOnly Property TabFakt() As DataTable
        Get
            Return tblFaktura
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the grid from a scan table and shows the new total; CtrlPrik is handed to the
    ''' online lookup.
    ''' </summary>
    Public Sub NapolniTabela(ByVal tblSken As DataTable, ByVal CtrlPrik As System.Windows.Forms.Control)
        tblFaktura.Clear()
        ' AcceptChanges after Clear leaves the emptied table with no pending row changes.
        tblFaktura.AcceptChanges()

        Dim acVnesi(), acRascisteni() As BazaNaracki.StavkiNar

        If bVoForma.OnlineArt Then
            ' The control's text is saved and put back, so it shows the same text after the online
            ' lookup as before it.
            Dim sCtrlVoInp As String = CtrlPrik.Text
            ResolArt.NajdiPodatociZaArtikli(tblSken, acVnesi, False, CtrlPrik, bVoForma.OnlineReuse, bVoForma.OptimArt)
            CtrlPrik.Text = sCtrlVoInp
        Else
            ResolArt.StaviPrazniPodatociZaArtikli(tblSken, acVnesi, False)
        End If
        pnlFaktura.NapolniVoPoleOdRascisteniStavki(acVnesi, acRascisteni)
        ' On this exit the grid stays empty but lblSuma keeps the previous total.
        If acRascisteni Is Nothing Then
            Exit Sub
        End If

        ' Must be zeroed here, because CistoNapolniTabela only adds to the Shared total.
        wSuma = 0
        pnlFaktura.CistoNapolniTabela(acRascisteni, tblFaktura)
        ' ".00##" gives at least two and at most four decimals and no leading zero: 31.86 shows
        ' "31.86", 12.34567 shows "12.3457", 0 shows ".00".
        lblSuma.Text = wSuma.ToString(".00##")
    End Sub

    ''' <summary>
    ''' Appends one row per item to the given table without clearing it, and adds each line value to
    ''' wSuma. The array must not be Nothing, since UBound would throw; an empty array adds nothing.
    ''' </summary>
    Public Shared Sub CistoNapolniTabela(ByVal wStavkiFakt() As BazaNaracki.StavkiNar, ByVal wtblFaktura As DataTable)
        Dim nStav, nI As Integer
        Dim oRow As DataRow
        Dim oStavRow As BazaNaracki.StavkiNar

        nI = UBound(wStavkiFakt)
        For nStav = 0 To nI
            oRow = wtblFaktura.NewRow
            oStavRow = wStavkiFakt(nStav)
            With oRow
                .Item("Br") = oStavRow.Br
                .Item("Nom") = oStavRow.BarKod
                .Item("Sifra_Art") = oStavRow.Sifra_Art
                .Item("ImeArt") = oStavRow.ImeArt
                .Item("EdMera") = oStavRow.EdMera
                .Item("Kolic") = oStavRow.Kolic
                .Item("ImaKomerc") = oStavRow.ImaKomerc
                ' The price goes through a ".00##" string, so the Decimal column keeps at most
                ' four decimals (1.234567 becomes 1.2346).
                .Item("DokCena") = oStavRow.DokCena.ToString(".00##")
                .Item("MagCena") = oStavRow.MagCena.ToString(".00##")
                ' DataRow name lookup falls back to a case-insensitive match, so this fills the
                ' Sifra_Tar column.
                .Item("Sifra_tar") = oStavRow.PTar
                .Item("Uces") = oStavRow.Uces
                .Item("ProcOsn") = oStavRow.POsn
                ' With "N", VAT is added on top. Kolic 3, DokCena 10, Uces 10, POsn 18 gives
                ' 3*10*0.9*1.18 = 31.86; otherwise 27.00. Math.Round on Decimal rounds halves to
                ' even.
                If VratiDokCena = "N" Then
                    .Item("DokVredn") = Math.Round(oStavRow.Kolic * oStavRow.DokCena * (1 - oStavRow.Uces / 100) * (1 + oStavRow.POsn / 100), 2)
                Else
                    .Item("DokVredn") = Math.Round(oStavRow.Kolic * oStavRow.DokCena * (1 - oStavRow.Uces / 100), 2)
                End If
                ' The total adds the stored, already rounded line values, so it equals the sum of
                ' the shown DokVredn values.
                wSuma += Konv.ObjVoDec(.Item("DokVredn"))
                ' Without "D", AltKolic stays DBNull in every row.
                If Kgr_AltKolic = "D" Then
                    .Item("AltKolic") = oStavRow.AltKolic
                End If
            End With
            wtblFaktura.Rows.Add(oRow)
        Next nStav
        ' Leaves all new rows Unchanged, so a caller checking for changes sees only edits made
        ' afterwards.
        wtblFaktura.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Empties the grid but leaves wSuma and lblSuma as they were.
    ''' </summary>
    Public Sub OdPocetok()
        tblFaktura.Clear()
        tblFaktura.AcceptChanges()
    End Sub

    ''' <summary>
    ''' True as soon as any row has a non-blank trimmed Sifra_Art; false for an empty table.
    ''' </summary>
    Public Function ImaFaktStav() As Boolean
        Dim oRow As DataRow
        Dim nVkStav, nStav As Integer
        Dim wSifArt As String
        Dim nKolic As Decimal


        nVkStav = tblFaktura.Rows.Count
        For nStav = 0 To nVkStav - 1
            oRow = tblFaktura.Rows(nStav)
            wSifArt = oRow("Sifra_Art").ToString.Trim
            nKolic = Konv.TxtVoDec(oRow("Kolic").ToString)
            If Not (wSifArt = "") Then
                Return True
            End If
        Next nStav

        Return False
    End Function

End Class
