''' <summary>
''' Collects article lines from barcode scans or typed codes into an in-memory table, shows them in
''' a grid, and keeps running totals in labels on a handheld scanning panel. Input arrives through
''' ProcitanKodArt, which throttles repeated scans, or through Enter in txtFokus. NapolniPolinja
''' resolves the code into article data and CistoNapolniPolinja appends the row, then IznosDokument
''' recomputes the totals. The current-row index bTekovnaStavka is shared state: SmestiVoTxt must
''' set it before PrikEdnaStavka, because a delete from that dialog removes the row at that index,
''' while a quantity typed into txtKolic goes to the last row. The two buttons only raise BaraIzlez,
''' and the hosting form decides what follows.
''' </summary>
Public Class pnlArtStav : Inherits OpstPanel
    ''' <summary>
    ''' Text in txtFokus that starts with this marker is looked up as an article code, not a
    ''' barcode. When a code lookup fails, the marker is also prepended to the code stored in the
    ''' Nom column.
    ''' </summary>
    Public Shared PrefixSifra As String = "#" ' Се става доколку пликсот непотсокнува на Art, така бара конекција со шифра а не на баркод на артикл

    Private WithEvents cmdNazad As OpstButtonLok
    Private WithEvents cmdNapred As OpstButtonLok
    Private WithEvents bGridPrik As DataGrid

    Private Enum KoiSkoknaOd
        Nekade = 0
        BrzArt = 1
        Kolic = 2
        Pakuv = 3
        Rabat = 4
    End Enum
    Private Enum NapredNazad
        Napred = 0
        Nazad = 1
    End Enum

    Private lblFokus As Label
    Private WithEvents txtFokus As OpstTextBox
    Private lblPaketi As OpstLbl
    Private lblKolic As Label
    Private WithEvents txtKolic As OpstTextBox
    Private bIzlezenStatus As frmGlavna.IzlezniStatusi
    Private dsArtStav As DataSet
    Private tblArtStav As DataTable

    ''' <summary>
    ''' Index of the row treated as current in tblArtStav, with -1 meaning none. CistoNapolniPolinja
    ''' sets it to the newest row, and SmestiVoTxt sets it to a row picked in the grid.
    ''' </summary>
    Private bTekovnaStavka As Integer
    Private bVoForma As frmGlavna
    Private bSirGrid As Integer
    Private bVisGridKratok As Integer
    Private bVisGridDolg As Integer
    ''' <summary>
    ''' Ticks of the last scan that ProcitanKodArt accepted. Zero means nothing has been accepted
    ''' yet, so the first scan always passes.
    ''' </summary>
    Private bPrethTikovi As Int64 = 0
    ''' <summary>
    ''' Date ticks are 100-nanosecond units, so 10,000,000 of them make one second.
    ''' </summary>
    Private bEdnaSekundaImaTikovi As Int64 = 10000000
    Private bBlokSekundiCitac As Integer = 1
    Private lblImeArt As OpstLbl
    Private lblCena As OpstLbl
    Private lblImaKomerc As OpstLbl
    Private WithEvents lblBrojPaketi As OpstLbl

    Public Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)

    ''' <summary>
    ''' InicArtStav must run before DrugoInic, because DrugoInic binds the grid to tblArtStav and
    ''' calls ResiTekovnaStavka.
    ''' </summary>
    Public Sub New(ByVal VoForma As frmGlavna)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        bVoForma = VoForma
        InicArtStav()
        DrugoInic()
    End Sub

#Region " Др. инициализации "
    ''' <summary>
    ''' Creates and positions every control at fixed pixel coordinates, styles the grid columns, and
    ''' finishes by putting focus in the scan box.
    ''' </summary>
    Private Sub DrugoInic()
        Dim FntLabeli As Font
        Dim tsData As DataGridTableStyle
        Dim wVisDataGrid As Integer
        Dim wTopZaDataGrid As Integer


        Me.PostaviBojaRGB(204, 232, 214)

        '-----ФОКУС КОНТРОЛА
        lblFokus = New Label
        With Me.lblFokus
            .Top = 164
            .Left = 5
            .Width = 130
            .Height = 18
            .Text = ResNasi.Daj("krt-sken")
        End With
        Me.Controls.Add(Me.lblFokus)

        ' ---ТЕКСТ БОКС ВО ФОКУС-контрола
        txtFokus = New OpstTextBox(Me)
        With Me.txtFokus
            .Top = 184
            .Left = 0
            .Width = 130
            .Height = 27
        End With
        Me.Controls.Add(Me.txtFokus)

        ' --КОНТРОЛА ЗА КОЛИЧИНА
        txtKolic = New OpstTextBox(Me)
        With Me.txtKolic
            .Top = 206
            .Left = 0
            .Width = 50
            .Height = 27
            .BackColor = System.Drawing.Color.FromArgb(CType(247, Byte), CType(214, Byte), CType(214, Byte))
        End With
        Me.Controls.Add(Me.txtKolic)

        ' --Лабела за количина
        lblKolic = New Label
        With lblKolic
            .Top = 227
            .Left = 0
            .Width = 50
            .Height = 24
            .Text = ResNasi.Daj("krt-kolic")
        End With
        Me.Controls.Add(Me.lblKolic)

        ' The grid is added to Controls before it is sized, and its width and height are set
        ' below.
        bGridPrik = New DataGrid
        Me.Controls.Add(Me.bGridPrik)

        Me.bGridPrik.Location = New System.Drawing.Point(0, 0)
        wVisDataGrid = 115
        wTopZaDataGrid = 227
        ' On a Pocket PC the grid becomes 238×145 (width 238, height 85+60). Otherwise it is
        ' 227×175.
        If modPrv.DaliPocketPC = "D" Then
            wVisDataGrid = wVisDataGrid - 30
            wTopZaDataGrid = 238
            Me.bGridPrik.Size = New System.Drawing.Size(wTopZaDataGrid, wVisDataGrid + 60)
            wVisDataGrid = wVisDataGrid + 4
        Else
            Me.bGridPrik.Size = New System.Drawing.Size(wTopZaDataGrid, wVisDataGrid + 60)
        End If

        bSirGrid = Me.bGridPrik.Width
        bVisGridKratok = Me.bGridPrik.Height
        ' The long height is 135 pixels taller than the grid's actual height. With the 175-pixel
        ' grid that gives 310.
        bVisGridDolg = Me.bGridPrik.Height + 135

        tsData = New DataGridTableStyle
        ' This name must match the table name created in InicArtStav, or the grid ignores the
        ' style. Only the columns listed here are shown, in this order, so Rascisten and
        ' SpecBarKod stay hidden.
        tsData.MappingName = "ArtStavki"
        UnvGrid.DodajStilKolona("Nom", "k-barkod", 81, tsData)
        UnvGrid.DodajStilKolona("Sifra_Art", "k-sifra", 45, tsData)
        UnvGrid.DodajStilKolona("KratkaImeArt", "k-ime", 50, tsData)
        UnvGrid.DodajStilKolona("Tezina", "k-kolic", 40, tsData)
        UnvGrid.DodajStilKolona("DokCena", "k-nab-cena", 60, tsData)
        UnvGrid.DodajStilKolona("MagCena", "k-prod-cena", 60, tsData)
        UnvGrid.DodajStilKolona("Uces", "k-rabat", 60, tsData)
        UnvGrid.DodajStilKolona("ImaKomerc", "k-pakuv", 60, tsData)
        UnvGrid.DodajStilKolona("ProcOsn", "k-proc-ddv", 60, tsData)
        UnvGrid.DodajStilKolona("Sifra_Tar", "k-tar", 60, tsData)
        UnvGrid.DodajStilKolona("EdMera", "k-edm", 50, tsData)
        UnvGrid.DodajStilKolona("DokVredn", "k-nab-vredn", 70, tsData)

        Me.bGridPrik.TableStyles.Add(tsData)
        Me.bGridPrik.DataSource = tblArtStav


        '-----ЛАБЕЛА ЗА ПРЕТСТАВУВАЊЕ НА ИМЕ НА АРТИКЛ
        lblImeArt = New OpstLbl(Me, 1, Me.bGridPrik.Bottom, 100, "")
        ' Full-width strip just under the grid. It shows the name of the article most recently
        ' added.
        With Me.lblImeArt
            FntLabeli = New Font(Me.lblImeArt.Font.Name, 9, FontStyle.Regular)
            .Top = Me.bGridPrik.Bottom + 1
            .BackColor = System.Drawing.Color.LightBlue
            .Width = Screen.PrimaryScreen.WorkingArea.Width - 2
            .Font = FntLabeli
            .Height = 15

        End With

        'Лабела за количина во пакетите - еден до друг
        Me.lblBrojPaketi = New OpstLbl(Me, 1, 1, 1, "")
        ' Pinned to the right end of the name strip and sent to the back. IznosDokument brings it
        ' to the front only when it counts package rows.
        With Me.lblBrojPaketi
            .Top = Me.lblImeArt.Top
            .BackColor = Color.White
            .Font = New Font(FntLabeli.Name, FntLabeli.Size, FontStyle.Bold)
            .Width = 40
            .Height = Me.lblImeArt.Height
            .Left = Me.lblImeArt.Right - .Width
            .TextAlign = ContentAlignment.TopRight
            .SendToBack()
        End With

        'Лабела за вкупна цена
        Me.lblCena = New OpstLbl(Me, 1, 1, 1, "")
        ' Right-aligned at the screen edge, one row below the name strip. IznosDokument fills it
        ' with the net unit price of the last counted row.
        With Me.lblCena
            .Width = 60
            .Height = 15
            .Location = New System.Drawing.Point(Screen.PrimaryScreen.WorkingArea.Width - .Width - 1, Me.lblImeArt.Bottom)
            .BackColor = Color.LightGreen
            .Font = FntLabeli
            .TextAlign = ContentAlignment.TopRight
        End With

        'Лабела за komerc
        Me.lblImaKomerc = New OpstLbl(Me, 1, 1, 1, "")
        ' Sits directly left of lblCena. IznosDokument fills it with the ImaKomerc value of the
        ' last counted row.
        With Me.lblImaKomerc
            .Width = 40
            .Location = New System.Drawing.Point(Me.lblCena.Left - .Width, Me.lblCena.Top)
            .Font = FntLabeli
            .Height = Me.lblCena.Height
            .BackColor = Color.Yellow
            .TextAlign = ContentAlignment.TopRight
        End With

        Me.lblImaKomerc.BringToFront()
        Me.lblCena.BringToFront()

        ' Large-font label beside the scan box, aligned to its bottom edge. IznosDokument writes
        ' the document's total value here.
        Me.lblPaketi = New OpstLbl(Me, 135, 1, 100, "")
        With Me.lblPaketi
            .Font = New Font(Me.lblPaketi.Font.Name, 14, FontStyle.Regular)
            .Size = New System.Drawing.Size(Me.lblPaketi.Width, Me.txtFokus.Height)
            .Location = New System.Drawing.Point(Me.txtFokus.Right + 5, Me.txtFokus.Bottom - .Height)
        End With
        Me.Controls.Add(Me.lblPaketi)

        'КОМАНДНО КОПЧЕ НАЗАД
        Me.cmdNazad = New OpstButtonLok(Me, 50, 205, 90, 35, "k-vlevo")

        'КОМАНДНО КОПЧЕ Napred
        Me.cmdNapred = New OpstButtonLok(Me, 140, 205, 90, 35, "k-vdesno")
        ' Both buttons get the same colour. Their Kliknat handlers only raise BaraIzlez.
        Me.cmdNazad.BackColor = System.Drawing.Color.FromArgb(CType(77, Byte), CType(179, Byte), CType(138, Byte))
        Me.cmdNapred.BackColor = System.Drawing.Color.FromArgb(CType(77, Byte), CType(179, Byte), CType(138, Byte))

        ' With the index at -1, ResiTekovnaStavka skips selecting a grid row and only focuses the
        ' scan box.
        Me.bTekovnaStavka = -1
        ResiTekovnaStavka(True)

    End Sub

#End Region


    ''' <summary>
    ''' Defines the schema of the single table "ArtStavki". The rest of the class reads and writes
    ''' these columns by name as strings, so renaming one here breaks those lookups silently at run
    ''' time.
    ''' </summary>
    Private Sub InicArtStav()
        Dim wKolona As Data.DataColumn
        Me.dsArtStav = New DataSet
        Me.tblArtStav = Me.dsArtStav.Tables.Add("ArtStavki")

        ' Holds the scanned code as given, or the marker plus the code when a code lookup failed.
        wKolona = New DataColumn("Nom", Type.GetType("System.String"))
        Me.tblArtStav.Columns.Add(wKolona)

        wKolona = New DataColumn("Sifra_Art", Type.GetType("System.String"))
        Me.tblArtStav.Columns.Add(wKolona)

        ' Quantity of the line. It is 1 by default, or decoded from a quantity-bearing barcode.
        wKolona = New DataColumn("Tezina", Type.GetType("System.Decimal"))
        Me.tblArtStav.Columns.Add(wKolona)

        wKolona = New DataColumn("KratkaImeArt", Type.GetType("System.String"))
        Me.tblArtStav.Columns.Add(wKolona)

        wKolona = New DataColumn("Uces", Type.GetType("System.Decimal"))
        Me.tblArtStav.Columns.Add(wKolona)

        wKolona = New DataColumn("DokCena", Type.GetType("System.Decimal"))
        Me.tblArtStav.Columns.Add(wKolona)

        wKolona = New DataColumn("MagCena", Type.GetType("System.Decimal"))
        Me.tblArtStav.Columns.Add(wKolona)

        wKolona = New DataColumn("ImaKomerc", Type.GetType("System.Decimal"))
        Me.tblArtStav.Columns.Add(wKolona)

        wKolona = New DataColumn("ProcOsn", Type.GetType("System.Decimal"))
        Me.tblArtStav.Columns.Add(wKolona)

        wKolona = New DataColumn("Sifra_Tar", Type.GetType("System.String"))
        Me.tblArtStav.Columns.Add(wKolona)

        ' Found flag: "D" when the lookup succeeded, "N" otherwise. It is forced to "N" when the
        ' article code is empty.
        wKolona = New DataColumn("Rascisten", Type.GetType("System.String"))
        Me.tblArtStav.Columns.Add(wKolona)

        wKolona = New DataColumn("EdMera", Type.GetType("System.String"))
        Me.tblArtStav.Columns.Add(wKolona)

        wKolona = New DataColumn("DokVredn", Type.GetType("System.Decimal"))
        Me.tblArtStav.Columns.Add(wKolona)

        ' Дополнителни катакретистики 
        wKolona = New DataColumn("SpecBarKod", Type.GetType("System.String"))
        ' "P" marks a package barcode. "I" marks a barcode that carries its own quantity.
        ' Otherwise the value is left null.
        Me.tblArtStav.Columns.Add(wKolona)
    End Sub


    ''' <summary>
    ''' Clears every row, resets the current index, and refocuses the scan box. It does not clear
    ''' the total labels, unlike OdPocetok.
    ''' </summary>
    Public Sub OdnovoDok(ByVal DaliPolniOdPrioritetnaLista As Boolean)
        Me.tblArtStav.Rows.Clear()
        bTekovnaStavka = -1
        ResiTekovnaStavka(True)
    End Sub

    ''' <summary>
    ''' Cycles the scan box and the quantity box into each other, and moves cmdNazad to cmdNapred
    ''' and then back to the scan box. Any other control returns Nothing without moving focus.
    ''' </summary>
    Public Overrides Function SlednaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Dim NovaKont As Control
        NovaKont = Nothing
        If Kontrola Is Me.txtFokus Then
            NovaKont = Me.txtKolic
        ElseIf Kontrola Is Me.txtKolic Then
            NovaKont = Me.txtFokus
        ElseIf Kontrola Is Me.cmdNazad Then
            NovaKont = Me.cmdNapred
        ElseIf Kontrola Is Me.cmdNapred Then
            NovaKont = Me.txtFokus
        Else
            NovaKont = Nothing : Return Nothing
        End If
        NovaKont.Focus()
        Return NovaKont
    End Function

    ''' <summary>
    ''' Mirror of SlednaKontrola for the buttons: cmdNapred goes to cmdNazad, and cmdNazad goes to
    ''' the scan box. The two text boxes swap the same way in both directions.
    ''' </summary>
    Public Overrides Function PrethodnaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Dim NovaKont As Control
        NovaKont = Nothing
        If Kontrola Is Me.txtFokus Then
            NovaKont = Me.txtKolic
        ElseIf Kontrola Is Me.txtKolic Then
            NovaKont = Me.txtFokus
        ElseIf Kontrola Is Me.cmdNapred Then
            NovaKont = Me.cmdNazad
        ElseIf Kontrola Is Me.cmdNazad Then
            NovaKont = Me.txtFokus
        Else
            NovaKont = Nothing : Return Nothing
        End If
        NovaKont.Focus()
        Return NovaKont
    End Function

    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return Me.bIzlezenStatus
        End Get
    End Property

    ''' <summary>
    ''' Setting this only changes the stored index. The grid selection moves only when
    ''' ResiTekovnaStavka runs.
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
    ''' Exposes the live table, so rows a caller changes or removes change the grid and the totals
    ''' directly.
    ''' </summary>
    Public ReadOnly Property TabStavki() As DataTable
        Get
            Return tblArtStav
        End Get
    End Property

    Private Sub ResiTekovnaStavka(ByVal VratiSeVoFokus As Boolean)
        ' An out-of-range index makes the grid throw. The exception is swallowed, so the selection
        ' stays where it was.
        If bTekovnaStavka >= 0 Then
            Try
                Me.bGridPrik.CurrentRowIndex = bTekovnaStavka
            Catch
            End Try
        End If

        ' Callers pass False right after adding a row, so the operator lands in the quantity box
        ' for that new line.
        If VratiSeVoFokus Then
            FokusNeutr()
        Else
            Me.txtKolic.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Walks every row to recompute the totals and refresh the total labels, then returns the
    ''' summed quantity. Rows with a blank article code are skipped entirely.
    ''' </summary>
    Private Function IznosDokument() As Decimal
        Dim KS1 As Integer
        Dim KSBrojPak As Integer = 0
        Dim ws As String
        ' With no rows collection there is nothing to total, and the labels are left untouched.
        If Me.tblArtStav.Rows Is Nothing Then Return 0
        Dim i As Integer = Me.tblArtStav.Rows.Count
        Dim staKol As Decimal, staIznTezina As Decimal, staCena As Decimal, staEdKol As Decimal, PaketUV As Decimal
        Dim staVkupVred As Decimal
        Dim KolButb As DataRow

        staVkupVred = 0 'total
        staIznTezina = 0 'total
        staCena = 0
        staEdKol = 0
        PaketUV = 0

        For KS1 = 0 To i - 1
            KolButb = Me.tblArtStav.Rows(KS1)
            If Konv.ObjVoStr(KolButb("Sifra_Art")).Trim() <> "" Then
                staKol = Konv.ObjVoDec(Konv.ObjVoStr(KolButb("Tezina")))
                ' Net unit price = DokCena × (1 − Uces/100) × (1 + ProcOsn/100). For example, 100
                ' with Uces 10 and ProcOsn 18 gives 100 × 0.9 × 1.18 = 106.2. A quantity of 2 then
                ' adds 212.4 to the value.
                staCena = Konv.ObjVoDec(Konv.ObjVoStr(KolButb("DokCena"))) * (1 - (Konv.ObjVoDec(Konv.ObjVoStr(KolButb("Uces"))) / 100)) _
                    * (1 + (Konv.ObjVoDec(Konv.ObjVoStr(KolButb("ProcOsn"))) / 100))
                If staKol <> 0 Then
                    staIznTezina = staIznTezina + staKol
                    staVkupVred = staVkupVred + (staKol * staCena)
                End If
                'пакети
                staEdKol = Konv.ObjVoDec(KolButb("ImaKomerc"))
                ' These two labels are overwritten on each counted row, so after the loop they
                ' show the last counted row.
                Me.lblCena.Text = staCena.ToString("0.###")
                Me.lblImaKomerc.Text = staEdKol.ToString("0.##")
                ws = Konv.ObjVoStr(KolButb("SpecBarKod"))
                ' A row counts as a package when SpecBarKod is set and ImaKomerc is zero, or when
                ' SpecBarKod is "P" whatever its ImaKomerc value.
                If ws.Length > 0 AndAlso staEdKol = 0 Then
                    KSBrojPak = KSBrojPak + 1
                ElseIf ws = "P" Then
                    KSBrojPak = KSBrojPak + 1
                End If
            End If
        Next
        ' Math.Round with two decimals uses banker's rounding, so 0.125 shows as 0.12.
        Me.lblPaketi.Text = Math.Round(staVkupVred, 2).ToString()

        ' The package counter is shown and raised above the name strip only when at least one
        ' package row exists. Otherwise it is blanked and pushed behind.
        If KSBrojPak > 0 Then
            Me.lblBrojPaketi.Text = ResNasi.Daj("kpak-skrateno") & " " & KSBrojPak.ToString
            Me.lblBrojPaketi.BringToFront()
        Else
            Me.lblBrojPaketi.Text = ""
            Me.lblBrojPaketi.SendToBack()
        End If
        ' Returns the quantity sum, not the value. The value goes only to lblPaketi.
        Return staIznTezina
    End Function

    ''' <summary>
    ''' Records the chosen grid row as current and sends focus back to the scan box. PrikEdnaStavka
    ''' depends on this index being set first.
    ''' </summary>
    Private Sub SmestiVoTxt(ByVal wRed As Integer)
        bTekovnaStavka = wRed
        ResiTekovnaStavka(True)
    End Sub

    ''' <summary>
    ''' Non-numeric text shows an error, plays the failure sound, refocuses the scan box, and
    ''' returns False. A zero or negative amount only warns and still returns True, so for example
    ''' "00000" is accepted as quantity 0.
    ''' </summary>
    Private Function ProveriKolicina(ByVal wKolic As String) As Boolean
        If Not IsNumeric(wKolic) Then
            MessageBox.Show("NEPRAVILEN ZAPIS ZA KOLICINA")
            Me.txtFokus.Focus()
            Zvuk_Neuspeh()
            Return False
        End If

        ' Konv.ObjVoDec is reached only after IsNumeric has passed.
        If Konv.ObjVoDec(wKolic) <= 0 Then
            MessageBox.Show("PAZI! Kolicinata ne e pozitivna!")
            Zvuk_Pras()
        End If
        Return True
    End Function

    'Prefix character "P" for scanned bar codes like "P0123456789112"
    ' This kind of bar code means the code is for the package, NOT for the article 0123456789112

    Private Sub NapolniPolinja(ByVal OdBarKod As String, ByVal OdSifra As String)
        ' Resolves a barcode (OdBarKod) or, when that is empty, an article code (OdSifra), and
        ' hands the result to CistoNapolniPolinja. Online lookups try the code as-is, then as a
        ' package code with "P", then as a quantity-bearing barcode. Offline, a row is added with
        ' just the code and quantity 1.
        Dim wSifForma As String = ""
        Dim wSigSif As String = ""
        Dim wImeArt As String = ""
        Dim wCena As Decimal = 0
        Dim wSifTar As String = ""
        Dim wSrediSif As String = ""
        Dim wKolic As Decimal = 0
        Dim wOdBarKod As String = ""
        Dim wKonverzija As Decimal
        Dim wEdMera As String
        Dim wRascisten As String
        Dim wKomint As String
        Dim vDozvArtMag As Boolean
        Dim wProdCena As Decimal
        Dim wKomerc As Decimal
        Dim wProcOsn As Decimal
        Dim wSpecBarKod As String = ""
        Dim wNajden As Boolean

        wSifForma = ""
        wSigSif = ""
        wCena = 0
        wKolic = 0
        wOdBarKod = ""

        wKonverzija = 0
        wEdMera = ""
        wRascisten = ""
        wKomint = ""
        wProdCena = 0
        wKomerc = 0
        wProcOsn = 0
        wSpecBarKod = ""

        OdBarKod = OdBarKod.Trim
        wSifForma = wSifForma.Trim

        ' Supplier code taken from the host form. It is passed into every article lookup below.
        Dim wSiforg = bVoForma.Sifra_Dob
        vDozvArtMag = False
        If OdBarKod <> "" Then
            ' Codes longer than 25 characters are dropped with no row, no sound and no message.
            If OdBarKod.Length > 25 Then Exit Sub
            ' Every scanned line starts with quantity 1, unless a quantity-bearing barcode
            ' overrides it below.
            wKolic = 1
            If bVoForma.OnlineArt Then
                wSifForma = ""
                ' The lookup is given many variables to fill. Their values after a failed lookup
                ' are not relied on beyond wNajden.
                wNajden = BazaKatArt.NajdiArtiklUnv(Nothing, BazaKonfigCE.TekOpcii.Sifra_OE_Pak, OdBarKod, wSifForma, wSiforg, wImeArt, wSigSif, wKonverzija, wCena, wProdCena, wKomerc, wProcOsn, wSifTar, wEdMera, vDozvArtMag, bVoForma.OnlineReuse, wRascisten, wKomint)
                If Not wNajden Then
                    'Pakuvanje - пакет со префикс "P"
                    wNajden = BazaKatArt.NajdiArtiklUnv(Nothing, BazaKonfigCE.TekOpcii.Sifra_OE_Pak, "P" & OdBarKod, wSifForma, wSiforg, wImeArt, wSigSif, wKonverzija, wCena, wProdCena, wKomerc, wProcOsn, wSifTar, wEdMera, vDozvArtMag, bVoForma.OnlineReuse, wRascisten, wKomint)
                    ' The row keeps the scanned code without the "P", but is flagged as a package
                    ' through wSpecBarKod.
                    If wNajden Then
                        wSpecBarKod = "P"
                    End If
                End If
                If Not wNajden Then
                    Dim KolVoKod As Integer
                    ' Only 12- or 13-character codes that start with "2" are treated as
                    ' quantity-bearing barcodes.
                    If OdBarKod.Length = 12 OrElse OdBarKod.Length = 13 Then
                        KolVoKod = 1
                    Else
                        KolVoKod = 0
                    End If
                    If KolVoKod = 1 And OdBarKod.StartsWith("2") Then 'Барање на количина
                        ' The article code is read from the characters right after the leading
                        ' "2". The number of characters is set by modPrv.KlkChrSifArtPrivBar, and
                        ' SrediSifra then formats the result to length 6.
                        wSifForma = Mid(OdBarKod, 2, modPrv.KlkChrSifArtPrivBar)
                        wSifForma = TekProm.SrediSifra(wSifForma, 6)
                        wNajden = BazaKatArt.NajdiArtiklUnv(Nothing, BazaKonfigCE.TekOpcii.Sifra_OE_Pak, OdBarKod, wSifForma, wSiforg, wImeArt, wSigSif, wKonverzija, wCena, wProdCena, wKomerc, wProcOsn, wSifTar, wEdMera, vDozvArtMag, bVoForma.OnlineReuse, wRascisten, wKomint)
                        If wNajden Then
                            wImeArt = Mid(wImeArt, 1, 27)
                            ' Characters 8–12 hold the quantity in thousandths. For
                            ' "2123456012507", Mid gives "01250", and dividing by 1000 gives
                            ' quantity 1.25.
                            wOdBarKod = Mid(OdBarKod, 8, 5)
                            ' A failed quantity check turns wNajden to False. The row is still
                            ' added, but flagged "N" and without the "I" marker.
                            wNajden = ProveriKolicina(wOdBarKod)
                            wKolic = Konv.ObjVoDec(wOdBarKod) / 1000
                            If wNajden Then
                                wSpecBarKod = "I"
                            End If
                        End If
                    End If
                End If

                ' Found flag passed on as the row's Rascisten value.
                Dim koisd As String = "D"
                If Not wNajden Then
                    koisd = "N"
                    'Не постои артиклот
                End If
                ' When ProvDozvArt is not "D", every article is accepted without the checks below.
                If ProvDozvArt <> "D" Then ' Дозволено е се
                    CistoNapolniPolinja(wSifForma, wImeArt, wKolic, OdBarKod, wKomerc, wKonverzija, wCena, wProdCena, wProcOsn, wSifTar, koisd, wEdMera, wSpecBarKod)
                Else
                    ' Under the restriction, an article whose lookup returned Rascisten "N" is
                    ' refused with a message, and no row is added.
                    If wRascisten = "N" AndAlso ProvDozvArt = "D" Then
                        Zvuk_Neuspeh()
                        MsgBox(ResNasi.Daj("nedozv-art"), MsgBoxStyle.Exclamation, ResNasi.Daj("zabrana"))
                    Else
                        ' A supplier mismatch only informs the operator, and only when both
                        ' supplier codes are non-blank. The row is added anyway.
                        If wKomint <> TekKomint Then
                            If wKomint.Trim() <> "" AndAlso TekKomint.Trim() <> "" Then
                                Zvuk_Pras()
                                MsgBox(ResNasi.Daj("ne-e-toj-dobav"), MsgBoxStyle.Information, ResNasi.Daj("informacija"))
                            End If
                        End If
                        CistoNapolniPolinja(wSifForma, wImeArt, wKolic, OdBarKod, wKomerc, wKonverzija, wCena, wProdCena, wProcOsn, wSifTar, koisd, wEdMera, wSpecBarKod)
                    End If
                End If
            Else
                ' Offline mode: the row carries only the scanned code and quantity 1, with zero
                ' prices and an empty article code.
                CistoNapolniPolinja("", "", wKolic, OdBarKod, 0, 0, 0, 0, 0, "", "", "", "")
            End If
        Else
            If OdSifra <> "" Then
                wKolic = 1
                ' Typed-code path. The code is searched without a barcode, and no "P" or
                ' quantity-barcode attempts are made.
                If bVoForma.OnlineArt Then
                    wNajden = BazaKatArt.NajdiArtiklUnv(Nothing, BazaKonfigCE.TekOpcii.Sifra_OE_Pak, "", OdSifra, wSiforg, wImeArt, wSigSif, wKonverzija, wCena, wProdCena, wKomerc, wProcOsn, wSifTar, wEdMera, vDozvArtMag, bVoForma.OnlineReuse, wRascisten, wKomint)
                    Dim koisd As String = "D"
                    If Not wNajden Then
                        'Ako Artiklot ne postoi 
                        koisd = "N"

                        ' For an unknown code, the row shows the marker plus the typed code in
                        ' Nom, and the form's default article code in Sifra_Art.
                        OdBarKod = PrefixSifra & OdSifra
                        OdSifra = frmGlavna.DefArt ' Дефиниран СТАНДАРДЕН ШИФРА за ПРИКАЖУВАЊЕ
                    End If

                    ' The same permission and supplier checks as the barcode path, except that
                    ' SpecBarKod is always empty here.
                    If ProvDozvArt <> "D" Then ' Дозволено е се
                        CistoNapolniPolinja(OdSifra, wImeArt, wKolic, OdBarKod, wKomerc, wKonverzija, wCena, wProdCena, wProcOsn, wSifTar, koisd, wEdMera, "")
                    Else
                        If wRascisten = "N" AndAlso ProvDozvArt = "D" Then
                            Zvuk_Neuspeh()
                            MsgBox(ResNasi.Daj("nedozv-art"), MsgBoxStyle.Exclamation, ResNasi.Daj("zabrana"))
                        Else
                            If wKomint <> TekKomint Then
                                If wKomint.Trim() <> "" AndAlso TekKomint.Trim() <> "" Then
                                    Zvuk_Pras()
                                    MsgBox(ResNasi.Daj("ne-e-toj-dobav"), MsgBoxStyle.Information, ResNasi.Daj("informacija"))

                                End If
                            End If
                            CistoNapolniPolinja(OdSifra, wImeArt, wKolic, OdBarKod, wKomerc, wKonverzija, wCena, wProdCena, wProcOsn, wSifTar, koisd, wEdMera, "")
                        End If
                    End If

                Else
                    ' Offline, typed codes are stored the same way as unknown codes: marker plus
                    ' code, under the default article.
                    OdBarKod = PrefixSifra & OdSifra
                    OdSifra = frmGlavna.DefArt ' Дефиниран СТАНДАРДЕН ШИФРА за ПРИКАЖУВАЊЕ
                    CistoNapolniPolinja(OdSifra, "", wKolic, OdBarKod, 0, 0, 0, 0, 0, "", "", "", "")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds one table row from already-resolved values, appends it as the new current row, plays
    ''' the scan sound, recomputes totals, and moves focus to the quantity box.
    ''' </summary>
    Private Sub CistoNapolniPolinja(ByVal SifArt As String, ByVal ImeArt As String, ByVal Tezina As Decimal, ByVal OdBarKod As String, ByVal ImaKomerc As Decimal, ByVal Uces As Decimal, ByVal DokCena As Decimal, ByVal MagCena As Decimal, ByVal ProcOsn As Decimal, ByVal Sifra_Tar As String, ByVal Rascisten As String, ByVal EdMera As String, Optional ByVal SpecBarKod As String = "")
        Dim Kolic As DataRow
        ' Clears the total labels first. IznosDokument and the name assignment below then refill
        ' them.
        BrisiZbirovi()

        ' Prva stavka
        Kolic = Me.tblArtStav.NewRow
        With Kolic

            .Item("Nom") = OdBarKod
            .Item("Sifra_Art") = SifArt
            .Item("KratkaImeArt") = ImeArt.ToLower().Trim
            .Item("Tezina") = Tezina
            .Item("ImaKomerc") = ImaKomerc
            .Item("Uces") = Uces
            ' The price is formatted with two to four decimals, and the Decimal column converts it
            ' back. Any precision beyond four digits is lost, so 1.23456 is stored as 1.2346.
            .Item("DokCena") = DokCena.ToString(".00##")
            .Item("MagCena") = MagCena.ToString(".00##")
            .Item("ProcOsn") = ProcOsn
            .Item("Sifra_Tar") = Sifra_Tar
            .Item("EdMera") = EdMera
            ' An empty article code always means "not found", whatever flag the caller passed.
            If SifArt = "" Then
                .Item("Rascisten") = "N"
            Else
                .Item("Rascisten") = Rascisten
            End If
            ' Line value = quantity × net unit price, rounded to 2 decimals. For example, 1.25 ×
            ' 80 × 1 × 1.05 = 105.00.
            .Item("DokVredn") = Math.Round(Tezina * DokCena * (1 - (Uces / 100)) * (1 + (ProcOsn / 100)), 2)
            ' "I" is kept only when ImaKomerc is zero. "P" is kept unconditionally. Any other
            ' value leaves the column null.
            If SpecBarKod = "I" AndAlso Konv.ObjVoDec(.Item("ImaKomerc")) = 0 Then
                .Item("SpecBarKod") = "I"
            Else
                If SpecBarKod = "P" Then .Item("SpecBarkod") = "P"
            End If

        End With


        'Go smestuvame toj red vo Tabelata
        Me.tblArtStav.Rows.Add(Kolic)
        ' The final index is the position of the row just appended, so it becomes the current row.
        bTekovnaStavka = bTekovnaStavka + 1
        bTekovnaStavka = Me.tblArtStav.Rows.Count - 1
        Zvucite()
        ' False sends focus to txtKolic, so a quantity typed next replaces the quantity on this
        ' newly added last row.
        ResiTekovnaStavka(False)


        ' Recomputed only after the row is added, so the new line is included in the totals.
        IznosDokument()
        ' Uses the name as received, not the lowercased form stored in the row.
        Me.lblImeArt.Text = ImeArt

        Me.lblCena.BringToFront()
        Me.lblImaKomerc.BringToFront()
    End Sub

    ''' <summary>
    ''' Blanks the total and current-article labels. The package counter is cleared separately by
    ''' DodatnoBrisi.
    ''' </summary>
    Private Sub BrisiZbirovi()
        Me.lblPaketi.Text = ""
        Me.lblImaKomerc.Text = "" 'Pakuvanje
        Me.lblCena.Text = "" ' Cena
        Me.lblImeArt.Text = "" 'tek Artikl
    End Sub

    ''' <summary>
    ''' Hides the package counter by blanking it and pushing it behind the name strip.
    ''' </summary>
    Private Sub DodatnoBrisi()
        Me.lblBrojPaketi.Text = ""
        Me.lblBrojPaketi.SendToBack()
    End Sub

    ' Za Aktivnostite koi treba da se napravat koga kje e procitan barkodot

    Public Sub ProcitanKodArt(ByVal BarKodot As String)
        Dim sega As Int64
        sega = Date.Now.Ticks
        ' A scan is accepted if it is the first one, or if more than bBlokSekundiCitac seconds
        ' have passed since the last accepted scan. Rejected scans do not move the timestamp. With
        ' scans at 0, 0.6 and 1.2 seconds, the first and third are processed.
        If bPrethTikovi <= 0 OrElse (sega - bPrethTikovi) > (bBlokSekundiCitac * bEdnaSekundaImaTikovi) Then
            NapolniPolinja(BarKodot, "")
            bPrethTikovi = sega
        End If
        ' The reader is re-armed for article codes after every scan, accepted or not.
        MojBarKod.AktBarKodCitac(IfcBarKodUnv.TipNaKod.Artikl)
    End Sub


    ''' <summary>
    ''' True as soon as a row has a non-blank article code and a non-zero quantity. Negative
    ''' quantities count.
    ''' </summary>
    Public Function ImaStavki() As Boolean
        If Me.tblArtStav Is Nothing Then Return False

        Dim i As Integer = Me.tblArtStav.Rows.Count
        Dim wSif As String
        Dim wKolic As Decimal
        Dim z As Integer
        For z = 0 To i - 1
            Dim KolButb As DataRow = Me.tblArtStav.Rows(z)
            wSif = Konv.ObjVoStr(KolButb("Sifra_Art"))
            If wSif.Trim() <> "" Then
                wKolic = Konv.ObjVoDec(KolButb("Tezina"))
                If wKolic <> 0 Then Return True
            End If
        Next
        Return False
    End Function

    '-------------------------------------

    Public Sub FokusPrv()
        ' Only refocuses the scan box. The current index is left as it is, so the grid row is
        ' reselected if one is set.
        ResiTekovnaStavka(True)
    End Sub

    ''' <summary>
    ''' Re-arms the reader for article codes whenever either text box gains focus.
    ''' </summary>
    Private Sub txt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFokus.GotFocus, txtKolic.GotFocus
        MojBarKod.AktBarKodCitac(IfcBarKodUnv.TipNaKod.Artikl)
    End Sub

    Private Sub CistoVkluciSkener()
        ' Turns the beam off and on again. MC50 and MC70 devices use the reader object, and every
        ' other device uses CFPrinting.CUtil.
        If modPrv.KojUred = modPrv.KoiUredi.SymbolMC50 OrElse modPrv.KojUred = modPrv.KoiUredi.SymbolMC70 Then
            modPrv.MojBarKod.IskluciZrakSkener()
            modPrv.MojBarKod.VkluciZrakSkener()
        Else
            CFPrinting.CUtil.IskluciZrakSkener()
            CFPrinting.CUtil.VkluciZrakSkener()
        End If
    End Sub
    ''' <summary>
    ''' Up and Down restart the scanner beam. Left and Right move focus through PrethodnaKontrola
    ''' and SlednaKontrola.
    ''' </summary>
    Private Sub cmdNazad_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmdNazad.KeyDown
        If e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down Then
            CistoVkluciSkener()
            e.Handled = True
        ElseIf e.KeyCode = Keys.Left Then
            Me.PrethodnaKontrola(Me.cmdNazad)
            e.Handled = True
        ElseIf e.KeyCode = Keys.Right Then
            Me.SlednaKontrola(Me.cmdNazad)
            e.Handled = True
        End If
    End Sub
    Private Sub cmdNapred_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmdNapred.KeyDown
        If e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down Then
            CistoVkluciSkener()
            e.Handled = True
        ElseIf e.KeyCode = Keys.Left Then
            Me.PrethodnaKontrola(Me.cmdNapred)
            e.Handled = True
        ElseIf e.KeyCode = Keys.Right Then
            Me.SlednaKontrola(Me.cmdNapred)
            e.Handled = True
        End If
    End Sub


    Private Sub txtFokus_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFokus.KeyDown
        If e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down Then
            ' In the scan box, Up and Down restart the beam only on Unitech devices. Elsewhere the
            ' keys are not handled here.
            If modPrv.KojUred = modPrv.KoiUredi.Unitech Then
                CistoVkluciSkener()
                e.Handled = True
                Me.txtFokus.Focus()
            End If
        ElseIf e.KeyCode = Keys.Left Then
            Me.PrethodnaKontrola(Me.txtFokus)
            e.Handled = True
        ElseIf e.KeyCode = Keys.Right Then
            Me.SlednaKontrola(Me.txtFokus)
        ElseIf Kopce.EnterE(e.KeyCode) Then
            ' Typed input goes straight to NapolniPolinja, so the repeat-scan throttle in
            ' ProcitanKodArt does not apply to it.
            e.Handled = True
            Dim wTxtKodVoTxt As String = Me.txtFokus.Text.Trim
            If wTxtKodVoTxt <> "" Then
                ' "#123" is looked up as article code "123". A lone "#" is ignored.
                If wTxtKodVoTxt.StartsWith(PrefixSifra) Then
                    If wTxtKodVoTxt.Length > 1 Then
                        NapolniPolinja("", wTxtKodVoTxt.Substring(1))
                    End If
                Else
                    NapolniPolinja(wTxtKodVoTxt, "")
                End If
            End If
            ' The box is cleared even when nothing was looked up.
            Me.txtFokus.Text = ""
            ' Focus moves to txtKolic. This overrides the focus that CistoNapolniPolinja set, with
            ' the same target.
            Me.SlednaKontrola(Me.txtFokus)
        End If

    End Sub

    Private Sub txtFokus_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFokus.KeyPress
        If Kopce.EnterEKakoChar(e.KeyChar) Then
        End If
    End Sub

    Private Sub CistoPovikajArtKolic(ByVal wPoc As String, ByVal wImaArt As Boolean, ByVal BarKod As String)
    End Sub

    ''' <summary>
    ''' Escape returns to the scan box. Enter opens the detail dialog for the highlighted row.
    ''' </summary>
    Private Sub bGridPrik_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles bGridPrik.KeyUp
        If Kopce.EscapeE(e.KeyCode) Then
            Me.FokusNeutr()
        ElseIf Kopce.EnterE(e.KeyCode) Then
            ' SmestiVoTxt must run first: a delete in PrikEdnaStavka removes the row at
            ' bTekovnaStavka, not at the index passed to it.
            SmestiVoTxt(Me.bGridPrik.CurrentRowIndex)
            PrikEdnaStavka(Me.bGridPrik.CurrentRowIndex)
        End If
    End Sub

    Private Sub GridPrik_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles bGridPrik.MouseUp
        Dim HitTestInfo As DataGrid.HitTestInfo
        Dim wRowIndx As Integer

        HitTestInfo = Me.bGridPrik.HitTest(e.X, e.Y)
        ' Only clicks on a cell open the dialog. Headers and empty grid area are ignored.
        If HitTestInfo.Type = DataGrid.HitTestType.Cell Then
            wRowIndx = HitTestInfo.Row
            SmestiVoTxt(wRowIndx)
            PrikEdnaStavka(wRowIndx)
        End If
    End Sub

    ''' <summary>
    ''' Single place that sends focus back to the scan box. Several handlers end here.
    ''' </summary>
    Private Sub FokusNeutr()
        Me.txtFokus.Focus()
    End Sub

#Region " Екивалентни функции "

    ''' <summary>
    ''' Forwards focus from the panel itself to the scan box.
    ''' </summary>
    Private Sub pnlArtStav_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        Me.FokusNeutr()
    End Sub

    ''' <summary>
    ''' Plays the laser sound from the device path each time CistoNapolniPolinja adds a row.
    ''' </summary>
    Private Sub Zvucite()
        Dim plejer As Zvuci
        plejer = New Zvuci("\wmob\LASER.wav")
        plejer.Play()
    End Sub

    ''' <summary>
    ''' Any exception while loading or playing the failure sound is swallowed, so the calling flow
    ''' continues silently.
    ''' </summary>
    Private Sub Zvuk_Neuspeh()
        Try
            Dim plejer As Zvuci
            plejer = New Zvuci("\wMob\SOUND53.WAV")
            plejer.Play()
            Exit Sub
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Zvuk_Pras()
        Try
            Dim plejer As Zvuci
            plejer = New Zvuci("\wMob\SEND.WAV")
            plejer.Play()
            Exit Sub
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The buttons do no work themselves. They report the requested direction through BaraIzlez to
    ''' the host form.
    ''' </summary>
    Private Sub cmdNazad_Kliknat() Handles cmdNazad.Kliknat
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Nazad)
    End Sub
    Private Sub cmdNapred_Kliknat() Handles cmdNapred.Kliknat
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Napred)
    End Sub

    Public Sub SiteReadOnly(ByVal DaliReadOnly As Boolean)
    End Sub

#End Region

    ''' <summary>
    ''' Empties the table, accepts the changes, and blanks every total label including the package
    ''' counter. Unlike OdnovoDok, it leaves bTekovnaStavka and focus unchanged.
    ''' </summary>
    Public Sub OdPocetok()
        Me.TabStavki.Clear()
        TabStavki.AcceptChanges()
        BrisiZbirovi()
        DodatnoBrisi()
    End Sub


#Region " Искористено, па оставено настрана "
    ''' <summary>
    ''' Looser test than ImaStavki: a row counts if it has an article code or a scanned code in Nom,
    ''' whatever its quantity.
    ''' </summary>
    Public Function ImaPakListaStav() As Boolean
        Dim wKolkuStavki As Integer
        Dim wKolic As Decimal
        Dim i As Integer
        Dim wSif As String
        Dim KolButb As DataRow
        Dim wImeArt As String
        wKolkuStavki = Me.TabStavki.Rows.Count

        For i = 0 To wKolkuStavki - 1
            KolButb = Me.TabStavki.Rows.Item(i)
            wSif = KolButb.Item("Sifra_Art").ToString.Trim
            wImeArt = KolButb.Item("Nom").ToString.Trim
            wKolic = Konv.TxtVoDec(KolButb.Item("Tezina").ToString)
            If wSif <> "" OrElse wImeArt <> "" Then Return True
        Next
        Return False
    End Function
#End Region

#Region " Акции за секоја стаква посебно "

    ''' <summary>
    ''' Loads the article record for the row's code, overlays the row's own name, quantity, code and
    ''' unit, and shows the view/delete dialog. Afterwards it either deletes the current row or
    ''' stores the dialog quantity and recomputes the row value and totals.
    ''' </summary>
    Private Sub PrikEdnaStavka(ByVal KojRed As Integer)
        Dim ArtBiz As BazaKatartCE.ArtPolinja
        Dim Forma As frmVidiBrisiStav
        Dim wBrisiStavka As Boolean
        Dim Sif As String = ""
        Dim kolfed As DataRow

        ' Indices outside the table, such as -1 from an empty grid, do nothing.
        If KojRed < 0 OrElse KojRed >= Me.tblArtStav.Rows.Count Then Exit Sub
        kolfed = Me.tblArtStav.Rows(KojRed)
        If Not kolfed.Item("Sifra_Art") Is Nothing Then Sif = kolfed.Item("Sifra_Art").ToString
        ' Fills ArtBiz from the article code. The fields assigned below then replace what that
        ' call filled with the row's own values.
        BazaKatartCE.ZemiStr(Sif, ArtBiz)
        With kolfed
            ArtBiz.Sifra_Art = Sif
            If .Item("KratkaImeArt") Is Nothing Then ArtBiz.ImeArt = "" Else ArtBiz.ImeArt = .Item("KratkaImeArt").ToString
            If .Item("Tezina") Is Nothing Then ArtBiz.Tezina = 0.0 Else ArtBiz.Tezina = CSng(Konv.TxtVoDec(.Item("Tezina").ToString))
            If .Item("Nom") Is Nothing Then ArtBiz.Nom = "" Else ArtBiz.Nom = .Item("Nom").ToString
            If .Item("EdMera") Is Nothing Then ArtBiz.EdMera = "" Else ArtBiz.EdMera = .Item("EdMera").ToString
        End With


        Forma = New frmVidiBrisiStav(ResNasi.Daj("i-vidi-br-st"), ArtBiz)
        Forma.ShowDialog()
        ' The dialog's answer is read before Dispose, because its properties are needed after it
        ' closes.
        wBrisiStavka = Forma.TrebaDaSeBrise
        If wBrisiStavka Then
            ' Removes the row at bTekovnaStavka, which the grid handlers set to KojRed just before
            ' this call.
            BrisiStavka()
        Else
            ' Replaces the quantity, then recomputes the row value before the document totals,
            ' since IznosDokument reads quantity and prices rather than DokVredn.
            kolfed.Item("Tezina") = Forma.Kolic
            IznosRedica(kolfed)
            IznosDokument()
        End If
        Forma.Dispose()
        Me.FokusNeutr()
        Return
    End Sub

    ''' <summary>
    ''' Removes the current row if the index is in range, commits the change, and refreshes the
    ''' totals. bTekovnaStavka keeps its number, which now points at the following row or past the
    ''' end.
    ''' </summary>
    Private Sub BrisiStavka()
        Dim brR As Integer
        If Me.tblArtStav.Rows Is Nothing Then Return
        brR = Me.tblArtStav.Rows.Count
        If Me.bTekovnaStavka >= 0 AndAlso Me.bTekovnaStavka < brR Then
            Me.tblArtStav.Rows.RemoveAt(Me.bTekovnaStavka)
        End If
        ' Accepting changes makes the removal final in the DataSet, so no deleted-state row is
        ' left behind.
        Me.tblArtStav.AcceptChanges()
        Me.IznosDokument()
    End Sub

#End Region

#Region " Експериментални акции кои CE се тестираат "
    ''' <summary>
    ''' Applies a quantity typed into txtKolic to the last row of the table and clears the box. The
    ''' last row is usually the one CistoNapolniPolinja just added.
    ''' </summary>
    Private Sub txtKolic_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKolic.Validated
        Dim wKolic As Decimal
        Dim RBrojStaveki As Integer

        wKolic = Konv.TxtVoDec(Me.txtKolic.Text)
        Me.txtKolic.Text = ""
        ' A zero quantity leaves the rows unchanged and also skips refocusing the scan box.
        If wKolic = 0 Then Exit Sub
        RBrojStaveki = Me.tblArtStav.Rows.Count
        ' For example, typing 3 sets the last row's Tezina to 3 and recomputes its DokVredn and
        ' the totals. With an empty table nothing is changed.
        If RBrojStaveki > 0 Then
            Me.tblArtStav.Rows(RBrojStaveki - 1).Item("tezina") = wKolic
            IznosRedica(Me.tblArtStav.Rows(RBrojStaveki - 1))
            IznosDokument()
        End If

        Me.FokusNeutr()
    End Sub

    ''' <summary>
    ''' Recomputes one row's DokVredn from its quantity and prices with the same net-price formula
    ''' IznosDokument uses. Any conversion error is swallowed, and the old value is kept.
    ''' </summary>
    Private Sub IznosRedica(ByVal wRow As DataRow)
        Dim wKolic As Decimal
        Dim wVred As Decimal
        Dim Red As DataRow

        Try
            Red = wRow
            wKolic = Konv.ObjVoDec(Konv.ObjVoStr(Red.Item("Tezina")))
            wVred = Konv.ObjVoDec(Konv.ObjVoStr(Red.Item("DokCena"))) * (1 - (Konv.ObjVoDec(Konv.ObjVoStr(Red.Item("Uces"))) / 100)) * _
                    (1 + (Konv.ObjVoDec(Konv.ObjVoStr(Red.Item("ProcOsn"))) / 100))
            ' Rounded to 2 decimals, matching the value CistoNapolniPolinja stores when the row is
            ' created.
            Red.Item("DokVredn") = Math.Round(wKolic * wVred, 2)
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
