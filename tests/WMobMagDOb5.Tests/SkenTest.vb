Imports WMobMagDOb5

''' <summary>
''' WMobMagDOb5's item work from its main screen: scanning or typing items on tab 2,
''' finding one by name, editing and deleting a line, the priced summary on tab 3 and recovering the
''' auto-saved list; then the rules they rest on.
''' </summary>
Public Class SkenTest
    ''' <summary>Goes to tab 2 and types each code into the scan box; returns the scan panel.</summary>
    Private Shared Function Skeniraj(ByVal f As frmGlavna, ByVal ParamArray Kodovi() As String) As pnlArtStav
        Clen(f, "TabCel").SelectedIndex = 2
        Dim pnl As pnlArtStav = Clen(f, "pnlStavki")
        For Each Kod As String In Kodovi
            Vnesi(Clen(pnl, "txtFokus"), Kod)
        Next
        Return pnl
    End Function

    Private Shared Function Redovi(ByVal Tabela As DataTable, ByVal ParamArray Koloni() As String) As String()
        Return Tabela.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", Koloni.Select(Function(k) r(k).ToString()))).ToArray()
    End Function

    ''' <summary>
    ''' A barcode and its quantity typed after it, a package barcode, a typed code, a scale label
    ''' and an unknown code make a line each, and the list is saved to \wmob\t1x.xml.
    ''' </summary>
    <Fact>
    Public Sub SkeniraniKodoviDavaatStavki()
        Dim Stavki As DataTable = Nothing
        NovaBaza()
        SoGlavna(Sub(f)
                     Dim pnl = Skeniraj(f, "5310000001018")
                     Vnesi(Clen(pnl, "txtKolic"), "3")
                     Skeniraj(f, "5310000011017", "#102", "2100106012502", "9999999999999")
                     Stavki = pnl.TabStavki.Copy()
                 End Sub)
        Assert.Equal({"1 5310000001018 000101 3 ", "2 5310000011017 000101 12 P", "3  000102 1 ",
                      "4 2100106012502 000106 1.25 I", "5 9999999999999  1 "}, Redovi(Stavki, "Rbr", "Nom", "Sifra_Art", "Tezina", "SpecBarKod"))
        Assert.Equal({"D", "D", "D", "D", "N"}, Redovi(Stavki, "Rascisten"))
        Dim Zacuvano As New DataSet
        Zacuvano.ReadXml("\wmob\t1" & Tmf.ToggleSuffix & ".xml")
        Assert.Equal(5, Zacuvano.Tables(0).Rows.Count)
    End Sub

    ''' <summary>
    ''' "*" in the scan box opens the search by name; a name typed there lists the items, Enter on
    ''' the list takes one and confirming adds it as a line.
    ''' </summary>
    <Fact>
    Public Sub PoImeDodavaStavka()
        Dim Lista As String() = Nothing
        Dim Stavki As DataTable = Nothing
        NovaBaza()
        SoGlavna(Sub(f)
                     Dim pnl = Skeniraj(f)
                     Nastan(Clen(pnl, "txtFokus"), "OnKeyPress", "*"c)
                     Stavki = pnl.TabStavki.Copy()
                 End Sub,
                 Sub(f)
                     If Not TypeOf f Is frmPoIme Then Exit Sub
                     Dim pnl = Clen(f, "TabCel").TabPages(0)
                     Dim Ime As Control = Clen(pnl, "txtArt")
                     Ime.Text = "sir "
                     Dim Mreza As DataGrid = Clen(Ime, "bMojGrid")
                     Lista = Redovi(Mreza.DataSource, "Sifra_Art", "ImeArtMali", "Sostojba")
                     Nastan(Mreza)
                     Clen(pnl, "cmdNaKraj").PerformClick()
                 End Sub)
        Assert.Equal({"000106 sirenje kravjo 27.5"}, Lista)
        Assert.Equal({"000106 sirenje kravjo 1 350.00"}, Redovi(Stavki, "Sifra_Art", "KratkaImeArt", "Tezina", "MagCena"))
    End Sub

    ''' <summary>
    ''' Enter on a scanned line opens it; a changed quantity is confirmed into the line and its
    ''' value, and a deleted line goes and the others are numbered again.
    ''' </summary>
    <Fact>
    Public Sub IzmenaIBrisenjeStavka()
        Dim Stavki As DataTable = Nothing
        NovaBaza()
        SoGlavna(Sub(f)
                     Dim pnl = Skeniraj(f, "5310000001018", "5310000001025", "5310000001056")
                     Dim Mreza As DataGrid = Clen(pnl, "bGridPrik")
                     For Each Red As Integer In {0, 1}
                         Mreza.CurrentRowIndex = Red
                         Nastan(Mreza, "OnKeyUp")
                     Next
                     Stavki = pnl.TabStavki.Copy()
                 End Sub,
                 Sub(f)
                     If Not TypeOf f Is frmVidiBrisiStav Then Exit Sub
                     Dim pnl = Clen(f, "TabCel").TabPages(0)
                     If Clen(pnl, "txtSifArt").Text = "000101" Then
                         Clen(pnl, "txtTezina").Text = "4"
                         Clen(pnl, "cmdNaKraj").PerformClick()
                     Else
                         Clen(pnl, "cmdBrisi").PerformClick()
                     End If
                 End Sub)
        Assert.Equal({"1 000101 4 160.00", "2 000105 1 95.00"}, Redovi(Stavki, "Rbr", "Sifra_Art", "Tezina", "DokVredn"))
    End Sub

    ''' <summary>
    ''' Tab 3 prices the scanned lines, one per item, with the total; the code nobody knows is
    ''' shown in frmNerascisteni.
    ''' </summary>
    <Fact>
    Public Sub FakturaSoNerascisteni()
        Dim Faktura As DataTable = Nothing
        Dim Suma As String = ""
        Dim Nerascisteni As String() = Nothing
        NovaBaza()
        SoGlavna(Sub(f)
                     Skeniraj(f, "5310000001018", "5310000011017", "2100106012502", "9999999999999")
                     Clen(f, "TabCel").SelectedIndex = 3
                     Dim pnl As pnlFaktura = Clen(f, "pnlFakt")
                     Faktura = pnl.TabFakt.Copy()
                     Suma = pnl.lblSuma.Text
                 End Sub,
                 Sub(f)
                     If TypeOf f Is frmNerascisteni Then
                         Dim Mreza As DataGrid = Clen(Clen(f, "TabCel").TabPages(0), "bGridPrik")
                         Nerascisteni = Redovi(Mreza.DataSource, "Nom", "Tezina")
                     End If
                 End Sub)
        Assert.Equal({"9999999999999 1"}, Nerascisteni)
        Assert.Equal({"000101 13 520.00", "000106 1.25 325.00", " 1 0"}, Redovi(Faktura, "Sifra_Art", "Kolic", "DokVredn"))
        Assert.Equal("845.00", Suma)
    End Sub

    ''' <summary>
    ''' After a start that scanned two items and ended, "k-recover" on tab 0 lists the saved
    ''' files and the chosen one brings the lines back.
    ''' </summary>
    <Fact>
    Public Sub RecoverVrakjaSkeniranaLista()
        NovaBaza()
        SoGlavna(Sub(f) Skeniraj(f, "5310000001025", "5310000011055"))
        NovaBaza()
        Dim Fajl As String = "\wmob\t1" & Tmf.ToggleSuffix & ".xml"
        Dim Fajlovi As String() = Nothing
        Dim Stavki As DataTable = Nothing
        SoGlavna(Sub(f)
                     Clen(Clen(f, "pnlIzborNarac"), "cmdRecover").PerformClick()
                     Stavki = CType(Clen(f, "pnlStavki"), pnlArtStav).TabStavki.Copy()
                 End Sub,
                 Sub(f)
                     If TypeOf f Is frmFileIzbor Then
                         Dim pnl = Clen(f, "TabCel").TabPages(0)
                         Dim Mreza As DataGrid = Clen(pnl, "bGridPrik")
                         Dim Pogled As DataView = CType(Mreza.DataSource, DataTable).DefaultView
                         Fajlovi = Pogled.Cast(Of DataRowView).Select(Function(r) r("ImeFile").ToString()).ToArray()
                         Mreza.CurrentRowIndex = Array.IndexOf(Fajlovi, Fajl)
                         Clen(pnl, "cmdPotvrdiPoPredlog").PerformClick()
                     End If
                 End Sub)
        Assert.All(Fajlovi, Sub(Ime) Assert.True(IO.File.Exists(Ime), Ime))
        Assert.Equal({"000102 1", "000105 20"}, Redovi(Stavki, "Sifra_Art", "Tezina"))
    End Sub

    ''' <summary>
    ''' With packages shown (PrikPaketiZaImaKomerc D), 2 packages typed for a scanned item (000101,
    ''' 12 a package) give 24, and the line's dialog confirmed as it opened keeps them.
    ''' </summary>
    <Fact>
    Public Sub IzmenaStavkaSoPaketiJaCuvaKolicinata()
        Dim Stavki As DataTable = Nothing
        NovaBaza("UPDATE eKonfig SET PrikPaketiZaImaKomerc = 'D';")
        SoGlavna(Sub(f)
                     Dim pnl = Skeniraj(f, "5310000001018")
                     Vnesi(Clen(pnl, "txtPaket"), "2", "OnValidated")
                     Nastan(Clen(pnl, "bGridPrik"), "OnKeyUp")
                     Stavki = pnl.TabStavki.Copy()
                 End Sub,
                 Sub(f)
                     If TypeOf f Is frmVidiBrisiStav Then Clen(Clen(f, "TabCel").TabPages(0), "cmdNaKraj").PerformClick()
                 End Sub)
        Assert.Equal({"000101 24 2"}, Redovi(Stavki, "Sifra_Art", "Tezina", "Paketi"))
    End Sub

    ''' <summary>
    ''' With alternate units shown too, the line's dialog keeps the package box clear of the quantity box.
    ''' </summary>
    <Fact>
    Public Sub IzmenaStavkaSoPaketiIAltKolic()
        Dim Preklopeni As Boolean = True
        NovaBaza("UPDATE eKonfig SET PrikPaketiZaImaKomerc = 'D', Kgr_AltKolic = 'D';")
        SoGlavna(Sub(f) Nastan(Clen(Skeniraj(f, "5310000001018"), "bGridPrik"), "OnKeyUp"),
                 Sub(f)
                     If Not TypeOf f Is frmVidiBrisiStav Then Exit Sub
                     Dim pnl = Clen(f, "TabCel").TabPages(0)
                     Preklopeni = Clen(pnl, "txtPaketi").Bounds.IntersectsWith(Clen(pnl, "txtTezina").Bounds)
                     Clen(pnl, "cmdNaKraj").PerformClick()
                 End Sub)
        Assert.False(Preklopeni)
    End Sub

    ''' <summary>
    ''' With ProvOptZal on: the line's dialog gets the item's stock (000101: 144) and refuses to
    ''' confirm a quantity above it.
    ''' </summary>
    <Theory>
    <InlineData("200", True)>
    <InlineData("100", False)>
    Public Sub IzmenaStavkaProveruvaZaliha(ByVal Kolic As String, ByVal Odbieno As Boolean)
        NovaBaza("UPDATE eKonfig SET ProvOptZal = 'D';")
        Dim Poraki = SoGlavna(Sub(f) Nastan(Clen(Skeniraj(f, "5310000001018"), "bGridPrik"), "OnKeyUp"),
                              Sub(f)
                                  If Not TypeOf f Is frmVidiBrisiStav Then Exit Sub
                                  Dim pnl = Clen(f, "TabCel").TabPages(0)
                                  Clen(pnl, "txtTezina").Text = Kolic
                                  Clen(pnl, "cmdNaKraj").PerformClick()
                              End Sub)
        Assert.True(Odbieno = Poraki.Contains("? Nedozvolena kolicina."), String.Join("|", Poraki))
    End Sub

    ''' <summary>
    ''' The rules a scanned or typed code goes through (pnlArtStav.NapolniPolinja, BazaKatArt): without a
    ''' scale layout a "2" barcode is an in-store weight label, a forbidden item is refused when ProvDozvArt
    ''' is on, an unknown typed code goes under def_art, and with ProvOptZal on a quantity above the stock
    ''' (000101: 144) is refused.
    ''' </summary>
    <Theory>
    <InlineData("barvaga_1_prefix = NULL", "2000106012502", "", "2000106012502 000106 1.25 I")>
    <InlineData("ProvDozvArt = 'D'", "5310000001049", "", "")>
    <InlineData("def_art = '999999'", "#999", "", "#000999 999999 1 ")>
    <InlineData("ProvOptZal = 'D'", "5310000001018", "200", "5310000001018 000101 1 ")>
    <InlineData("ProvOptZal = 'D'", "5310000001018", "100", "5310000001018 000101 100 ")>
    Public Sub PraviliZaSkeniranje(ByVal Postavki As String, ByVal Kod As String, ByVal Kolic As String, ByVal Stavka As String)
        Dim Stavki As DataTable = Nothing
        NovaBaza("UPDATE eKonfig SET " & Postavki & ";")
        SoGlavna(Sub(f)
                     Dim pnl = Skeniraj(f, Kod)
                     If Kolic <> "" Then Vnesi(Clen(pnl, "txtKolic"), Kolic)
                     Stavki = pnl.TabStavki.Copy()
                 End Sub)
        Assert.Equal(If(Stavka = "", {}, {Stavka}), Redovi(Stavki, "Nom", "Sifra_Art", "Tezina", "SpecBarKod"))
    End Sub

    ''' <summary>
    ''' Scale labels by layout type (IfcMer): "V" carries an amount in hundredths, "C" a price with quantity
    ''' 1, any other a quantity in thousandths; the code is taken at Poc_Sifr, Dolz_Sifr long.
    ''' </summary>
    <Theory>
    <InlineData("K", 1.25, 0, False)>
    <InlineData("V", 0, 12.5, True)>
    <InlineData("C", 1, 12.5, False)>
    Public Sub VagaEtiketaPoTip(ByVal Tip As String, ByVal Kolic As Decimal, ByVal Iznos As Decimal, ByVal DaliIznos As Boolean)
        Dim Raspored As New IfcMer.BarVaga With {.BarKonfigAktiven = True, .Prefix = "21", .Poc_Sifr = 3, .Dolz_Sifr = 5,
                                                 .Poc_Tez = 8, .Dolz_Tez = 5, .Tip_Podat = Tip}
        Dim Sifra As String = "", Kol As Decimal, DaliIzn, DaliCena, Prefiks As Boolean, Izn As Decimal
        Assert.True(IfcMer.MerenArtiklLiE_1_FlexN(False, False, Raspored, "2100106012502", Sifra, Kol, DaliIzn, Izn, DaliCena, Prefiks))
        Assert.Equal({"00106", Kolic.ToString(), Iznos.ToString(), DaliIznos.ToString()}, {Sifra, Kol.ToString(), Izn.ToString(), DaliIzn.ToString()})
        Assert.False(IfcMer.MerenArtiklLiE_1_FlexN(False, False, Raspored, "2000106012502", Sifra, Kol, DaliIzn, Izn, DaliCena, Prefiks))
    End Sub

    ''' <summary>
    ''' Konv: empty, DBNull and text that is no number give 0 or ""; numbers come through as given.
    ''' </summary>
    <Theory>
    <InlineData("12.5", 12.5, 12)>
    <InlineData("", 0, 0)>
    <InlineData("abc", 0, 0)>
    <InlineData(Nothing, 0, 0)>
    Public Sub KonvPretvoraTekst(ByVal Tekst As String, ByVal Broj As Decimal, ByVal CelBroj As Integer)
        Assert.Equal(Broj, Konv.TxtVoDec(Tekst))
        Assert.Equal(Broj, Konv.ObjVoDec(If(Tekst, CObj(DBNull.Value))))
        Assert.Equal(CelBroj, Konv.TxtVoInt(Tekst))
        Assert.Equal(If(Tekst, ""), Konv.ObjVoStr(If(Tekst, CObj(DBNull.Value))))
    End Sub
End Class
