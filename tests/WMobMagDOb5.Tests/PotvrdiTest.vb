Imports WMobMagDOb5

''' <summary>
''' Confirming in WMobMagDOb5 runs from the main screen as a user does: take an open order or document of unit 2
''' (try data), type the delivered items where the scanner would read, compare and confirm on tab 4.
''' </summary>
Public Class PotvrdiTest
    ''' <summary>
    ''' From Sub Main: takes an order or a document (Zemi: "Naracka" or "Dok", unit, type, number), types the document type (when given), types each "barcode=quantity"
    ''' on tab 2, goes on to tab 4 and confirms. Questions are answered Yes;
    ''' in the return window Vrati (when given) is typed as the first row's quantity, then it is confirmed.
    ''' Gives what the windows said, the tab shown at the end and the local database.
    ''' </summary>
    Private Shared Function Potvrdi(ByVal Postavki As String, ByVal Zemi As String, ByVal TipDok As String, ByVal Vrati As String, ByVal ParamArray Skenirani As String()) As List(Of String)
        Dim Baza As String = NovaBaza(Postavki)
        BazaSiteCE.CmdInicSite()
        Dim Rekoa As New List(Of String)
        Rekoa.AddRange(SoGlavna(
            Sub(f)
                Dim tc As TabControl = Clen(f, "TabCel")
                Dim Izbor = Clen(f, "pnlIzborNarac")
                Clen(Izbor, "cmdZemi" & Zemi.Split(" "c)(0)).PerformClick()
                If TipDok <> "" Then Vnesi(Clen(Izbor, "txtSifraDok"), TipDok, "OnValidated")
                tc.SelectedIndex = 2
                For Each s In Skenirani
                    Vnesi(Clen(Clen(f, "pnlStavki"), "txtFokus"), s.Split("="c)(0))
                    Vnesi(Clen(Clen(f, "pnlStavki"), "txtKolic"), s.Split("="c)(1), "OnValidated")
                Next
                tc.SelectedIndex = 3
                tc.SelectedIndex = 4
                Clen(Clen(f, "pnlSpor"), "cmdNapred").PerformClick()
                Rekoa.Add("tab " & tc.SelectedIndex)
            End Sub,
            Sub(f)
                If TypeOf f Is MsgKraj Then
                    Rekoa.Add(CType(f, MsgKraj).Poraka & " " & CType(f, MsgKraj).Poraka2)
                    f.DialogResult = DialogResult.Yes
                End If
                If TypeOf f Is frmOeNarBr OrElse TypeOf f Is frmOeDokBr Then
                    Dim Vid = If(TypeOf f Is frmOeNarBr, "Nar", "Dok")
                    Dim p = Clen(f, "pnlOe" & Vid & "Broj")
                    Clen(p, "txtOrgEd").Text = Zemi.Split(" "c)(1)
                    Clen(p, "txtSifra" & Vid).Text = Zemi.Split(" "c)(2)
                    Clen(p, "txtBroj" & Vid).Text = Zemi.Split(" "c)(3)
                    Clen(p, "cmdBaraj").PerformClick()
                    Clen(p, "cmdIzlezi").PerformClick()
                ElseIf TypeOf f Is frmDokPovrat Then
                    Dim Povrat As DataTable = CType(f, frmDokPovrat).TabelaPovrat
                    Rekoa.Add("vrati " & String.Join(" ", Povrat.Rows.Cast(Of DataRow).Select(Function(r) r("Sifra_Art") & "=" & r("Kolic"))))
                    If Vrati <> "" Then
                        Dim g As DataGrid = Clen(Clen(f, "pnlPovr"), "bGridDir")
                        g.CurrentCell = New DataGridCell(0, 5)
                        Nastan(g, "OnKeyPress", Vrati(0))
                        Vnesi(Clen(g, "txtEdit"), Vrati)
                    End If
                    Clen(Clen(f, "pnlPovr"), "cmdNapred").PerformClick()
                End If
            End Sub))
        Rekoa.Add(Baza)
        Return Rekoa
    End Function

    ''' <summary>
    ''' Document (NarIliDokr DOK, AzServer D): the packing list is kept locally and marked sent, saved
    ''' centrally, the delivery document of type 20 (the header's type from the try settings) is posted with its
    ''' lines and the order is realised; the print step then reaches the serial port, which has no coredll here,
    ''' and says so.
    ''' </summary>
    <Fact>
    Public Sub PotvrdiDokumentOdGlavna()
        Dim Rekoa = Potvrdi("", "Naracka 2 1 1", "", "", "5310000001018=12", "5310000001025=10")
        Dim Dok = Rekoa.Single(Function(s) s.StartsWith("Dokument")).Split("/"c)(1).Trim
        Assert.Contains("tab 0", Rekoa)
        Assert.Contains(Rekoa, Function(s) s.Contains("coredll"))
        Assert.Equal({"000101|-12.0000", "000102|-10.0000"}, Centralno("SELECT S.Sifra_Art, S.Kolic FROM Stavr S JOIN Dokr D ON D.DokrID = S.DokrID " &
            "WHERE D.Sifra_Oe = 1 AND D.Sifra_Dok = 20 AND D.Broj_Dok = " & Dok & " AND D.Sifra_Kup = '000202' ORDER BY S.RBr"))
        Assert.Equal({"D", "D"}, Centralno("SELECT Realiziran FROM StaNaracki WHERE NarID = 2"))
        Assert.Equal({"D"}, Lokalno(Rekoa.Last, "SELECT ePrenesen FROM ePakLista"))
    End Sub

    ''' <summary>
    ''' Order (NarIliDokr NAR) for a taken document (receipt 2-10/1): the delivery is posted as a new order
    ''' of type Sifra_Nar_Vo_Nar with the delivered lines, linked to the document, which is then realised; the local
    ''' packing list is marked sent.
    ''' </summary>
    <Fact>
    Public Sub PotvrdiNarackaOdGlavna()
        Dim Rekoa = Potvrdi("UPDATE eKonfig SET NarIliDokr = 'NAR', Sifra_Nar_Vo_Nar = 1;", "Dok 2 10 1", "", "", "5310000001018=6", "5310000001025=4")
        Dim Nar = Rekoa.Single(Function(s) s.StartsWith("Naracka")).Split("/"c)(1).Trim
        Assert.Contains("tab 0", Rekoa)
        Assert.Equal({"000101|6.0000|D", "000102|4.0000|D"}, Centralno("SELECT L.Sifra_Art, L.Kolic, D.Realiziran FROM StaNaracki L " &
            "JOIN Naracki N ON N.NarID = L.NarID JOIN DokNarVrski V ON V.NarID = N.NarID JOIN Dokr D ON D.DokrID = V.DokrID " &
            "WHERE N.Sifra_Oe = 1 AND N.Sifra_Nar = 1 AND N.Broj_Nar = " & Nar & " AND D.Sifra_Oe = 2 AND D.Sifra_Dok = 10 ORDER BY L.RBr"))
        Assert.Equal({"D"}, Lokalno(Rekoa.Last, "SELECT ePrenesen FROM ePakLista"))
    End Sub

    ''' <summary>
    ''' What is delivered above the order (milk 12 of 10) is offered for return on confirmation; with
    ''' DokSamoSoNarac the over-delivery goes back as an order of type TipNarPovrat (2), and the quantity the user
    ''' types in the return window (1 of the 2) as a document of type TipDokPovrat (30).
    ''' </summary>
    <Fact>
    Public Sub VratiPovekeIsporacanoOdGlavna()
        Dim Rekoa = Potvrdi("UPDATE eKonfig SET DokSamoSoNarac = 'D';", "Naracka 2 1 3", "20", "1", "5310000001018=12", "5310000001025=5")
        Assert.Contains("vrati 000101=-2", Rekoa)
        Dim Nar = Rekoa.Single(Function(s) s.StartsWith("Naracka")).Split("/"c)(1).Trim
        Dim Dok = Rekoa.Where(Function(s) s.StartsWith("Dokument")).Select(Function(s) s.Split("/"c)(1).Trim)
        Assert.Equal({"000101|2.0000"}, Centralno("SELECT L.Sifra_Art, L.Kolic FROM StaNaracki L JOIN Naracki N ON N.NarID = L.NarID " &
            "WHERE N.Sifra_Oe = 1 AND N.Sifra_Nar = 2 AND N.Broj_Nar = " & Nar))
        Assert.Equal({"000101|-1.0000"}, Centralno("SELECT S.Sifra_Art, S.Kolic FROM Stavr S JOIN Dokr D ON D.DokrID = S.DokrID " &
            "WHERE D.Sifra_Oe = 1 AND D.Sifra_Dok = 30 AND D.Broj_Dok = " & Dok.Last))
    End Sub

    ''' <summary>
    ''' AzServer says what goes to the server (TekOpcProv): P the packing list only, M the document only, any other
    ''' value nothing; the local packing list ends marked sent in every case.
    ''' </summary>
    <Theory>
    <InlineData("P", 4, 1, "0")>
    <InlineData("M", 5, 0, "1")>
    <InlineData("X", 6, 0, "0")>
    Public Sub AzServerOdreduvaStoOdiNaServer(ByVal AzServer As String, ByVal Broj As Integer, ByVal PakListi As Integer, ByVal Dokumenti As String)
        Dim Pred As Integer = Centralno("SELECT COUNT(*) FROM PakLista").Single
        Dim Rekoa = Potvrdi("UPDATE eKonfig SET AzServer = '" & AzServer & "';", "Naracka 2 1 " & Broj, "20", "", "5310000001018=7")
        Assert.Equal(Pred + PakListi, CInt(Centralno("SELECT COUNT(*) FROM PakLista").Single))
        Assert.Equal(Dokumenti, Centralno("SELECT COUNT(*) FROM Dokr WHERE Sifra_OeNar = 2 AND Sifra_Nar = 1 AND Broj_Nar = " & Broj).Single)
        Assert.Equal({"D"}, Lokalno(Rekoa.Last, "SELECT ePrenesen FROM ePakLista"))
    End Sub

    ''' <summary>
    ''' A failed save keeps the user on tab 4: a failing local line rolls the local packing list back and sends
    ''' nothing; a failing document line on the server rolls the document back, leaves the order open and the
    ''' local packing list unmarked (the server's Stavr table is renamed away meanwhile).
    ''' </summary>
    <Theory>
    <InlineData(7, "DROP TABLE ePakListaStav;")>
    <InlineData(8, "")>
    Public Sub GreskaVracaSeNazad(ByVal Broj As Integer, ByVal Lokalna As String)
        Dim Pred As Integer = Centralno("SELECT COUNT(*) FROM PakLista").Single
        If Lokalna = "" Then Centralno("ALTER TABLE Stavr RENAME TO PotvrdiTestStavr")
        Dim Rekoa As List(Of String)
        Try
            Rekoa = Potvrdi(Lokalna, "Naracka 2 1 " & Broj, "20", "", "5310000001018=7")
        Finally
            If Lokalna = "" Then Centralno("ALTER TABLE PotvrdiTestStavr RENAME TO Stavr")
        End Try
        Assert.Contains("tab 4", Rekoa)
        Assert.Equal("0", Centralno("SELECT COUNT(*) FROM Dokr WHERE Sifra_OeNar = 2 AND Sifra_Nar = 1 AND Broj_Nar = " & Broj).Single)
        Assert.Equal("N", Centralno("SELECT L.Realiziran FROM StaNaracki L JOIN Naracki N ON N.NarID = L.NarID WHERE N.Sifra_Oe = 2 AND N.Broj_Nar = " & Broj).Single)
        If Lokalna <> "" Then
            Assert.Equal(Pred, CInt(Centralno("SELECT COUNT(*) FROM PakLista").Single))
            Assert.Empty(Lokalno(Rekoa.Last, "SELECT ePrenesen FROM ePakLista"))
        Else
            Assert.Equal({""}, Lokalno(Rekoa.Last, "SELECT ePrenesen FROM ePakLista"))
        End If
    End Sub

    ''' <summary>
    ''' Confirming without a document type field (DozvoliSifraDok N) while MozeFaktBezNarac is not D refuses items
    ''' that are not on the order: the user stays on tab 4 and nothing is saved.
    ''' </summary>
    <Fact>
    Public Sub SkeniranoNadvorNarackataSeOdbiva()
        Dim Rekoa = Potvrdi("UPDATE eKonfig SET DozvoliSifraDok = 'N';", "Naracka 2 1 4", "", "", "5310000001018=7", "5310000001056=1")
        Assert.Contains(Rekoa, Function(s) s.StartsWith("Skenirani se artikli"))
        Assert.Contains("tab 4", Rekoa)
        Assert.Empty(Lokalno(Rekoa.Last, "SELECT ePrenesen FROM ePakLista"))
    End Sub

    ''' <summary>
    ''' pnlSporedba's comparison of the order with what was scanned: each scanned code against the first order line
    ''' of that code (none: ordered 0), then the order lines never scanned; equal quantities, and a code scanned 0 that
    ''' is not ordered, give no row.
    ''' </summary>
    <Theory>
    <InlineData("000101=5 000102=2", "000101=5 000102=2", "")>
    <InlineData("000101=5 000102=2", "000101=3 000105=4", "000101=5=3 000105=0=4 000102=2=0")>
    <InlineData("000101=5", "000101=5 000105=0", "")>
    Public Sub SporedbaNaNarackaISkenirano(ByVal Naracano As String, ByVal Skenirano As String, ByVal Razliki As String)
        Dim Tabela = Function(Stavki As String)
                         Dim t As New DataTable
                         t.Columns.Add("Sifra_Art") : t.Columns.Add("ImeArt") : t.Columns.Add("Kolic", GetType(Decimal))
                         For Each s In Stavki.Split(" "c)
                             t.Rows.Add(s.Split("="c)(0), "", CDec(s.Split("="c)(1)))
                         Next
                         Return t
                     End Function
        Dim p As New pnlSporedba(Nothing)
        p.NapolniTabela(Tabela(Naracano), Tabela(Skenirano))
        Assert.Equal(Razliki, String.Join(" ", p.TabRazliki.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "=" & CDec(r(2)) & "=" & CDec(r(3)))))
    End Sub
End Class
