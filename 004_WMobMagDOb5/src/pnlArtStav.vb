' Keeps an in-memory table of scanned article lines for a document and shows it in a grid, with
' entry boxes for a scan or code, a quantity, a package count and an alternate quantity. Scanner
' input arrives through ProcitanKodArt and typed input through the txtFokus key handlers; both go
' to NapolniPolinja, which looks the article up and passes the result to CistoNapolniPolinja.
' CistoNapolniPolinja appends the row, recomputes totals through IznosDokument, may print a label
' and hands the dataset to Tmf. The quantity, package and alternate-quantity boxes then rewrite
' the last row on Validated, using IznosRedica and IznosDokument. bTekovnaStavka is the shared
' current-row index, InicArtStav must build the table before DrugoInic binds the grid to it, and
' the two buttons raise BaraIzlez.
Option Explicit On
Option Strict On
Option Compare Binary

Imports System.IO.Ports
Imports WMobSerPec.EtiketaPec
Public Class pnlArtStav
    ''' <summary>
    ''' Shown around each label print in ProbajPecatiEtiketa; DrugoInic creates it with the
    ''' Pecatenje level.
    ''' </summary>
    Private PorakaPec As WMobMagDOb5.JaviPor
    Private bIzlezenStatus As frmGlavna.IzlezniStatusi
    Private dsArtStav As System.Data.DataSet
    Private tblArtStav As System.Data.DataTable
    ''' <summary>
    ''' Index of the current row in tblArtStav. A value of -1 means no row, and ResiTekovnaStavka
    ''' then skips selecting a grid row.
    ''' </summary>
    Private bTekovnaStavka As Integer
    Private bVoForma As frmGlavna
    ''' <summary>
    ''' Grid width and two heights recorded once the grid has been sized; the tall height is the
    ''' grid height plus 135.
    ''' </summary>
    Private bSirGrid As Int32
    Private bVisGridKratok As Int32
    Private bVisGridDolg As Int32
    ''' <summary>
    ''' Scan debounce state for ProcitanKodArt. bPrethTikovi holds the tick count of the last
    ''' accepted scan, and 0 means none yet. A scan is dropped if it arrives within
    ''' bBlokSekundiCitac seconds (1 second = TimeSpan.TicksPerSecond ticks) of that scan.
    ''' </summary>
    Private bPrethTikovi As Int64 = 0
    Private bEdnaSekundaImaTikovi As Int64 = TimeSpan.TicksPerSecond
    Private bBlokSekundiCitac As Int32 = 1
    ''' <summary>
    ''' Both are read once from configuration when the panel is built. In NapolniPolinja, AlfaSifArt
    ''' "A" keeps typed codes as trimmed text; otherwise ArtSir gives the width passed to
    ''' TekProm.SrediSifra.
    ''' </summary>
    Private ArtSir As String = TekParam.ZemiOpciiodKonfigSQLB("ArtSir")
    Private AlfaSifArt As String = TekParam.ZemiOpciiodKonfigSQLB("AlfaKatArt")
    ''' <summary>
    ''' True when the most recently added article has an ImaKomerc (package size) above zero.
    ''' ResiTekovnaStavka then sends focus to txtPaket.
    ''' </summary>
    Private bImaKomerc As Boolean = False
    ''' <summary>
    ''' Passed into each article lookup and handed to the detail dialog. txtKolic_Validated compares
    ''' it against a typed quantity when ProvOptZal is "D". It starts at 1.
    ''' </summary>
    Private wOptZal As Decimal = 1
    ''' <summary>
    ''' Raised by cmdNazad and cmdNapred with the exit status they request.
    ''' </summary>
    Public Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)
    ''' <summary>
    ''' A typed entry that starts with this prefix is an article code, not a barcode. The field is
    ''' Shared, so DrugoInic switching it to "." on TedikoHHP changes it for every instance.
    ''' </summary>
    Public Shared PrefixSifra As String = "#"

#Region "Public (zemi i vrati status na zavrshena forma so stavki)"
    ''' <summary>
    ''' The order matters: InicArtStav creates tblArtStav, and DrugoInic binds the grid to it and
    ''' then resets the current row.
    ''' </summary>
    Public Sub New(ByVal VoForma As frmGlavna)
        InitializeComponent()
        bVoForma = VoForma
        InicArtStav()
        DrugoInic()
    End Sub
    ''' <summary>
    ''' Builds every control in code. Positions depend on the device kind and on the Kgr_AltKolic
    ''' and PrikPaketiZaImaKomerc flags, so a layout change has to be checked against each
    ''' combination of them.
    ''' </summary>
    Private Sub DrugoInic()
        PostaviBojaRGB(204, 232, 214)

        Dim FontTekSmall As Font
        Dim tsPrikGridStav As DataGridTableStyle
        Dim iDolzina As Integer
        Dim wKolkuPomah As Integer = 0
        Dim wKolkuPomahDole As Integer = 0

        ' On TedikoHHP, controls below the grid move down by 21 and the two buttons by another 6.
        ' The code prefix becomes ".".
        If KojUred = KoiUredi.TedikoHHP Then
            wKolkuPomah = 21
            wKolkuPomahDole = 6
            PrefixSifra = "."
        End If
        ' DaliResize applies the same offsets but keeps the current prefix.
        If DaliResize = "D" Then
            wKolkuPomah = 21
            wKolkuPomahDole = 6
        End If

        lblFokus = New System.Windows.Forms.Label
        With lblFokus
            .Top = 164 + wKolkuPomah
            .Left = 5
            .Width = 130
            .Height = CInt(15 * TekProm.LabelaMnozitel)
            ' The "#" in the hint text is replaced with the active prefix. This runs after the
            ' TedikoHHP switch, so the hint matches what txtFokus_KeyDown expects.
            .Text = ResNasi.Daj("krt-sken").Replace("#", PrefixSifra)
        End With
        Me.Controls.Add(lblFokus)
        txtFokus = New OpstTextBox(Me)
        With txtFokus
            .Top = 184 + wKolkuPomah
            .Left = 0
            .Width = 130
            .Height = 27
        End With
        Me.Controls.Add(txtFokus)

        ' With alternate quantity on, txtKolic drops to 247 and txtAltKolic takes its 206 slot
        ' above it, with the labels swapped to match.
        If Kgr_AltKolic = "D" Then
            txtKolic = New OpstTextBox(Me)
            With txtKolic
                .Top = 247 + wKolkuPomah
                .Left = 0
                .Width = 50
                .Height = 27
                .BackColor = Color.FromArgb(247, 214, 214)
            End With
            Me.Controls.Add(txtKolic)
        Else
            txtKolic = New OpstTextBox(Me)
            With txtKolic
                .Top = 206 + wKolkuPomah
                .Left = 0
                .Width = 50
                .Height = 27
                .BackColor = Color.FromArgb(247, 214, 214)
            End With
            Me.Controls.Add(txtKolic)
        End If
        lblAltKolic = New System.Windows.Forms.Label
        If Kgr_AltKolic = "D" Then
            With lblAltKolic
                .Top = 230 + wKolkuPomah
                .Left = 0
                .Width = 50
                .Height = CInt(24 * TekProm.LabelaMnozitel)
                .Text = ResNasi.Daj("broevi")
            End With
            Me.Controls.Add(lblAltKolic)
        End If
        ' txtAltKolic is created in both cases but added to Controls only when the flag is on, so
        ' the field is never Nothing in the focus and navigation code.
        txtAltKolic = New OpstTextBox(Me)
        If Kgr_AltKolic = "D" Then
            With txtAltKolic
                .Top = 206 + wKolkuPomah
                .Left = 0
                .Width = 50
                .Height = 27
                .BackColor = Color.FromArgb(247, 214, 214)
            End With
            Me.Controls.Add(txtAltKolic)
        End If

        If Kgr_AltKolic = "D" Then
            lblKolic = New Label
            With lblKolic
                .Top = 247 + wKolkuPomah
                .Left = 56
                .Width = 50
                .Height = CInt(24 * TekProm.LabelaMnozitel)
                .Text = ResNasi.Daj("krt-kolic")
            End With
            Me.Controls.Add(lblKolic)
        Else
            lblKolic = New Label
            With lblKolic
                .Top = 230 + wKolkuPomah
                .Left = 0
                .Width = 50
                .Height = CInt(24 * TekProm.LabelaMnozitel)
                .Text = ResNasi.Daj("krt-kolic")
            End With
            Me.Controls.Add(lblKolic)
        End If

        ' The package box and its label are created only when PrikPaketiZaImaKomerc is "D"; the
        ' Paketi column in InicArtStav follows the same flag.
        If PrikPaketiZaImaKomerc = "D" Then
            txtPaket = New OpstTextBox(Me)
            With txtPaket
                .Top = 206 + wKolkuPomah
                .Left = 55
                .Width = 50
                .Height = 27
                .BackColor = Color.FromArgb(247, 214, 214)
            End With
            Me.Controls.Add(txtPaket)
            lblPaket = New System.Windows.Forms.Label
            With lblPaket
                .Top = 230 + wKolkuPomah
                .Left = 55
                .Width = 50
                .Height = CInt(24 * TekProm.LabelaMnozitel)
                .Text = ResNasi.Daj("krt-paket")
            End With
            Me.Controls.Add(lblPaket)
        End If
        'DataGrid
        bGridPrik = New System.Windows.Forms.DataGrid
        Me.Controls.Add(bGridPrik)
        bGridPrik.Location = New System.Drawing.Point(0, 0)
        ' Worked sizes: on PocketPC the grid is 238 x 145; on TedikoHHP it is 240 x 163; otherwise
        ' it is 227 x 175.
        iDolzina = 115
        Dim iSirina As Integer = 227
        If DaliPocketPC = "D" Then
            iDolzina -= 30
            iSirina = 238
            bGridPrik.Size = New System.Drawing.Size(iSirina, iDolzina + 60)
            iDolzina = iDolzina + 4
        Else
            If KojUred = KoiUredi.TedikoHHP Then
                iDolzina = iDolzina + 48
                bGridPrik.Size = New System.Drawing.Size(iSirina + 13, iDolzina)
            Else
                bGridPrik.Size = New System.Drawing.Size(iSirina, iDolzina + 60)
            End If
        End If
        bSirGrid = bGridPrik.Width
        bVisGridKratok = bGridPrik.Height
        bVisGridDolg = bGridPrik.Height + 135
        ' The style's MappingName must equal the table name "ArtStavki" given in InicArtStav.
        ' Without that match the DataGrid ignores the style and shows the default columns.
        tsPrikGridStav = New System.Windows.Forms.DataGridTableStyle
        With tsPrikGridStav
            .MappingName = "ArtStavki"
        End With
        ' Column order here differs from the table's column order. Rascisten and SpecBarKod get no
        ' style here.
        DodajStilKolona("Rbr", "#", 20, tsPrikGridStav)
        DodajStilKolona("Nom", "k-barkod", 81, tsPrikGridStav)
        DodajStilKolona("Sifra_Art", "k-sifra", 45, tsPrikGridStav)
        DodajStilKolona("KratkaImeArt", "k-ime", 50, tsPrikGridStav)
        DodajStilKolona("Tezina", "k-kolic", 40, tsPrikGridStav)
        DodajStilKolona("DokCena", "k-nab-cena", 60, tsPrikGridStav)
        DodajStilKolona("MagCena", "k-prod-cena", 60, tsPrikGridStav)
        DodajStilKolona("Uces", "k-rabat", 60, tsPrikGridStav)
        DodajStilKolona("NetoNab", "k-netonab", 60, tsPrikGridStav)
        DodajStilKolona("ImaKomerc", "k-pakuv", 60, tsPrikGridStav)
        DodajStilKolona("ProcOsn", "k-proc-ddv", 60, tsPrikGridStav)
        DodajStilKolona("Sifra_Tar", "k-tar", 60, tsPrikGridStav)
        DodajStilKolona("EdMera", "k-edm", 50, tsPrikGridStav)
        DodajStilKolona("DokVredn", "k-nab-vredn", 70, tsPrikGridStav)
        If PrikPaketiZaImaKomerc = "D" Then
            DodajStilKolona("Paketi", "k-paketi", 60, tsPrikGridStav)
        End If
        ' AltKolic always gets a style; a width of 0 keeps it out of view when alternate
        ' quantities are off.
        If Kgr_AltKolic = "D" Then
            DodajStilKolona("AltKolic", "k-broevi", 60, tsPrikGridStav)
        Else
            DodajStilKolona("AltKolic", "k-broevi", 0, tsPrikGridStav)
        End If
        bGridPrik.TableStyles.Add(tsPrikGridStav)
        ' The grid is bound straight to tblArtStav, so added, edited and removed rows appear
        ' without any refresh call.
        bGridPrik.DataSource = tblArtStav
        bGridPrik.RowHeadersVisible = False

        ' Shows the name of the most recently added article; BrisiZbirovi clears it first.
        lblImeArt = New OpstLbl(Me, 1, bGridPrik.Bottom, 100, "")
        FontTekSmall = New Font(lblImeArt.Font.Name, 9, FontStyle.Regular)
        With lblImeArt
            .Top = bGridPrik.Bottom + 3
            .BackColor = Color.LightBlue
            .Width = 228
            .Font = FontTekSmall
            .Height = CInt(15 * TekProm.LabelaMnozitel)
        End With
        ' Sits over the right end of lblImeArt. IznosDokument brings it forward when at least one
        ' package-type row exists and sends it back otherwise.
        lblBrojPaketi = New OpstLbl(Me, 1, 1, 1, "")
        With lblBrojPaketi
            .Top = lblImeArt.Top
            .BackColor = Color.White
            .Font = New Font(FontTekSmall.Name, FontTekSmall.Size, FontStyle.Bold)
            .Width = 60
            .Height = lblImeArt.Height
            .Left = lblImeArt.Right - .Width
            .TextAlign = ContentAlignment.TopRight
            .BringToFront()
        End With


        ' Placed at the right edge below the name: left = 230 - 60 - 1 = 169. lblImaKomerc sits
        ' directly left of it at 129.
        lblCena = New OpstLbl(Me, 1, 1, 1, "")
        With lblCena
            .Width = 60
            .Height = CInt(15 * TekProm.LabelaMnozitel)
            .Location = New System.Drawing.Point(230 - .Width - 1, lblImeArt.Bottom)
            .BackColor = Color.LightGreen
            .Font = FontTekSmall
            .TextAlign = ContentAlignment.TopRight
        End With
        lblImaKomerc = New OpstLbl(Me, 1, 1, 1, "")
        With lblImaKomerc
            .Width = 40
            .Location = New System.Drawing.Point(lblCena.Left - .Width, lblCena.Top)
            .Font = FontTekSmall
            .Height = lblCena.Height
            .BackColor = Color.Yellow
            .TextAlign = ContentAlignment.TopRight
        End With
        lblImaKomerc.BringToFront()
        lblCena.BringToFront()


        ' Placed one label height above lblCena, so it overlaps the name row. It stays hidden when
        ' ZalOdDrugaOE converts to 0.
        lblZalihaOdOe = New OpstLbl(Me, 1, 1, 1, "")
        With lblZalihaOdOe
            .Width = 60
            .Height = CInt(15 * TekProm.LabelaMnozitel)
            .Location = New System.Drawing.Point(230 - .Width - 1, lblCena.Location.Y - lblCena.Height)
            .Font = FontTekSmall
            .Height = lblCena.Height
            .BackColor = Color.LightPink
            .TextAlign = ContentAlignment.TopRight
        End With
        If ObjVoInt(ZalOdDrugaOE) = 0 Then lblZalihaOdOe.Visible = False


        ' Large figure to the right of txtFokus, bottom-aligned with it. IznosDokument writes the
        ' rounded document value into it.
        lblPaketi = New OpstLbl(Me, 135, 1, 100, "")
        With lblPaketi
            .Font = New Font(lblPaketi.Font.Name, 14, FontStyle.Regular)
            .Size = New Size(lblPaketi.Width, txtFokus.Height)
            .Location = New System.Drawing.Point(txtFokus.Right + 5, txtFokus.Bottom - .Height)
        End With


        ' With the package box present, the buttons shrink to 60 wide from x = 110 so they clear
        ' it; otherwise each is 90 wide from x = 50.
        If PrikPaketiZaImaKomerc = "D" Then
            cmdNazad = New WMobMagDOb5.OpstButtonLok(Me, 110, 205 + wKolkuPomah + wKolkuPomahDole, 60, 35, "k-vlevo")
            cmdNapred = New WMobMagDOb5.OpstButtonLok(Me, 170, 205 + wKolkuPomah + wKolkuPomahDole, 60, 35, "k-vdesno")
        Else
            cmdNazad = New WMobMagDOb5.OpstButtonLok(Me, 50, 205 + wKolkuPomah + wKolkuPomahDole, 90, 35, "k-vlevo")
            cmdNapred = New WMobMagDOb5.OpstButtonLok(Me, 140, 205 + wKolkuPomah + wKolkuPomahDole, 90, 35, "k-vdesno")
        End If
        cmdNazad.BackColor = Color.FromArgb(77, 179, 138)
        cmdNapred.BackColor = Color.FromArgb(77, 179, 138)

        ' Starts with no current row, so ResiTekovnaStavka only puts focus on the scan box.
        bTekovnaStavka = -1
        ResiTekovnaStavka(True)

        PorakaPec = New JaviPor(WMobMagDOb5.JaviPor.OpasNivo.Pecatenje, Me, WMobMagDOb5.JaviPor.JaviDodOpc.Nisto)

        ' Repeated after every control exists so the overlapping stock, package-size and price
        ' labels stay above lblImeArt.
        lblZalihaOdOe.BringToFront()
        lblImaKomerc.BringToFront()
        lblCena.BringToFront()
    End Sub

    ''' <summary>
    ''' Creates the single table "ArtStavki" inside dsArtStav. Rbr is Int16 and holds row numbers up
    ''' to 32767. Paketi exists only under PrikPaketiZaImaKomerc; the code that touches it runs
    ''' under the same flag or from txtPaket, which exists only then.
    ''' </summary>
    Private Sub InicArtStav()
        dsArtStav = New System.Data.DataSet
        tblArtStav = dsArtStav.Tables.Add("ArtStavki")
        Dim dcStavArt As System.Data.DataColumn
        dcStavArt = New System.Data.DataColumn("Rbr", System.Type.GetType("System.Int16"))
        tblArtStav.Columns.Add(dcStavArt)
        dcStavArt = New System.Data.DataColumn("Nom", System.Type.GetType("System.String"))
        tblArtStav.Columns.Add(dcStavArt)
        dcStavArt = New System.Data.DataColumn("Sifra_Art", System.Type.GetType("System.String"))
        tblArtStav.Columns.Add(dcStavArt)
        dcStavArt = New System.Data.DataColumn("Tezina", System.Type.GetType("System.Decimal"))
        tblArtStav.Columns.Add(dcStavArt)
        dcStavArt = New System.Data.DataColumn("KratkaImeArt", System.Type.GetType("System.String"))
        tblArtStav.Columns.Add(dcStavArt)
        dcStavArt = New System.Data.DataColumn("Uces", System.Type.GetType("System.Decimal"))
        tblArtStav.Columns.Add(dcStavArt)
        dcStavArt = New System.Data.DataColumn("DokCena", System.Type.GetType("System.Decimal"))
        tblArtStav.Columns.Add(dcStavArt)
        dcStavArt = New System.Data.DataColumn("MagCena", System.Type.GetType("System.Decimal"))
        tblArtStav.Columns.Add(dcStavArt)
        dcStavArt = New System.Data.DataColumn("NetoNab", System.Type.GetType("System.Decimal"))
        tblArtStav.Columns.Add(dcStavArt)
        dcStavArt = New System.Data.DataColumn("ImaKomerc", System.Type.GetType("System.Decimal"))
        tblArtStav.Columns.Add(dcStavArt)
        dcStavArt = New System.Data.DataColumn("ProcOsn", System.Type.GetType("System.Decimal"))
        tblArtStav.Columns.Add(dcStavArt)
        dcStavArt = New System.Data.DataColumn("Sifra_Tar", System.Type.GetType("System.String"))
        tblArtStav.Columns.Add(dcStavArt)
        dcStavArt = New System.Data.DataColumn("Rascisten", System.Type.GetType("System.String"))
        tblArtStav.Columns.Add(dcStavArt)
        dcStavArt = New System.Data.DataColumn("EdMera", System.Type.GetType("System.String"))
        tblArtStav.Columns.Add(dcStavArt)
        dcStavArt = New System.Data.DataColumn("DokVredn", System.Type.GetType("System.Decimal"))
        tblArtStav.Columns.Add(dcStavArt)
        dcStavArt = New System.Data.DataColumn("SpecBarKod", System.Type.GetType("System.String"))
        tblArtStav.Columns.Add(dcStavArt)
        If PrikPaketiZaImaKomerc = "D" Then
            dcStavArt = New System.Data.DataColumn("Paketi", System.Type.GetType("System.Decimal"))
            tblArtStav.Columns.Add(dcStavArt)
        End If
        dcStavArt = New System.Data.DataColumn("AltKolic", System.Type.GetType("System.Decimal"))
        tblArtStav.Columns.Add(dcStavArt)

    End Sub
    ''' <summary>
    ''' Delegates to Tmf, which also receives the dataset after each added row (ZapisiAkoTrebaXML)
    ''' and restores it in RecoverProbaj (VratiOdXML).
    ''' </summary>
    Public Sub InicXML()
        Call Tmf.NajdiNovIndex()
    End Sub
    ''' <summary>
    ''' Clears every row, resets the current index to -1 and returns focus to the scan box.
    ''' OdPocetok also clears the summary labels.
    ''' </summary>
    Public Sub OdnovoDok(ByVal DaliPolniOdPrioritetnaLista As Boolean)
        tblArtStav.Rows.Clear()
        bTekovnaStavka = -1
        ResiTekovnaStavka(True)
    End Sub
#End Region

#Region "Brza navigacija so Vlevo Vdesno + NapredNazad"
    Private Enum NapredNazad
        Napred
        Nazad
    End Enum
    Private Enum KoiSkoknaOd
        Nekade
        BrzArt
        Kolic
        Pakuv
        Rabat
    End Enum
    ''' <summary>
    ''' Moves focus to the control after Kontrola and returns it. Without alternate quantity the
    ''' order is txtFokus → txtKolic → txtPaket (when packages are shown) → txtFokus. With alternate
    ''' quantity, txtFokus → txtAltKolic → txtKolic comes first. Buttons go cmdNazad → cmdNapred →
    ''' txtFokus. An unknown control returns Nothing and focus stays put.
    ''' </summary>
    Public Overrides Function SlednaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Dim wSleden As Control = Nothing
        If Kontrola Is txtFokus Then
            If PrikPaketiZaImaKomerc = "D" AndAlso bImaKomerc = True Then
                wSleden = txtPaket
            Else
                wSleden = txtKolic
            End If
            ' This test decides the result for txtFokus: txtAltKolic when alternate quantities are
            ' on, txtKolic otherwise.
            If Kgr_AltKolic = "D" Then
                wSleden = txtAltKolic
            Else
                wSleden = txtKolic
            End If
        ElseIf Kontrola Is txtKolic Then
            If PrikPaketiZaImaKomerc = "D" Then
                wSleden = txtPaket
            Else
                wSleden = txtFokus
            End If
        ElseIf Kontrola Is txtPaket Then
            wSleden = txtFokus
        ElseIf Kontrola Is txtAltKolic Then
            If Kgr_AltKolic = "D" Then
                wSleden = txtKolic
            Else
                wSleden = txtFokus
            End If
        ElseIf Kontrola Is cmdNazad Then
            wSleden = cmdNapred
        ElseIf Kontrola Is cmdNapred Then
            wSleden = txtFokus
        Else
            Return Nothing
        End If
        wSleden.Focus()
        Return wSleden
    End Function
    ''' <summary>
    ''' Not the mirror of SlednaKontrola. Every entry box except txtKolic goes back to txtKolic,
    ''' txtKolic goes to txtFokus, and the buttons step back toward txtFokus.
    ''' </summary>
    Public Overrides Function PrethodnaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Dim wPret As Control = Nothing
        If Kontrola Is txtFokus Then
            wPret = txtKolic
        ElseIf Kontrola Is txtPaket Then
            wPret = txtKolic
        ElseIf Kontrola Is txtAltKolic Then
            wPret = txtKolic
        ElseIf Kontrola Is txtKolic Then
            wPret = txtFokus
        ElseIf Kontrola Is cmdNapred Then
            wPret = cmdNazad
        ElseIf Kontrola Is cmdNazad Then
            wPret = txtFokus
        Else
            Return Nothing
        End If
        wPret.Focus()
        Return wPret
    End Function
#End Region

#Region "Tekovna Stavka (izmeni, dodadi..., brishi)"
    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property
    ''' <summary>
    ''' The setter only stores the index. The grid selection follows the next time ResiTekovnaStavka
    ''' runs.
    ''' </summary>
    Public Property TekovnaStavka() As Integer
        Get
            Return bTekovnaStavka
        End Get
        Set(ByVal Value As Integer)
            bTekovnaStavka = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the live table object held by the panel, so callers read and change the same rows
    ''' the grid shows.
    ''' </summary>
    Public ReadOnly Property TabStavki() As System.Data.DataTable
        Get
            Return tblArtStav
        End Get
    End Property
    ''' <summary>
    ''' Selects bTekovnaStavka in the grid when it is 0 or more; an out-of-range index throws there
    ''' and is ignored. True sends focus to the scan box. False picks the next input for a
    ''' just-added row: txtPaket if the article has a package size and packages are shown, else
    ''' txtAltKolic with alternate quantities on, else txtKolic.
    ''' </summary>
    Private Sub ResiTekovnaStavka(ByVal VratiSeVoFokus As Boolean)
        If bTekovnaStavka >= 0 Then
            Try
                bGridPrik.CurrentRowIndex = bTekovnaStavka
            Catch ex As Exception
            End Try
        End If
        If VratiSeVoFokus = True Then
            FokusNeutr()
        Else
            If PrikPaketiZaImaKomerc = "D" And bImaKomerc = True Then
                txtPaket.Focus()
            ElseIf Kgr_AltKolic = "D" Then
                txtAltKolic.Focus()
            Else
                txtKolic.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Scans every row with a non-blank Sifra_Art. It returns the summed quantity and writes the
    ''' summed quantity × unit price, rounded to 2, into lblPaketi. lblCena and lblImaKomerc end up
    ''' showing the values of the last such row. Example with VratiDokCena "N", DokCena 100, Uces
    ''' 10, ProcOsn 18: unit price 100 × 0.9 × 1.18 = 106.2, and quantity 2 adds 212.4.
    ''' </summary>
    Private Function IznosDokument() As Decimal
        Dim i As Integer = tblArtStav.Rows.Count
        Dim tr As System.Data.DataRow
        Dim wTezina As Decimal
        Dim wVrednost As Decimal
        Dim wVkTezina As Decimal
        Dim wTezinIProd As Decimal
        Dim wCena As Decimal
        Dim wImaKomerc As Decimal
        Dim iSpecBarKod As String
        Dim wBrPaketi As Integer = 0
        Dim wVkSpecPrik As Decimal = 0
        If tblArtStav.Rows Is Nothing = True Then
            Return 0
        Else
            For k As Integer = 0 To i - 1
                tr = tblArtStav.Rows(k)
                If ObjVoStr(tr.Item("Sifra_Art")).Trim <> "" Then
                    wTezina = ObjVoDec(ObjVoStr(tr.Item("Tezina")))
                    If VratiDokCena = "N" Then
                        wCena = ObjVoDec(ObjVoStr(tr.Item("DokCena"))) * (1 - (ObjVoDec(ObjVoStr(tr.Item("Uces"))) / 100)) * (1 + (ObjVoDec(ObjVoStr(tr.Item("ProcOsn"))) / 100))
                    Else
                        wCena = ObjVoDec(ObjVoStr(tr.Item("DokCena"))) * (1 - (ObjVoDec(ObjVoStr(tr.Item("Uces"))) / 100))
                    End If
                    ' A zero-quantity row adds nothing to either total but still updates the price
                    ' labels and can still count as a package row.
                    If wTezina <> 0 Then
                        wTezinIProd = wTezinIProd + wTezina
                        wVkTezina = wVkTezina + (wTezina * wCena)
                    End If
                    wImaKomerc = ObjVoDec(tr.Item("ImaKomerc"))
                    lblCena.Text = wCena.ToString("0.###")
                    lblImaKomerc.Text = wImaKomerc.ToString("0.##")
                    iSpecBarKod = ObjVoStr(tr.Item("SpecBarKod"))
                    ' A row counts as a package row when SpecBarKod is non-empty and ImaKomerc is
                    ' 0 (the "I" rows CistoNapolniPolinja writes), or when SpecBarKod is "P"
                    ' whatever its package size.
                    If iSpecBarKod.Length > 0 AndAlso wImaKomerc = 0 Then
                        wBrPaketi += 1
                    ElseIf iSpecBarKod = "P" Then
                        wBrPaketi += 1
                    End If
                End If
            Next

            lblPaketi.Text = Math.Round(wVkTezina, 2).ToString
            If wBrPaketi > 0 Then
                lblBrojPaketi.Text = ResNasi.Daj("kpak-skrateno") + " " + wBrPaketi.ToString
                lblBrojPaketi.BringToFront()
            Else
                lblBrojPaketi.Text = ""
                lblBrojPaketi.SendToBack()
            End If

            ' Callers in this class ignore the returned quantity and use only the label updates.
            Return wTezinIProd
        End If
    End Function
    ''' <summary>
    ''' Makes the chosen grid row current before PrikEdnaStavka opens it, because BrisiStavka
    ''' deletes by bTekovnaStavka.
    ''' </summary>
    Private Sub SmestiVoTxt(ByVal wRed As Integer)
        bTekovnaStavka = wRed
        ResiTekovnaStavka(True)
    End Sub
    ''' <summary>
    ''' Input that is not numeric shows a message, plays the failure sound, focuses the scan box and
    ''' returns False. A zero or negative number only warns and still returns True, so the row is
    ''' still added.
    ''' </summary>
    Private Function ProveriKolicina(ByVal wKolic As String) As Boolean
        If IsNumeric(wKolic) = False Then
            MessageBox.Show("NEPRAVILEN ZAPIS ZA KOLICINA")
            txtFokus.Focus()
            Zvuk_Neuspeh()
            Return False
        End If
        If ObjVoDec(wKolic) <= 0 Then
            MessageBox.Show("PAZI! Kolicinata ne e pozitivna!")
            Zvuk_Pras()
        End If
        Return True
    End Function
    ''' <summary>
    ''' Adds one row per call. An empty OdBarKod means OdSifra is an article code; otherwise
    ''' OdBarKod is a scanned or typed barcode. When the lookup fails, a row is still added, under
    ''' frmGlavna.DefArt or with a blank code. The stock label is rewritten from wZal at the end.
    ''' </summary>
    Private Sub NapolniPolinja(ByVal OdBarKod As String, ByVal OdSifra As String)
        Dim wSifArtFlexN As String
        Dim WOEdinecna As Boolean
        Dim wTezenjeKomisionV As Boolean
        Dim wIznosFlexN As Decimal
        Dim wTezinaFlexN As Decimal
        Dim wImeArt As String = ""
        Dim wSifArt As String = ""
        Dim wGrupa As String = ""
        Dim wTezina As Decimal = 0
        Dim wImaOrg As String = ""
        Dim wRab As Decimal = 0
        Dim wDokCena As Decimal = 0
        Dim wMagCena As Decimal = 0
        Dim wImaKomerc As Decimal = 0
        Dim wProcOsn As Decimal = 0
        Dim wSifra_Tar As String = ""
        Dim wEdMera As String = ""
        Dim wDozvArt As String = ""
        Dim wKomintArt As String = ""
        Dim wKlasa As String = ""
        Dim wSpecBarKod As String = ""
        Dim wRascisten As Boolean
        Dim wKomint As String
        Dim DaliOK As Boolean
        Dim wZal As Decimal = 0
        Dim wKolDrug As Decimal
        Dim wDaliSeBaraGenBarKod As String
        Dim wSifArtPoBroj As String

        OdBarKod = OdBarKod.Trim
        wSifArt = wSifArt.Trim
        ' The form's supplier code goes into every lookup; wKomintArt from the lookup is later
        ' compared with TekKomint.
        wKomint = bVoForma.Sifra_Dob
        wRascisten = False
        ' If both inputs are empty, no row is added and only the stock label is reset.
        If OdBarKod = "" Then
            If OdSifra = "" Then
            Else
                ' Numeric codes are normalised by TekProm.SrediSifra to the ArtSir width, or to 6
                ' when ArtSir is not a positive number. Alphanumeric codes ("A") are only trimmed.
                If AlfaSifArt = "A" Then
                    OdSifra = OdSifra.Trim
                ElseIf ObjVoInt(ArtSir.Trim) > 0 Then
                    OdSifra = TekProm.SrediSifra(OdSifra, ObjVoInt(ArtSir.Trim))
                Else
                    OdSifra = TekProm.SrediSifra(OdSifra, 6)
                End If
                ' A code entry adds a quantity of 1; the quantity box can change it afterwards.
                wTezina = 1
                If bVoForma.OnlineArt = True Then
                    DaliOK = BazaKatArt.NajdiArtiklUnv(Nothing, BazaKonfigCE.TekOpcii.Sifra_OE_Pak, "", OdSifra, wKomint, wImeArt, wImaOrg, wRab, wDokCena, wMagCena, wImaKomerc, wProcOsn, wSifra_Tar, wEdMera, wRascisten, bVoForma.OnlineReuse, wDozvArt, wKomintArt, "", wZal, wOptZal, False, "")
                    wDaliSeBaraGenBarKod = "D"
                    ' For an unknown code, the row is recorded under frmGlavna.DefArt with Nom set
                    ' to the prefix plus the normalised code, and "N" goes into the Rascisten
                    ' column.
                    If DaliOK = False Then
                        wDaliSeBaraGenBarKod = "N"
                        OdBarKod = PrefixSifra + OdSifra
                        OdSifra = frmGlavna.DefArt
                    End If
                    wKolDrug = 0
                    If Kgr_AltKolic = "D" Then
                        If BazaKatArt.ZemiKolkuDrg(wSifArt, wKolDrug) = False Then
                        End If
                    End If
                    ' ProvDozvArt other than "D" or "2" skips the checks. Otherwise an article
                    ' marked "N" is refused, a zero shop price is refused when ProveriMagCena is
                    ' "D", and a supplier mismatch with TekKomint only warns before the row is
                    ' added.
                    If ProvDozvArt <> "D" AndAlso ProvDozvArt <> "2" Then
                        CistoNapolniPolinja(OdSifra, wImeArt, wTezina, OdBarKod, wImaKomerc, wRab, wDokCena, wMagCena, wProcOsn, wSifra_Tar, wDaliSeBaraGenBarKod, wEdMera, wZal, wKolDrug, "")
                    Else
                        If wDozvArt = "N" AndAlso (ProvDozvArt = "D" OrElse ProvDozvArt = "2") Then
                            ' Lets pending window messages run before the sound and the modal
                            ' message box.
                            System.Windows.Forms.Application.DoEvents()
                            Zvuk_Neuspeh()
                            MsgBox(ResNasi.Daj("nedozv-art"), MsgBoxStyle.Exclamation, ResNasi.Daj("zabrana"))
                        ElseIf wMagCena = 0 AndAlso ProveriMagCena = "D" Then
                            System.Windows.Forms.Application.DoEvents()
                            Zvuk_Neuspeh()
                            Msg.Kazi("k-magcena-0", wSifArt + "  " + wImeArt, True)
                        Else
                            If wKomintArt <> TekKomint AndAlso wKomintArt.Trim <> "" AndAlso TekKomint.Trim <> "" Then
                                System.Windows.Forms.Application.DoEvents()
                                Zvuk_Pras()
                                MsgBox(ResNasi.Daj("ne-e-toj-dobav"), MsgBoxStyle.Information, ResNasi.Daj("informacija"))
                            End If
                            CistoNapolniPolinja(OdSifra, wImeArt, wTezina, OdBarKod, wImaKomerc, wRab, wDokCena, wMagCena, wProcOsn, wSifra_Tar, wDaliSeBaraGenBarKod, wEdMera, wOptZal, wKolDrug, "")
                        End If
                    End If
                Else
                    ' Offline, no lookup is made: the row goes under DefArt with the prefixed code
                    ' in Nom and zero prices.
                    OdBarKod = PrefixSifra + OdSifra
                    OdSifra = frmGlavna.DefArt
                    CistoNapolniPolinja(OdSifra, "", wTezina, OdBarKod, 0, 0, 0, 0, 0, "", "", "", 0, 0)
                End If

            End If
        Else
            ' A barcode longer than 25 characters adds nothing.
            If OdBarKod.Length <= 25 Then
                wTezina = 1
                ' Online barcode lookup tries three forms in turn. First the barcode as read. Then
                ' "P" plus the barcode, which on success sets quantity to the article's ImaKomerc
                ' and SpecBarKod to "P". Then, for 12- or 13-digit codes starting with "2", the
                ' quantity is read out of the barcode itself.
                If bVoForma.OnlineArt = True Then
                    ' Clearing the code makes the lookup go by barcode alone.
                    wSifArt = ""
                    DaliOK = BazaKatArt.NajdiArtiklUnv(Nothing, BazaKonfigCE.TekOpcii.Sifra_OE_Pak, OdBarKod, wSifArt, wKomint, wImeArt, wImaOrg, wRab, wDokCena, wMagCena, wImaKomerc, wProcOsn, wSifra_Tar, wEdMera, wRascisten, bVoForma.OnlineReuse, wDozvArt, wKomintArt, "", wZal, wOptZal, False, "")
                    If DaliOK = False Then
                        wSifArt = ""
                        DaliOK = BazaKatArt.NajdiArtiklUnv(Nothing, BazaKonfigCE.TekOpcii.Sifra_OE_Pak, "P" & OdBarKod, wSifArt, wKomint, wImeArt, wImaOrg, wRab, wDokCena, wMagCena, wImaKomerc, wProcOsn, wSifra_Tar, wEdMera, wRascisten, bVoForma.OnlineReuse, wDozvArt, wKomintArt, "", wZal, wOptZal, False, "")
                        If DaliOK = True Then
                            wSpecBarKod = "P"
                            wTezina = wImaKomerc
                        End If
                    End If
                    If DaliOK = False Then
                        If OdBarKod.Length = 12 OrElse OdBarKod.Length = 13 Then 'UPC, EAN
                            If OdBarKod.StartsWith("2") Then
                                ' When IfcMer.Bar_9_VagaKonfigKolku is above 0,
                                ' IfcMer.MerenArtiklLiE_FlexN splits the barcode into code and
                                ' quantity. The code is normalised to width 6 and looked up, and
                                ' the name is cut to 27 characters.
                                If IfcMer.Bar_9_VagaKonfigKolku > 0 Then
                                    DaliOK = IfcMer.MerenArtiklLiE_FlexN(bVoForma.OnlineReuse, wRascisten, OdBarKod, wSifArtFlexN, wTezinaFlexN, wTezenjeKomisionV, wIznosFlexN, WOEdinecna)
                                    If DaliOK Then
                                        wSifArt = wSifArtFlexN
                                        wSifArt = TekProm.SrediSifra(wSifArt, 6)
                                        DaliOK = BazaKatArt.NajdiArtiklUnv(Nothing, BazaKonfigCE.TekOpcii.Sifra_OE_Pak, "", wSifArt, wKomint, wImeArt, wImaOrg, wRab, wDokCena, wMagCena, wImaKomerc, wProcOsn, wSifra_Tar, wEdMera, wRascisten, bVoForma.OnlineReuse, wDozvArt, wKomintArt, "", wZal, wOptZal, False, "")
                                        If DaliOK Then
                                            wImeArt = Mid(wImeArt, 1, 27)
                                            wTezina = wTezinaFlexN
                                            If DaliOK = True Then wSpecBarKod = "I"
                                        End If
                                    End If
                                Else
                                    ' Otherwise configuration gives the layout: the code is
                                    ' KlkChrSifArtPrivBar characters after the leading "2", and
                                    ' the quantity is DolzTezinaPrivBar digits from
                                    ' PocChrTezinaPrivBar, divided by 1000. Example with 5, 8 and
                                    ' 5 on "2123450012349": code "12345", quantity "01234" →
                                    ' 1.234.
                                    wSifArt = Mid(OdBarKod, 2, KlkChrSifArtPrivBar)
                                    wSifArtPoBroj = OdBarKod
                                    ' With SifArtVoPrivBar "N", the extracted digits are sent in
                                    ' the barcode slot with no code. Otherwise the full barcode
                                    ' and the code are both sent, and a 5-character code is
                                    ' normalised to width 6.
                                    If SifArtVoPrivBar = "N" Then
                                        wSifArtPoBroj = wSifArt
                                        wSifArt = ""
                                    ElseIf KlkChrSifArtPrivBar = 5 Then
                                        wSifArt = TekProm.SrediSifra(wSifArt, 6)
                                    End If
                                    DaliOK = BazaKatArt.NajdiArtiklUnv(Nothing, BazaKonfigCE.TekOpcii.Sifra_OE_Pak, wSifArtPoBroj, wSifArt, wKomint, wImeArt, wImaOrg, wRab, wDokCena, wMagCena, wImaKomerc, wProcOsn, wSifra_Tar, wEdMera, wRascisten, bVoForma.OnlineReuse, wDozvArt, wKomintArt, "", wZal, wOptZal, False, "")
                                    If DaliOK Then
                                        wImeArt = Mid(wImeArt, 1, 27)
                                        ' A non-numeric quantity field makes DaliOK False. The row
                                        ' is still added, marked "N" and without SpecBarKod "I".
                                        DaliOK = ProveriKolicina(Mid(OdBarKod, PocChrTezinaPrivBar, DolzTezinaPrivBar))
                                        wTezina = ObjVoDec(Mid(OdBarKod, PocChrTezinaPrivBar, DolzTezinaPrivBar)) / 1000
                                        If DaliOK = True Then wSpecBarKod = "I"
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' The lookup outcome is what reaches the Rascisten column: "D" when found, "N"
                    ' when not.
                    If DaliOK = True Then
                        wDaliSeBaraGenBarKod = "D"
                    Else
                        wDaliSeBaraGenBarKod = "N"
                    End If
                    wKolDrug = 0
                    If Kgr_AltKolic = "D" Then
                        If BazaKatArt.ZemiKolkuDrg(wSifArt, wKolDrug) = False Then
                        End If

                    End If
                    If ProvDozvArt <> "D" AndAlso ProvDozvArt <> "2" Then
                        CistoNapolniPolinja(wSifArt, wImeArt, wTezina, OdBarKod, wImaKomerc, wRab, wDokCena, wMagCena, wProcOsn, wSifra_Tar, wDaliSeBaraGenBarKod, wEdMera, wZal, wKolDrug, wSpecBarKod)
                    Else
                        If wDozvArt = "N" AndAlso (ProvDozvArt = "D" OrElse ProvDozvArt = "2") Then
                            System.Windows.Forms.Application.DoEvents()
                            Zvuk_Neuspeh()
                            MsgBox(ResNasi.Daj("nedozv-art"), MsgBoxStyle.Exclamation, ResNasi.Daj("zabrana"))
                        ElseIf wMagCena = 0 AndAlso ProveriMagCena = "D" Then
                            System.Windows.Forms.Application.DoEvents()
                            Zvuk_Neuspeh()
                            Msg.Kazi("k-magcena-0", wSifArt + "  " + wImeArt, True)
                        Else
                            If wKomintArt <> TekKomint AndAlso wKomintArt.Trim <> "" AndAlso TekKomint.Trim <> "" Then
                                System.Windows.Forms.Application.DoEvents()
                                Zvuk_Pras()
                                MsgBox(ResNasi.Daj("ne-e-toj-dobav"), MsgBoxStyle.Information, ResNasi.Daj("informacija"))
                            End If
                            CistoNapolniPolinja(wSifArt, wImeArt, wTezina, OdBarKod, wImaKomerc, wRab, wDokCena, wMagCena, wProcOsn, wSifra_Tar, wDaliSeBaraGenBarKod, wEdMera, wZal, wKolDrug, wSpecBarKod)
                        End If
                    End If

                Else
                    ' Offline, a barcode becomes a row with a blank code and zero prices.
                    ' IznosDokument and ImaStavki skip such rows, but ImaPakListaStav counts them
                    ' through Nom.
                    CistoNapolniPolinja("", "", wTezina, OdBarKod, 0, 0, 0, 0, 0, "", "", "", 0, 0)
                End If
            End If
        End If
        ' The ".####" format drops the leading zero: 0.5 shows as ".5".
        lblZalihaOdOe.Text = wZal.ToString(".####")
    End Sub
    ''' <summary>
    ''' Builds and appends one row. Prices go through the ".00##" format, which rounds to at most
    ''' four decimals, before landing in Decimal columns. Worked values for quantity 2, DokCena 100,
    ''' Uces 10, ProcOsn 18: NetoNab = 100 × 0.9 = 90.00 and DokVredn = round(2 × 100 × 0.9 × 1.18,
    ''' 2) = 212.40.
    ''' </summary>
    Private Sub CistoNapolniPolinja(ByVal SifArt As String, ByVal ImeArt As String, ByVal Tezina As Decimal, ByVal OdBarKod As String, ByVal ImaKomerc As Decimal, ByVal Uces As Decimal, ByVal DokCena As Decimal, ByVal MagCena As Decimal, ByVal ProcOsn As Decimal, ByVal Sifra_Tar As String, ByVal Rascisten As String, ByVal EdMera As String, ByVal TekZal As Decimal, ByVal KolkuDrg As Decimal, Optional ByVal SpecBarKod As String = "")
        BrisiZbirovi()
        Dim tr As System.Data.DataRow = tblArtStav.NewRow
        With tr
            ' Rbr is the 1-based position; BrisiStavka renumbers after a deletion.
            .Item("Rbr") = tblArtStav.Rows.Count + 1
            .Item("Nom") = OdBarKod
            .Item("Sifra_Art") = SifArt
            .Item("KratkaImeArt") = ImeArt.ToLower.Trim
            .Item("Tezina") = Tezina
            .Item("ImaKomerc") = ImaKomerc
            .Item("Uces") = Uces
            .Item("DokCena") = DokCena.ToString(".00##")
            .Item("MagCena") = MagCena.ToString(".00##")
            .Item("ProcOsn") = ProcOsn
            .Item("Sifra_Tar") = Sifra_Tar
            .Item("EdMera") = EdMera
            .Item("NetoNab") = (DokCena * (1 - (Uces / 100))).ToString(".00##")
            ' A row without an article code gets Rascisten "N" whatever the caller passed.
            If SifArt = "" Then
                .Item("Rascisten") = "N"
            Else
                .Item("Rascisten") = Rascisten
            End If
            .Item("DokVredn") = Math.Round(((Tezina * DokCena) * (1 - (Uces / 100))) * (1 + (ProcOsn / 100)), 2)
            ' "I" is stored only when the package size is 0; "P" is stored whatever the size. Any
            ' other value leaves the column unset.
            If SpecBarKod = "I" AndAlso ObjVoDec(.Item("ImaKomerc")) = 0 Then

                .Item("SpecBarKod") = "I"
            ElseIf SpecBarKod = "P" Then
                .Item("SpecBarkod") = "P"
            End If
            If Kgr_AltKolic = "D" Then

                .Item("AltKolic") = KolkuDrg
            End If
        End With
        ' Recorded for ResiTekovnaStavka, which runs next and picks the box to focus.
        If ImaKomerc > 0 Then
            bImaKomerc = True
        Else
            bImaKomerc = False
        End If

        tblArtStav.Rows.Add(tr)
        ' The new row, the last in the table, becomes the current row.
        bTekovnaStavka += 1
        bTekovnaStavka = tblArtStav.Rows.Count - 1
        ' Order after the append: sound, focus to the row's next input, totals (refilling the
        ' labels BrisiZbirovi cleared), then the name label.
        Zvucite()
        ResiTekovnaStavka(False)
        IznosDokument()

        lblImeArt.Text = ImeArt

        lblCena.BringToFront()
        lblImaKomerc.BringToFront()
        ' EtiketiOpt prints a label for every added article. PrasEtiketiOpt first asks, showing
        ' name, price and stock, with Ne as the default answer.
        If bVoForma.EtiketiOpt = True Then
            ProbajPecatiEtiketa(SifArt)
        ElseIf bVoForma.PrasEtiketiOpt = True Then
            If Msg.PrasArt("Da se pecati etiketa ? ", ImeArt.ToLower.Trim + vbCrLf + vbCrLf + " CENA:" + MagCena.ToString(".00##") + " ZALIHA:" + CStr(TekZal), DaNe.Ne, True) = True Then
                ProbajPecatiEtiketa(SifArt)
            End If

        End If
        ' After each added row, the current index and the whole dataset go to Tmf; RecoverProbaj
        ' can later reload a saved file.
        Tmf.ZapisiAkoTrebaXML(bTekovnaStavka, dsArtStav)

    End Sub
    ''' <summary>
    ''' Leaves lblBrojPaketi alone; IznosDokument resets it after the next row is added, and
    ''' DodatnoBrisi clears it on a full reset.
    ''' </summary>
    Private Sub BrisiZbirovi()
        lblPaketi.Text = ""
        lblImaKomerc.Text = ""
        lblCena.Text = ""
        lblImeArt.Text = ""
    End Sub
    Private Sub DodatnoBrisi()
        lblBrojPaketi.Text = ""
        lblBrojPaketi.SendToBack()
    End Sub
    ''' <summary>
    ''' Entry point for scanner reads. Example: previous scan accepted at t, new one at t + 0.4 s →
    ''' 4,000,000 ticks against a limit of 10,000,000, so it is dropped. Only accepted scans move
    ''' bPrethTikovi, so dropped scans do not extend the window. The reader is re-armed in both
    ''' cases.
    ''' </summary>
    Public Sub ProcitanKodArt(ByVal BarKodot As String)
        Dim iVovremeto As Int64 = DateTime.Now.Ticks
        If bPrethTikovi <= 0 OrElse iVovremeto - bPrethTikovi > bBlokSekundiCitac * bEdnaSekundaImaTikovi Then
            NapolniPolinja(BarKodot, "")
            bPrethTikovi = iVovremeto
        End If
        MojBarKod.AktBarKodCitac(IfcBarKodUnv.TipNaKod.Artikl)
    End Sub
    ''' <summary>
    ''' True when any row has a non-blank code and a nonzero quantity. A table that is Nothing, or
    ''' one holding only blank-code or zero-quantity rows, gives False.
    ''' </summary>
    Public Function ImaStavki() As Boolean
        If tblArtStav Is Nothing Then
        Else
            Dim tr As System.Data.DataRow
            Dim i As Integer = tblArtStav.Rows.Count
            Dim iSifArt As String
            Dim iTezina As Decimal
            For k As Integer = 0 To i - 1
                tr = tblArtStav.Rows(k)
                iSifArt = ObjVoStr(tr.Item("Sifra_Art"))
                If iSifArt.Trim <> "" Then
                    iTezina = ObjVoDec(tr.Item("Tezina"))
                    If iTezina <> 0 Then
                        Return True
                    End If
                End If
            Next
        End If
        Return False
    End Function
#End Region

#Region "Gotfocus"
    ''' <summary>
    ''' Reselects the current grid row and focuses the scan box.
    ''' </summary>
    Public Sub FokusPrv()
        ResiTekovnaStavka(True)
    End Sub

    ''' <summary>
    ''' Focusing either the scan box or the quantity box re-arms the reader for article codes.
    ''' </summary>
    Private Sub txt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKolic.GotFocus, txtFokus.GotFocus
        MojBarKod.AktBarKodCitac(IfcBarKodUnv.TipNaKod.Artikl)
    End Sub
    ''' <summary>
    ''' Cycles the scan beam off and then on: Symbol MC30/MC50/MC70 through MojBarKod, Unitech
    ''' through CFPrinting.CUtil. Other devices do nothing.
    ''' </summary>
    Private Sub CistoVkluciSkener()
        If KojUred = KoiUredi.SymbolMC50 OrElse KojUred = KoiUredi.SymbolMC70 OrElse KojUred = KoiUredi.SymbolMC30 Then
            MojBarKod.IskluciZrakSkener()
            MojBarKod.VkluciZrakSkener()
        ElseIf KojUred = KoiUredi.Unitech Then
            CFPrinting.CUtil.IskluciZrakSkener()
            CFPrinting.CUtil.VkluciZrakSkener()
        End If
    End Sub
    ''' <summary>
    ''' Up and Down cycle the scanner; Left and Right move focus through PrethodnaKontrola and
    ''' SlednaKontrola.
    ''' </summary>
    Private Sub cmdNazad_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmdNazad.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Up OrElse e.KeyCode = System.Windows.Forms.Keys.Down Then
            CistoVkluciSkener()
            e.Handled = True
        ElseIf e.KeyCode = Keys.Left Then
            PrethodnaKontrola(cmdNazad)
            e.Handled = True
        ElseIf e.KeyCode = Keys.Right Then
            SlednaKontrola(cmdNazad)
            e.Handled = True
        End If
    End Sub
    Private Sub cmdNapred_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmdNapred.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Up OrElse e.KeyCode = System.Windows.Forms.Keys.Down Then
            CistoVkluciSkener()
            e.Handled = True
        ElseIf e.KeyCode = Keys.Left Then
            PrethodnaKontrola(cmdNapred)
            e.Handled = True
        ElseIf e.KeyCode = Keys.Right Then
            SlednaKontrola(cmdNapred)
            e.Handled = True
        End If
    End Sub
#End Region

#Region "Key, KeyPress"
    ''' <summary>
    ''' Up and Down act only on Unitech. Right moves focus without marking the key handled. On
    ''' Enter, an entry starting with the prefix and longer than one character is a code ("#123" →
    ''' code "123"), any other entry is a barcode, and the prefix alone is discarded. The box is
    ''' then cleared and focus moves on.
    ''' </summary>
    Private Sub txtFokus_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFokus.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Up OrElse e.KeyCode = System.Windows.Forms.Keys.Down Then
            If KojUred = KoiUredi.Unitech Then
                CistoVkluciSkener()
                e.Handled = True
                txtFokus.Focus()
            End If
        ElseIf e.KeyCode = Keys.Left Then
            PrethodnaKontrola(txtFokus)
            e.Handled = True
        ElseIf e.KeyCode = Keys.Right Then
            SlednaKontrola(txtFokus)
        ElseIf EnterE(e.KeyCode) Then
            e.Handled = True
            Dim st As String = txtFokus.Text.Trim
            If st <> "" Then
                If st.StartsWith(PrefixSifra) Then
                    If st.Length > 1 Then
                        NapolniPolinja("", st.Substring(1))
                    End If
                Else
                    NapolniPolinja(st, "")
                End If
            End If

            txtFokus.Text = ""
            SlednaKontrola(txtFokus)
        End If
    End Sub
    ''' <summary>
    ''' Runs the same submission as KeyDown when EnterEKakoCharUslovno accepts the character. A "*"
    ''' is swallowed and opens the name search.
    ''' </summary>
    Private Sub txtFokus_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFokus.KeyPress
        If EnterEKakoCharUslovno(e.KeyChar) Then
            e.Handled = True
            Dim st As String = txtFokus.Text.Trim
            If st <> "" Then
                If st.StartsWith(PrefixSifra) Then
                    If st.Length > 1 Then
                        NapolniPolinja("", st.Substring(1))
                    End If
                Else
                    NapolniPolinja(st, "")
                End If
            End If
            txtFokus.Text = ""
            SlednaKontrola(txtFokus)

        End If
        If EnterEKakoChar(e.KeyChar) = True Then
        ElseIf e.KeyChar = "*"c Then
            e.Handled = True
            VidiPrebarIme()
        End If
    End Sub
    Private Sub CistoPovikajArtKolic(ByVal wPoc As String, ByVal wImaArt As Boolean, ByVal BarKod As String)
    End Sub
    ''' <summary>
    ''' Escape returns to the scan box; Enter opens the detail dialog for the selected row.
    ''' </summary>
    Private Sub bGridPrik_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles bGridPrik.KeyUp
        If EscapeE(e.KeyCode) Then
            FokusNeutr()
        ElseIf EnterE(e.KeyCode) Then
            SmestiVoTxt(bGridPrik.CurrentRowIndex)
            PrikEdnaStavka(bGridPrik.CurrentRowIndex)
        End If
    End Sub
#End Region

#Region "EventHandlers, Gotfocus, etc."
    ''' <summary>
    ''' Only a tap on a cell opens the detail dialog; header and background taps are ignored.
    ''' </summary>
    Private Sub GridPrik_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles bGridPrik.MouseUp
        Dim mHitTest As System.Windows.Forms.DataGrid.HitTestInfo = bGridPrik.HitTest(e.X, e.Y)
        If mHitTest.Type = DataGrid.HitTestType.Cell Then
            Dim wRed As Integer = mHitTest.Row
            SmestiVoTxt(wRed)
            PrikEdnaStavka(wRed)
        End If
    End Sub
    ''' <summary>
    ''' Focusing txtFokus also re-arms the reader through txt_GotFocus.
    ''' </summary>
    Private Sub FokusNeutr()
        txtFokus.Focus()
    End Sub
    ''' <summary>
    ''' Focus given to the panel is passed on to the scan box.
    ''' </summary>
    Private Sub pnlArtStav_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        FokusNeutr()
    End Sub
    ''' <summary>
    ''' Played after each added row. Zvuk_Neuspeh marks refusals and Zvuk_Pras marks warnings; both
    ''' ignore playback errors.
    ''' </summary>
    Private Sub Zvucite()
        Dim WavPlayer As Zvuci
        WavPlayer = New Zvuci("\wmob\LASER.wav")
        WavPlayer.Play()
    End Sub
    Private Sub Zvuk_Neuspeh()
        Try
            Dim WavPlayer As Zvuci = New Zvuci("\wMob\SOUND53.WAV")
            WavPlayer.Play()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Zvuk_Pras()
        Try
            Dim WavPlayer As Zvuci = New Zvuci("\wMob\SEND.WAV")
            WavPlayer.Play()
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "EventHandlings"

    ''' <summary>
    ''' Handlers of BaraIzlez receive Nazad or Napred; the panel takes no other action.
    ''' </summary>
    Private Sub cmdNazad_Kliknat() Handles cmdNazad.Kliknat
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Nazad)
    End Sub
    Private Sub cmdNapred_Kliknat() Handles cmdNapred.Kliknat
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Napred)
    End Sub
#End Region


    Public Sub SiteReadOnly(ByVal DaliReadOnly As Boolean)
    End Sub


    ''' <summary>
    ''' Clears the rows, commits with AcceptChanges, and clears every summary label including the
    ''' package count. Unlike OdnovoDok, it leaves bTekovnaStavka and focus as they are.
    ''' </summary>
    Public Sub OdPocetok()
        TabStavki.Clear()
        TabStavki.AcceptChanges()
        BrisiZbirovi()
        DodatnoBrisi()
    End Sub

    ''' <summary>
    ''' Looser than ImaStavki: any row with a code or a barcode counts, whatever its quantity.
    ''' </summary>
    Public Function ImaPakListaStav() As Boolean
        Dim tbl As System.Data.DataTable = TabStavki
        Dim br As Integer = tbl.Rows.Count
        Dim sifArt As String
        Dim bark As String
        Dim kol As Decimal
        Dim tr As System.Data.DataRow
        For i As Integer = 0 To br - 1
            tr = tbl.Rows(i)
            sifArt = tr.Item("Sifra_Art").ToString.Trim
            bark = tr.Item("Nom").ToString.Trim
            kol = TxtVoDec(tr.Item("Tezina").ToString)
            If sifArt <> "" OrElse bark <> "" Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' KojRed must be a valid row index, because Rows(KojRed) throws otherwise. The dialog is
    ''' filled from the row's own values. Deleting removes the row through BrisiStavka; otherwise
    ''' quantity, packages and alternate quantity are written back, and the row value and totals are
    ''' recomputed.
    ''' </summary>
    Private Sub PrikEdnaStavka(ByVal KojRed As Integer)
        Dim tr As System.Data.DataRow
        Dim wSifArt As String = ""
        tr = tblArtStav.Rows(KojRed)
        If tr.Item("Sifra_Art") Is Nothing = False Then wSifArt = tr.Item("Sifra_Art").ToString

        Dim ArtV As BazaKatartCE.ArtPolinja
        Dim wImeArt As String
        Dim wMagCena As Decimal
        Dim wRascisten As Boolean
        Dim wBarKod As String

        ' The code is sent as both barcode and code; wOptZal, which this lookup receives, is then
        ' handed to the dialog as OptZal.
        BazaKatArt.NajdiArtiklUnv(Nothing, BazaKonfigCE.TekOpcii.Sifra_OE_Pak, wSifArt, wSifArt, "", wImeArt, "", 0, 0, wMagCena, 0, 0, "", "", wRascisten, bVoForma.OnlineReuse, "", "", wBarKod, 0, wOptZal, False, "")

        With tr
            ArtV.Sifra_Art = wSifArt
            If tr.Item("KratkaImeArt") Is Nothing Then
                ArtV.ImeArt = ""
            Else
                ArtV.ImeArt = .Item("KratkaImeArt").ToString
            End If
            If tr.Item("Tezina") Is Nothing Then
                ArtV.Tezina = 0
            Else
                ' The dialog takes quantity as Single, so it is converted from the row's text
                ' form.
                ArtV.Tezina = CSng(TxtVoDec(.Item("Tezina").ToString))
            End If
            If tr.Item("Nom") Is Nothing Then
                ArtV.Nom = ""
            Else
                ArtV.Nom = .Item("Nom").ToString
            End If
            If tr.Item("EdMera") Is Nothing Then
                ArtV.EdMera = ""
            Else
                ArtV.EdMera = .Item("EdMera").ToString
            End If
            If PrikPaketiZaImaKomerc = "D" Then
                If tr.Item("Paketi") Is Nothing Then
                    ArtV.Paketi = ""
                Else
                    ArtV.Paketi = ObjVoStr(.Item("Paketi"))
                End If
                ArtV.ImaKomerc = ObjVoInt(.Item("ImaKomerc"))
            End If
            If Kgr_AltKolic = "D" Then
                If tr.Item("AltKolic") Is Nothing Then
                    ArtV.AltKolic = 0
                Else
                    ArtV.AltKolic = ObjVoDec(.Item("AltKolic"))
                End If
            End If
        End With
        Dim frmPoed As New frmVidiBrisiStav(ResNasi.Daj("i-vidi-br-st"), ArtV)
        frmPoed.OptZal = wOptZal
        frmPoed.ShowDialog()

        Dim bBrisiStavka As Boolean = frmPoed.TrebaDaSeBrise
        If bBrisiStavka = True Then
            ' Removes the row at bTekovnaStavka, which SmestiVoTxt set to KojRed before the dialog
            ' opened.
            Call BrisiStavka()
        Else
            If PrikPaketiZaImaKomerc = "D" Then
                tr.Item("Tezina") = frmPoed.Kolic
                tr.Item("Paketi") = frmPoed.Paketi
            Else
                tr.Item("Tezina") = frmPoed.Kolic
            End If
            If Kgr_AltKolic = "D" Then
                tr.Item("AltKolic") = frmPoed.AltKolic
            End If
            Call IznosRedica(tr)
            Call IznosDokument()
        End If
        ' ShowDialog does not dispose the form on close, so it is disposed after its results have
        ' been read.
        frmPoed.Dispose()

        FokusNeutr()

    End Sub

    ''' <summary>
    ''' Removes the current row when its index is in range, renumbers Rbr from 1 (rows 1, 2, 3 with
    ''' index 1 removed become 1, 2), commits, and recomputes totals.
    ''' </summary>
    Private Sub BrisiStavka()
        If tblArtStav.Rows Is Nothing Then
        Else
            Dim br As Integer = tblArtStav.Rows.Count
            If bTekovnaStavka >= 0 AndAlso bTekovnaStavka < br Then
                tblArtStav.Rows.RemoveAt(bTekovnaStavka)
            End If
            Dim tr As System.Data.DataRow
            Dim brs As Integer = 1
            For Each tr In tblArtStav.Rows
                tr.Item("Rbr") = brs
                brs += 1
            Next
            tblArtStav.AcceptChanges()
            IznosDokument()
        End If
    End Sub

#Region "Promeni Kolicina, kako PAKUVACKA KOLICINA"
    Private Sub txtKolic_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtKolic.KeyPress
    End Sub
    ''' <summary>
    ''' Applies the typed quantity to the last row, not the selected one. Zero or unparsable input
    ''' changes nothing, and the box is emptied either way.
    ''' </summary>
    Private Sub txtKolic_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKolic.Validated
        Dim wtrKolic As String = txtKolic.Text.Trim
        Dim wKolic As Decimal = TxtVoDec(wtrKolic)
        Dim wAlKol As Decimal
        Dim wAltKolic As Decimal
        txtKolic.Text = ""
        ' On TedikoHHP and BezBKCitac, input longer than 5 characters with no "." is taken as a
        ' barcode: "3870001" adds a row, while "12.5" stays a quantity.
        If KojUred = KoiUredi.TedikoHHP OrElse KojUred = KoiUredi.BezBKCitac Then
            If wtrKolic.Length > 5 Then
                If wtrKolic.IndexOf("."c) < 0 Then
                    NapolniPolinja(wtrKolic, "")
                    txtKolic.Focus()
                    Exit Sub
                End If
            End If
        End If
        If wKolic = 0 Then
            Exit Sub
        End If
        If ProvOptZal = "D" Then
            ' Example: wOptZal 5 and a typed 8 → refused, and the row keeps its quantity. wOptZal
            ' comes from the most recent lookup in this panel.
            If wOptZal = 0 OrElse wOptZal < wKolic Then
                System.Windows.Forms.Application.DoEvents()
                Msg.Kazi("k-nedoz_kolic", "", False)
                Exit Sub
            End If
        End If
        Dim br As Integer = tblArtStav.Rows.Count
        If br > 0 Then
            tblArtStav.Rows(br - 1).Item("tezina") = wKolic
            If Kgr_AltKolic = "D" Then
                ' The alternate quantity is the quantity divided by the per-unit count: 12 / 6 =
                ' 2. A failed fetch or a non-positive count stores 0.
                If BazaKatArt.ZemiKolkuDrg(ObjVoStr(tblArtStav.Rows(br - 1).Item("Sifra_Art")), wAlKol) Then
                    If wAlKol > 0 Then
                        wAltKolic = wKolic / wAlKol
                    End If
                End If
                tblArtStav.Rows(br - 1).Item("altkolic") = wAltKolic
            End If
            Call IznosRedica(tblArtStav.Rows(br - 1))
            Call IznosDokument()
        End If
        FokusNeutr()
    End Sub
#End Region

    ''' <summary>
    ''' Sets the last row's quantity to packages × package size (3 × 12 = 36) and stores the package
    ''' count. An article without a package size is left unchanged.
    ''' </summary>
    Private Sub txtPaket_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPaket.Validated
        Dim wtrPaket As String = txtPaket.Text.Trim
        Dim wPaket As Decimal = TxtVoDec(wtrPaket)
        Dim wImaKom As Decimal
        txtPaket.Text = ""
        If KojUred = KoiUredi.TedikoHHP OrElse KojUred = KoiUredi.BezBKCitac Then
            If wtrPaket.Length > 5 AndAlso wtrPaket.IndexOf("."c) < 0 Then
                NapolniPolinja(wtrPaket, "")
                txtKolic.Focus()
                Exit Sub
            End If
        End If
        If wPaket = 0 Then
            Exit Sub
        End If
        Dim br As Integer = tblArtStav.Rows.Count
        If br > 0 Then
            wImaKom = 0
            wImaKom = ObjVoDec(tblArtStav.Rows(br - 1).Item("imakomerc"))

            If wImaKom > 0 Then
                tblArtStav.Rows(br - 1).Item("tezina") = wPaket * wImaKom
                tblArtStav.Rows(br - 1).Item("paketi") = wPaket
                Call IznosRedica(tblArtStav.Rows(br - 1))
                Call IznosDokument()
            End If
        End If
        FokusNeutr()
    End Sub
#Region "Promeni Altkolic"
    ''' <summary>
    ''' The main quantity is the alternate quantity × the per-unit count (2 × 6 = 12), prefilled
    ''' into txtKolic. Focus stays on the form's path to txtKolic when alternate quantities are on.
    ''' A failed fetch or a count of 0 leaves wKolN at 0, which is then written to Tezina.
    ''' </summary>
    Private Sub txtAltKolic_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAltKolic.Validated
        Dim wtrKolA As String = txtAltKolic.Text.Trim
        Dim wKolA As Decimal = TxtVoDec(wtrKolA)
        Dim wKolN As Decimal
        Dim wDrgKol As Decimal
        txtAltKolic.Text = ""
        If wKolA = 0 Then
            Exit Sub
        End If
        Dim br As Integer = tblArtStav.Rows.Count
        If br > 0 Then

            If Kgr_AltKolic = "D" Then
                If BazaKatArt.ZemiKolkuDrg(ObjVoStr(tblArtStav.Rows(br - 1).Item("Sifra_Art")), wDrgKol) Then
                    If wDrgKol > 0 Then
                        txtKolic.Text = (wKolA * wDrgKol).ToString
                        wKolN = TxtVoDec(txtKolic.Text)
                    End If
                End If


            End If
            tblArtStav.Rows(br - 1).Item("altkolic") = wKolA
            tblArtStav.Rows(br - 1).Item("tezina") = wKolN
        End If
        If Kgr_AltKolic <> "D" Then
            FokusNeutr()
        End If
    End Sub
#End Region


    ''' <summary>
    ''' DokVredn = quantity × DokCena × (1 − Uces/100), times (1 + ProcOsn/100) when VratiDokCena is
    ''' "N", rounded to 2. wCena holds the quantity. Any error leaves the old value in place.
    ''' </summary>
    Private Sub IznosRedica(ByVal wRow As System.Data.DataRow)
        Try
            With wRow
                Dim wCena As Decimal = ObjVoDec(ObjVoStr(.Item("Tezina")))
                Dim wVredn As Decimal = ObjVoDec(ObjVoStr(.Item("DokCena"))) * (1 - (ObjVoDec(ObjVoStr(.Item("Uces"))) / 100))

                If VratiDokCena = "N" Then
                    wVredn = wVredn * (1 + (ObjVoDec(ObjVoStr(.Item("ProcOsn"))) / 100))
                End If
                .Item("DokVredn") = Math.Round(wCena * wVredn, 2)
            End With
        Catch ex As Exception
        End Try
    End Sub

#Region "Pecati etiketi"
    ''' <summary>
    ''' Label printing works only online. The lookup is made with the print flag so that wBrojTrgKniga is
    ''' filled. PorakaPec is shown while the port is busy.
    ''' </summary>
    Private Sub ProbajPecatiEtiketa(ByVal SifArt As String)
        Dim wBarKod As String
        Dim wBrojTrgKniga As String
        Dim wImeArt As String
        Dim wCena As Decimal
        Dim wRascisten As Boolean
        Dim wNajden As Boolean
        Dim ArtV As BazaKatartCE.ArtPolinja
        Dim bazArt As BazaKatartCE
        Try
            wBrojTrgKniga = ""
            If bVoForma.OnlineArt = True Then


                ' The lookup goes by code with the print flag set; the price it returns becomes
                ' the label price.
                wNajden = BazaKatArt.NajdiArtiklUnv(Nothing, BazaKonfigCE.TekOpcii.Sifra_OE_Pak, "", SifArt, "", wImeArt, "", 0, 0, wCena, 0, 0, "", "", wRascisten, bVoForma.OnlineReuse, "", "", wBarKod, 0, 1, True, wBrojTrgKniga)

                bazArt = New BazaKatartCE
                With ArtV
                    .Sifra_Art = SifArt
                    .ImeArt = wImeArt.Trim
                    .Cena = wCena
                    .Nom = wBarKod
                    .BrTrg = wBrojTrgKniga
                    If .ImeArt Is Nothing Then
                        MsgBox("Nema artikl")
                        Exit Sub
                    End If
                    ' PecEtikFlex catches its own errors, so Brisi runs after a failed print as
                    ' well.
                    PorakaPec.Javi()
                    System.Windows.Forms.Application.DoEvents()

                    PecEtikFlex(ArtV)

                    PorakaPec.Brisi()
                End With
            Else
                MsgBox("Mora da se raboti online")
            End If
        Catch ex As Exception
            ' Any exception during the lookup or setup is reported with the same message as a
            ' missing article.
            MsgBox("Nema artikl")
        End Try

    End Sub

    ''' <summary>
    ''' Uses the port named in KojComPortPec, or COM4 when that is empty, at 19200 baud, 8 data
    ''' bits, no parity and one stop bit, with a 2-second write timeout. ImeEtiketa "MZ320" selects
    ''' PecEtikMZ320; any other value selects PecEtikFlex. Both print from the template file.
    ''' </summary>
    Private Sub PecEtikFlex(ByVal wArtPolinja As BazaKatartCE.ArtPolinja)
        Try
            Dim ComPort As SerialPort
            Dim EtiketaTmp As Etiketi = New Etiketi("\wIzves\EtiketaBelnotra.xml")
            Dim ImeE As String
            Dim wKomPort As String
            wKomPort = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("KojComPortPec").Trim
            If wKomPort.Trim <> "" Then
                ComPort = New SerialPort(wKomPort, 19200, Parity.None, 8, StopBits.One)
            Else
                ComPort = New SerialPort("COM4", 19200, Parity.None, 8, StopBits.One)
            End If
            ImeE = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("ImeEtiketa").Trim
            ComPort.WriteTimeout = 2000
            ComPort.Open()
            If ImeE = "MZ320" Then
                EtiketaTmp.PecEtikMZ320(ComPort, wArtPolinja)
            Else
                EtiketaTmp.PecEtikFlex(ComPort, wArtPolinja)
            End If
            ComPort.Close()
        Catch ex As System.IO.IOException
            MsgBox(ex.Message, MsgBoxStyle.Critical, "IOEX: PecEtikBelnotraFix")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "EX: PecEtikBelnotraFix")
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Lists the saved files through Tmf and loads the chosen one into dsArtStav. Cancelling
    ''' changes nothing, load errors are ignored, and focus returns to the scan box in every case.
    ''' </summary>
    Public Sub RecoverProbaj()
        Dim ds As System.Data.DataSet = Nothing
        If Tmf.NajdiSpisokZapameteno(ds) Then
            Dim f As frmFileIzbor = New frmFileIzbor("k-izbor", ds)
            f.ShowDialog()
            Dim dr As System.Data.DataRowView = f.IzbranRow
            If dr Is Nothing Then

            Else
                Dim imeF As String = ObjVoStr(dr.Item("ImeFile"))
                Try
                    Tmf.VratiOdXML(dsArtStav, imeF)
                    Msg.Kazi("k-uspesno-recover", "", True)

                Catch ex As Exception

                End Try
            End If
        End If
        FokusNeutr()
    End Sub
#Region "Vidi prebaruvanje po ime"
    ''' <summary>
    ''' The chosen article is handled as a typed code; an empty OdbranArtikl means NapolniPolinja
    ''' adds no row.
    ''' </summary>
    Private Sub VidiPrebarIme()
        Dim frmIme As frmPoIme
        frmIme = New frmPoIme(ResNasi.Daj("i-prebar"))
        frmIme.ShowDialog()
        Dim wArtKlas As String = frmIme.OdbranArtikl
        NapolniPolinja("", wArtKlas)
    End Sub

#End Region


End Class
