''' <summary>
''' Shows a grid of per-article quantity differences between two DataTables and lets the user go
''' back or confirm. A caller fills the grid through NapolniTabela, which matches rows by Sifra_Art
''' and keeps only mismatches. On confirm, ProvRazlJavi counts rows where only one side is zero and
''' may block or ask first. TekKomint must then be non-blank and the user must agree before
''' BaraIzlez is raised with Potvrda, while the back button raises Nazad at once. OdPocetok empties
''' the grid and both text fields so the panel can be reused, and the read-only properties expose
''' the typed texts and the live difference table.
''' </summary>
Public Class pnlSporedba

    Private bIzlezenStatus As WMobMagDOb5.frmGlavna.IzlezniStatusi

    ''' <summary>
    ''' Owning form, read in ProvRazlJavi for PriemPoNarDob, Sifra_Dok and RabotamSoSifraDok.
    ''' </summary>
    Private bVoForma As WMobMagDOb5.frmGlavna
    ''' <summary>
    ''' The form handles the exit; it is raised with Nazad from the back button, or with Potvrda
    ''' only after every confirm check passes.
    ''' </summary>
    Public Event BaraIzlez(ByVal IzlStatus As WMobMagDOb5.frmGlavna.IzlezniStatusi)
    Private WithEvents txtOpisDok As OpstParLblTxt
    Private WithEvents txtOpis As OpstParLblTxt
    Private WithEvents cmdNazad As OpstButtonLok
    Private WithEvents cmdNapred As OpstButtonLok
    ''' <summary>
    ''' The table is added to this DataSet under the name FaktStavki, which the grid's table style
    ''' maps to.
    ''' </summary>
    Private dsRazliki As DataSet
    Private tblRazliki As DataTable
    Private WithEvents bGridPrik As DataGrid
    Public lblOpis As OpstLbl

    Sub New(ByVal VoForma As WMobMagDOb5.frmGlavna)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        bVoForma = VoForma
        DrugoInic()

    End Sub


    Private Sub DrugoInic()

        PostaviBojaRGB(247, 214, 214)
        ' The grid occupies the top 180 pixels from (0,0), so the text fields at y 180 and the
        ' buttons at y 208 sit below it.
        InicGrid()

        txtOpisDok = New OpstParLblTxt(Me, 70, 180, 80, "k-faktura-br")
        ' The second field starts 5 pixels right of the first, at 70 plus the first field's width.
        txtOpis = New OpstParLblTxt(Me, 70 + txtOpisDok.Width + 5, 180, 80, "")
        cmdNazad = New OpstButtonLok(Me, 50, 208, 90, 33, "k-vlevo")
        cmdNapred = New OpstButtonLok(Me, 140, 208, 90, 33, "k-potvrdi")
        cmdNazad.BackColor = Color.FromArgb(255, 89, 89)
        cmdNapred.BackColor = Color.FromArgb(222, 89, 89)
    End Sub


    Public ReadOnly Property IzlStatus() As WMobMagDOb5.frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property

    ''' <summary>
    ''' Focus given to the panel itself is passed on to txtOpisDok.
    ''' </summary>
    Private Sub pnl_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.GotFocus
        RealenFokus()
    End Sub

    Public Sub FokusPrv()
        RealenFokus()
    End Sub

    Private Sub RealenFokus()
        txtOpisDok.Focus()
    End Sub


    Private Sub InicGrid()
        Dim TS As DataGridTableStyle
        Dim wSirG As Integer

        ' The table must exist before it is assigned as the grid's DataSource below.
        InicTabela()

        bGridPrik = New DataGrid
        bGridPrik.Location = New Point(0, 0)

        ' The grid is 232 pixels wide, or 238 when DaliPocketPC is "D".
        wSirG = 232
        If DaliPocketPC = "D" Then
            wSirG = 238
        End If

        bGridPrik.Size = New Size(wSirG, 180)
        TS = New DataGridTableStyle
        ' A DataGrid applies a table style only when MappingName equals the bound table's name, so
        ' this must stay "FaktStavki" to match InicTabela.
        TS.MappingName = "FaktStavki"
        UnvGrid.DodajStilKolona("Sifra_Art", "k-sifra", 45, TS)
        UnvGrid.DodajStilKolona("ImeArt", "k-ime", 84, TS)
        UnvGrid.DodajStilKolona("Kolic_PoDok", "k-krt-nar", 35, TS)
        UnvGrid.DodajStilKolona("Kolic_PoScan", "k-krt-faktura", 35, TS)

        bGridPrik.TableStyles.Add(TS)
        bGridPrik.DataSource = tblRazliki

        Me.Controls.Add(bGridPrik)
        lblOpis = New OpstLbl(Me, 0, 205, 50, "")
        lblOpis.Height = 30
        lblOpis.Font = New Font(lblOpis.Font.Name, 12, FontStyle.Bold)
        Me.Controls.Add(lblOpis)
    End Sub

    Public Sub StaviOpis(ByVal wKodOpis As String)
        ' The label text is the ResNasi.UslDaj lookup for wKodOpis, not the key itself.
        lblOpis.Text = ResNasi.UslDaj(wKodOpis)
    End Sub

    Public Sub StaviKopii(ByVal wDefKopiiFakt As Integer, ByVal wDefKopiiPlista As Integer)
    End Sub

    Private Sub InicTabela()
        dsRazliki = New DataSet
        tblRazliki = dsRazliki.Tables.Add("FaktStavki")
        Dim wEdnaKol As DataColumn
        wEdnaKol = New DataColumn("Sifra_Art", System.Type.GetType("System.String"))
        tblRazliki.Columns.Add(wEdnaKol)
        wEdnaKol = New DataColumn("ImeArt", System.Type.GetType("System.String"))
        tblRazliki.Columns.Add(wEdnaKol)
        ' The quantity columns are Decimal, so the string quantities added in NapolniTabela are
        ' converted when each row is inserted.
        wEdnaKol = New DataColumn("Kolic_PoDok", System.Type.GetType("System.Decimal"))
        tblRazliki.Columns.Add(wEdnaKol)
        wEdnaKol = New DataColumn("Kolic_PoScan", System.Type.GetType("System.Decimal"))
        tblRazliki.Columns.Add(wEdnaKol)
    End Sub

    ''' <summary>
    ''' Linear search over indices 0 to wTekInde only, returning the first index whose Sifra_Art
    ''' matches, or -1 when none does or the array is Nothing; wTekInde must not exceed the array's
    ''' upper bound.
    ''' </summary>
    Private Function NajdiKade(ByRef wStavkiFakt() As WMobMagDOb5.BazaNaracki.StavkiNar, _
                  ByVal wTekInde As Integer, _
                  ByVal wSifArt As String) As Integer

        'Vraka negativen broj ako ne najde dosega zasnimena sifrata

        Dim w As Integer
        Dim i As Integer
        Dim wIzl As Integer = -1

        If wStavkiFakt Is Nothing Then
            NajdiKade = wIzl
            Exit Function
        End If

        w = UBound(wStavkiFakt, 1)
        For i = 0 To wTekInde
            If wStavkiFakt(i).Sifra_Art = wSifArt Then
                wIzl = i
                Exit For
            End If
        Next
        NajdiKade = wIzl

    End Function


    Private Sub cmdNazad_Kliknat() Handles cmdNazad.Kliknat
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Nazad)
    End Sub


    Private Sub cmdNapred_Kliknat() Handles cmdNapred.Kliknat

        ' Checks run in this order and any failure returns without raising BaraIzlez; the final
        ' question defaults to DaNe.Ne.
        If ProvRazlJavi() = False Then Exit Sub
        If TekKomint.Trim = "" Then
            Msg.Kazi("k-nevnesen_komint", "", True)
            Exit Sub
        End If
        If Msg.Pras("k-da-se-potvrdi-dok", DaNe.Ne) = False Then Exit Sub
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Potvrda)
    End Sub

    Public Sub NapolniTabela(ByVal tblNar As DataTable, ByVal tblFakt As DataTable)
        'Mora da gi izbaci site sifri so kolic=0 ili tie shto ne se pokrieni vo narackata

        tblRazliki.Clear()

        Dim RedNar As DataRow
        Dim RedFakt As DataRow
        Dim SifraArt As String
        Dim KolFakt, KolNar As Decimal
        Dim ImeArt As String
        Dim ima As Boolean
        Dim Cnt As Integer

        ' First pass: each tblFakt row is listed unless its article is in tblNar with the same
        ' Kolic, or is absent from tblNar with Kolic 0. For example, fakt 5 against nar 3 gives a
        ' row 3/5, and fakt 2 with no nar row gives 0/2.
        For Cnt = 0 To tblFakt.Rows.Count - 1
            RedFakt = tblFakt.Rows(Cnt)
            SifraArt = RedFakt.Item("Sifra_Art").ToString
            KolFakt = Konv.ObjVoDec(RedFakt.Item("Kolic"))
            ima = True
            ' Reset for each row because GoImaVoTab leaves RedNar unchanged when nothing is found,
            ' and 0 is then the ordered quantity shown.
            KolNar = 0
            If GoImaVoTab(SifraArt, RedNar, tblNar) Then
                KolNar = Konv.ObjVoDec(RedNar.Item("Kolic"))
                If KolNar = KolFakt Then ima = False
            Else
                If KolFakt = 0 Then ima = False
            End If

            If ima Then
                ImeArt = RedFakt.Item("ImeArt").ToString
                tblRazliki.Rows.Add(New Object() {SifraArt, ImeArt, KolNar.ToString, KolFakt.ToString})
            End If
        Next

        ' Second pass: articles only in tblNar with a non-zero Kolic are added with scanned
        ' quantity 0; articles present in both tables were already decided in the first pass.
        For Cnt = 0 To tblNar.Rows.Count - 1
            RedNar = tblNar.Rows(Cnt)
            SifraArt = RedNar.Item("Sifra_Art").ToString
            If GoImaVoTab(SifraArt, RedFakt, tblFakt) = False Then
                KolNar = Konv.ObjVoDec(RedNar.Item("Kolic"))
                If KolNar = 0 Then Continue For
                ImeArt = RedNar.Item("ImeArt").ToString
                tblRazliki.Rows.Add(New Object() {SifraArt, ImeArt, KolNar.ToString, 0})
            End If
        Next


    End Sub

    ''' <summary>
    ''' Returns the first row whose Sifra_Art text equals wSifArt through the ByRef argument, which
    ''' is left untouched on no match; a Nothing table gives False.
    ''' </summary>
    Private Function GoImaVoTab(ByVal wSifArt As String, ByRef RedicaOdTabela As DataRow, ByVal VoTabela As DataTable) As Boolean

        Dim Cnt As Integer
        Dim wRedTab As DataRow

        If VoTabela Is Nothing Then
            GoImaVoTab = False
            Exit Function
        End If
        For Cnt = 0 To VoTabela.Rows.Count - 1
            wRedTab = VoTabela.Rows(Cnt)
            If wRedTab.Item("Sifra_Art").ToString = wSifArt Then
                RedicaOdTabela = wRedTab
                Return True
            End If
        Next
        GoImaVoTab = False
    End Function

    Private Function ProvRazlJavi() As Boolean
        Dim Red As DataRow

        Dim Cnt, mCntNuliDok, mCntNuliScan As Integer
        Dim wVrakjava As Boolean
        Dim wSplitNiz() As String

        mCntNuliDok = 0
        mCntNuliScan = 0
        If tblRazliki Is Nothing Then Return False
        ' Rows with PoDok zero and PoScan non-zero count in mCntNuliDok, the reverse in
        ' mCntNuliScan, and rows with both non-zero or both zero in neither.
        For Cnt = 0 To tblRazliki.Rows.Count - 1
            Red = tblRazliki.Rows(Cnt)
            With Red
                If Konv.ObjVoDec(.Item("Kolic_PoDok")) = 0 AndAlso Konv.ObjVoDec(.Item("Kolic_PoScan")) <> 0 Then
                    mCntNuliDok += 1
                ElseIf Konv.ObjVoDec(.Item("Kolic_PoScan")) = 0 AndAlso Konv.ObjVoDec(.Item("Kolic_PoDok")) <> 0 Then
                    mCntNuliScan += 1
                End If
            End With
        Next

        ' The strict check is on when MozeFaktBezNarac is not "D". Otherwise it is on when
        ' TipDokMoraNar is set, PriemPoNarDob is "D" and Sifra_Dok equals one comma-separated
        ' entry; for example, "10,20" with Sifra_Dok "20" turns it on.
        wVrakjava = False
        If MozeFaktBezNarac <> "D" Then
            wVrakjava = True
        ElseIf TipDokMoraNar <> "" AndAlso bVoForma.PriemPoNarDob = "D" Then    'Znaci ima dadeno za koi dokumenti bara Narac (PoNarac D)
            wSplitNiz = TipDokMoraNar.Split(","c)
            ' The count UBound+1 searches the whole split array; entries are not trimmed, so "10,
            ' 20" yields " 20", which does not match "20".
            If Array.IndexOf(wSplitNiz, bVoForma.Sifra_Dok, 0, UBound(wSplitNiz) + 1) >= 0 Then
                wVrakjava = True
            End If
        End If
        ' Only without RabotamSoSifraDok and with the strict check on do rows in mCntNuliDok block
        ' outright, with no question asked.
        If bVoForma.RabotamSoSifraDok = "" Then
            If wVrakjava = True Then
                If mCntNuliDok <> 0 Then 'a vo fakturata nema nikade nuli a vo narackata ima, taa da ne go prifaka
                    Msg.Kazi("k-sken-nema-nar1", "k-sken-nema-nar2", False)
                    FokusPrv()
                    Return False
                End If
            End If
        End If
        ' Rows in mCntNuliScan only prompt; answering No, the default, refocuses and rejects.
        If mCntNuliScan <> 0 Then 'a vo narackata nema nikade nuli a vo faktutata ima, taa da ne go prifaka
            If Msg.Pras("k-nar-nema-sken1", "k-nar-nema-sken2", DaNe.Ne) = False Then FokusPrv() : Return False
        End If

        ProvRazlJavi = True
    End Function

    Public Sub OdPocetok()
        tblRazliki.Clear()
        ' AcceptChanges after Clear leaves the table with no pending row changes.
        tblRazliki.AcceptChanges()
        txtOpisDok.Text = ""
        txtOpis.Text = ""
    End Sub

    Public ReadOnly Property BrKopiiFak() As String
        Get
            Return "0"
        End Get
    End Property

    Public ReadOnly Property BrKopiiPakL() As String
        Get
            Return "0"
        End Get
    End Property

    Public ReadOnly Property OpisDok() As String
        Get
            Return txtOpisDok.Text
        End Get
    End Property

    Public ReadOnly Property Opis() As String
        Get
            Return txtOpis.Text
        End Get
    End Property

    ''' <summary>
    ''' Returns the field itself, so the caller sees later refills and clears.
    ''' </summary>
    Public ReadOnly Property TabRazliki() As DataTable
        Get
            Return tblRazliki
        End Get
    End Property

End Class
