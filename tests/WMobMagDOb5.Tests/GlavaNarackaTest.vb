Imports WMobMagDOb5

''' <summary>
''' The document header jobs of the main screen's first tab (customer, unit, document type), taking an
''' order or a stock document from the server onto tab 1, the label mode chosen there, discarding the
''' document and leaving the program; each runs from Sub Main against the central stand-in.
''' </summary>
Public Class GlavaNarackaTest
    ''' <summary>
    ''' Sub Main with the try settings changed by Postavki (SQL on eKonfig); Akcija runs on the main screen and
    ''' its first panel, the windows it opens go to Odgovor. Returns the messages and questions.
    ''' </summary>
    Private Shared Function VoGlavna(ByVal Postavki As String, ByVal Akcija As Action(Of frmGlavna, Object), Optional ByVal Odgovor As Action(Of Form) = Nothing) As List(Of String)
        NovaBaza(Postavki)
        Return SoGlavna(Sub(g) Akcija(g, Clen(g, "pnlIzborNarac")), Odgovor)
    End Function

    ''' <summary>
    ''' k-prevz-nar's window (frmOeNarBr): the order by type and number, then k-natamu.
    ''' </summary>
    Private Shared Sub Naracka(ByVal f As Form, ByVal SifraNar As String, ByVal BrojNar As String)
        If Not TypeOf f Is frmOeNarBr Then Exit Sub
        Dim p = Clen(f, "pnlOeNarBroj")
        Clen(p, "txtSifraNar").Text = SifraNar
        Clen(p, "txtBrojNar").Text = BrojNar
        Clen(p, "cmdBaraj").PerformClick()
        Clen(p, "cmdIzlezi").PerformClick()
    End Sub

    ''' <summary>
    ''' On the scan tab, types the milk's barcode and Enter.
    ''' </summary>
    Private Shared Sub Skeniraj(ByVal g As frmGlavna)
        Clen(g, "TabCel").SelectedIndex = 2
        Vnesi(Clen(Clen(g, "pnlStavki"), "txtFokus"), "5310000001018")
    End Sub

    Private Shared Function Stavki(ByVal g As frmGlavna) As String
        Return String.Join(" ", g.TabelaNar.Rows.Cast(Of DataRow).Select(Function(r) r("Sifra_Art") & "x" & r("Kolic") & "/" & r("Paketi")))
    End Function

    ''' <summary>
    ''' The customer typed by code is looked up on the server, its name shown and kept as the
    ''' current customer; the unit and an allowed document type typed in become the current ones.
    ''' </summary>
    <Fact>
    Public Sub GlavaKomintEdinicaTipDok()
        Assert.Empty(VoGlavna("UPDATE eKonfig SET DaliPovekeOE = 'D', SifNarDozvZaRab = '2, 3';",
                 Sub(g, p)
                     Vnesi(Clen(p, "txtKomint"), "201", "OnValidated")
                     Vnesi(Clen(p, "txtTekOE"), "2", "OnValidated")
                     Vnesi(Clen(p, "txtSifraDok"), "3", "OnValidated")
                     Assert.Equal("000201 Mlekara Bitola 30", g.Sifra_Dob & " " & g.ImeDob & " " & g.Rok_Dobav)
                     Assert.Equal("000201", modPrv.TekKomint)
                     Assert.Equal("2", BazaKonfigCE.TekOpcii.Sifra_OE_Pak)
                     Assert.Equal("3", g.RabotamSoSifraDok)
                 End Sub))
    End Sub

    ''' <summary>
    ''' Part of a name and a space lists the matching customers (the grid under the field); Enter on a
    ''' row takes its code and name.
    ''' </summary>
    <Fact>
    Public Sub KomintPoIme()
        Assert.Empty(VoGlavna("",
                 Sub(g, p)
                     Dim k As TextBox = Clen(p, "txtKomint")
                     k.Text = "mar "
                     Dim Grid As DataGrid = Clen(k, "bMojGrid")
                     Assert.Equal(2, CType(Grid.DataSource, DataTable).Rows.Count)
                     Grid.CurrentRowIndex = 1
                     Nastan(Grid)
                     Assert.Equal("000202 Marko Markovski", g.Sifra_Dob & " " & g.ImeDob)
                 End Sub))
    End Sub

    ''' <summary>
    ''' A blocked customer is refused when ProvDozvKomint is D, and a document type outside
    ''' SifNarDozvZaRab goes back to the configured one.
    ''' </summary>
    <Theory>
    <InlineData("txtKomint", "203", "", "Zabrana: Komintentot e zapren.")>
    <InlineData("txtSifraDok", "7", "20", "WMobMagDOb5: Invalid Document Type!!")>
    Public Sub GlavaOdbivaNedozvoleno(ByVal Pole As String, ByVal Vnes As String, ByVal Ostanuva As String, ByVal Poraka As String)
        Assert.Equal({Poraka}, VoGlavna("UPDATE eKonfig SET ProvDozvKomint = 'D', SifNarDozvZaRab = '2, 3';",
                 Sub(g, p)
                     Vnesi(Clen(p, Pole), Vnes, "OnValidated")
                     Assert.Equal(Ostanuva, Clen(p, Pole).Text)
                 End Sub))
    End Sub

    ''' <summary>
    ''' The open order 1-2/8 by its number; its lines go to tab 1 and its customer to the header.
    ''' An order already realised, or one that doesn't exist, is not taken.
    ''' </summary>
    <Theory>
    <InlineData("2", "8", "", "000101x36/3 000105x40/2")>
    <InlineData("1", "55", "WMobMagDOb5: Narackata e veke realizirana", "")>
    <InlineData("1", "99", "WMobMagDOb5: Nema takva naracka", "")>
    Public Sub ZemaNarackaPoBroj(ByVal Sifra As String, ByVal Broj As String, ByVal Poraka As String, ByVal Ostanuva As String)
        Assert.Equal(If(Poraka = "", {}, {Poraka}), VoGlavna("",
                 Sub(g, p)
                     Clen(p, "cmdZemiNaracka").PerformClick()
                     Assert.Equal(Ostanuva, Stavki(g))
                     Assert.Equal(Ostanuva <> "", CBool(Clen(p, "ImaNaracka")))
                     If Ostanuva <> "" Then Assert.Equal("000201 Mlekara Bitola 2", g.Sifra_Dob & " " & g.ImeDob & " " & g.Sifra_Nar)
                 End Sub, Sub(f) Naracka(f, Sifra, Broj)))
    End Sub

    ''' <summary>
    ''' From the list: with the customer chosen, k-prikazi-naracki lists its open orders of the last
    ''' 7 days (frmSiteNaracki) in the unit typed, or in all units when none is, and closes the server
    ''' connection it read them with; the chosen one is taken.
    ''' </summary>
    <Theory>
    <InlineData("1")>
    <InlineData("")>
    Public Sub ZemaNarackaOdLista(ByVal OrgEd As String)
        Dim Lista As New List(Of String)
        Dim Otvorena As Boolean = True
        Assert.Empty(VoGlavna("",
                 Sub(g, p)
                     Vnesi(Clen(p, "txtKomint"), "201", "OnValidated")
                     Clen(p, "cmdZemiNaracka").PerformClick()
                     Assert.Equal("1-2/8", Lista(0))
                     Assert.Equal("000101x36/3 000105x40/2", Stavki(g))
                     Assert.True(CBool(Clen(p, "ImaNaracka")))
                 End Sub,
                 Sub(f)
                     If TypeOf f Is frmOeNarBr Then
                         Dim pn = Clen(f, "pnlOeNarBroj")
                         Clen(pn, "txtOrgEd").Text = OrgEd
                         Clen(pn, "cmdPrikaziNaracki").PerformClick()
                         Clen(pn, "cmdIzlezi").PerformClick()
                     ElseIf TypeOf f Is frmSiteNaracki Then
                         Dim pl = Clen(f, "pnlSiteNar")
                         Lista.AddRange(CType(Clen(pl, "dtPrik"), DataTable).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("TipNar"))))
                         Otvorena = UnvSQL.cnPosleden IsNot Nothing
                         Clen(pl, "cmdPotvrdi").PerformClick()
                     End If
                 End Sub))
        Assert.False(Otvorena)
    End Sub

    ''' <summary>
    ''' k-prevz-dok takes the open receipt 1-10/13 by number, or from the list of the customer's
    ''' documents of the last 7 days in all units (frmSiteDok); its lines go to tab 1.
    ''' </summary>
    <Theory>
    <InlineData("1", "13")>
    <InlineData("", "")>
    Public Sub ZemaDokument(ByVal OrgEd As String, ByVal Broj As String)
        Assert.Empty(VoGlavna("",
                 Sub(g, p)
                     Vnesi(Clen(p, "txtKomint"), "201", "OnValidated")
                     Clen(p, "cmdZemiDok").PerformClick()
                     Assert.Equal("000105x60/3", Stavki(g))
                     Assert.True(CBool(Clen(p, "ImaDok")))
                     Assert.Equal("000201 Mlekara Bitola", g.Sifra_Dob & " " & g.ImeDob)
                 End Sub,
                 Sub(f)
                     If TypeOf f Is frmSiteDok Then Clen(Clen(f, "pnlSiteDok"), "cmdPotvrdi").PerformClick()
                     If Not TypeOf f Is frmOeDokBr Then Exit Sub
                     Dim pd = Clen(f, "pnlOeDokBroj")
                     Clen(pd, "txtOrgEd").Text = OrgEd
                     Clen(pd, "txtSifraDok").Text = "10"
                     Clen(pd, "txtBrojDok").Text = Broj
                     Clen(pd, If(Broj = "", "cmdPrikaziDok", "cmdBaraj")).PerformClick()
                     Clen(pd, "cmdIzlezi").PerformClick()
                 End Sub))
    End Sub

    ''' <summary>
    ''' The mode chosen on tab 1 decides what scanning an item does: Pras.lab. asks whether to
    ''' print its label (answered No), Priem (the default) just adds it.
    ''' </summary>
    <Theory>
    <InlineData("OptPrasLabeli", "? Da se pecati etiketa ?")>
    <InlineData("OptPriem", "")>
    Public Sub NacinNaracka(ByVal Opcija As String, ByVal Prasanje As String)
        Assert.Equal(If(Prasanje = "", {}, {Prasanje}), VoGlavna("",
                 Sub(g, p)
                     Clen(p, "cmdZemiNaracka").PerformClick()
                     Clen(g, "TabCel").SelectedIndex = 1
                     Clen(Clen(g, "pnlNaracki"), Opcija).PerformClick()
                     Skeniraj(g)
                     Assert.Equal(1, CType(Clen(Clen(g, "pnlStavki"), "TabStavki"), DataTable).Rows.Count)
                 End Sub, Sub(f) Naracka(f, "2", "8")))
    End Sub

    ''' <summary>
    ''' k-cmd-brisi asks first; Yes clears the order's lines, the scanned items, the customer and
    ''' the order, No keeps them.
    ''' </summary>
    <Theory>
    <InlineData(DialogResult.Yes, "")>
    <InlineData(DialogResult.No, "000101x36/3 000105x40/2")>
    Public Sub BrisiDokument(ByVal Odgovor As DialogResult, ByVal Ostanuva As String)
        Assert.Equal({"? Da se ponistat site"}, VoGlavna("",
                 Sub(g, p)
                     Clen(p, "cmdZemiNaracka").PerformClick()
                     Skeniraj(g)
                     Clen(g, "TabCel").SelectedIndex = 0
                     Clen(p, "cmdBrisiDok").PerformClick()
                     Assert.Equal(Ostanuva, Stavki(g))
                     Assert.Equal(Ostanuva <> "", g.ImaNestoSkenirano)
                     Assert.Equal(Ostanuva <> "", CBool(Clen(p, "ImaNaracka")) OrElse g.Sifra_Dob <> "")
                 End Sub,
                 Sub(f)
                     If TypeOf f Is MsgKraj Then f.DialogResult = Odgovor
                     Naracka(f, "2", "8")
                 End Sub))
    End Sub

    ''' <summary>
    ''' k-izlez asks first; No keeps the main screen, Yes closes it and Sub Main ends.
    ''' </summary>
    <Theory>
    <InlineData(DialogResult.No, True)>
    <InlineData(DialogResult.Yes, False)>
    Public Sub Izlez(ByVal Odgovor As DialogResult, ByVal OstanuvaOtvoren As Boolean)
        Assert.Equal({"? Izlez od programata?"}, VoGlavna("",
                 Sub(g, p)
                     Clen(p, "cmdIzlez").PerformClick()
                     Assert.Equal(OstanuvaOtvoren, g.Visible)
                 End Sub, Sub(f) f.DialogResult = Odgovor))
    End Sub
End Class
