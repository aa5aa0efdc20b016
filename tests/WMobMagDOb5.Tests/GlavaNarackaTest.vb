Imports System.Reflection
Imports WMobMagDOb5

''' <summary>
''' The document header jobs of the main screen's first tab (customer, unit, document type), taking an
''' order or a stock document from the server onto tab 1, the label mode chosen there, discarding the
''' document and leaving the program; each runs from Sub Main against the central stand-in.
''' </summary>
Public Class GlavaNarackaTest
    Private Const Sv As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.DeclaredOnly

    ''' <summary>A screen's field, or a property, by name (its own or its base class's).</summary>
    Private Shared Function Del(ByVal o As Object, ByVal Ime As String) As Object
        Dim t As Type = o.GetType()
        Do Until t.GetProperty(Ime, Sv) IsNot Nothing OrElse t.GetField(Ime, Sv) IsNot Nothing
            t = t.BaseType
        Loop
        If t.GetProperty(Ime, Sv) IsNot Nothing Then Return t.GetProperty(Ime, Sv).GetValue(o, Nothing)
        Return t.GetField(Ime, Sv).GetValue(o)
    End Function

    ''' <summary>Types a value into a field and leaves it (Validated), as a user does.</summary>
    Private Shared Sub Vnesi(ByVal Panel As Object, ByVal Pole As String, ByVal Tekst As String)
        Dim t As TextBox = Del(Panel, Pole)
        t.Text = Tekst
        GetType(Control).GetMethod("OnValidated", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(t, New Object() {EventArgs.Empty})
    End Sub

    Private Shared Sub Pritisni(ByVal Panel As Object, ByVal Kopce As String)
        CType(Del(Panel, Kopce), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' Runs a step on an open screen; each window the step opens is handed to Odgovor, then closed if
    ''' still open. Windows open before the step are left alone. Returns the message boxes' texts.
    ''' </summary>
    Private Shared Function Cekor(ByVal Akcija As Action, Optional ByVal Odgovor As Action(Of Form) = Nothing) As List(Of String)
        Dim Poraki As New List(Of String)
        Dim Videni As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If Not f.Visible OrElse Not Videni.Add(f) Then Continue For
                                   If f.GetType().Name.Contains("MessageBox") Then
                                       Poraki.Add(f.Text & ": " & CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                                   ElseIf TypeOf f Is MsgKraj Then
                                       Poraki.Add(CType(f, MsgKraj).Poraka)
                                   End If
                                   If Odgovor IsNot Nothing Then Odgovor(f)
                                   If Not f.IsDisposed AndAlso f.Visible Then f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
                               Next
                           End Sub
        t.Start()
        Try
            Akcija()
        Finally
            t.Dispose()
        End Try
        Return Poraki
    End Function

    ''' <summary>
    ''' Starts the program with the try settings (changed by Postavki, SQL on eKonfig) and runs Akcija on
    ''' the main screen and its first panel; the question on leaving is answered Yes.
    ''' </summary>
    Private Shared Sub VoGlavna(ByVal Postavki As String, ByVal Akcija As Action(Of frmGlavna, Object))
        Dim PatekaExe As String = IO.Path.GetDirectoryName(GetType(modPrv).Assembly.Location)
        Dim Baza As String = NovaLokalnaBaza("004_WMobMagDOb5/src/LokalnaBaza.sql", "stubs/eKonfig004.sql", PatekaExe)
        If Postavki <> "" Then Sqlite3(Baza, Postavki)
        Dim Greski As New List(Of Exception)
        Dim Poraki = SoProzorci(AddressOf modPrv.Main,
                                Sub(f)
                                    If TypeOf f Is frmGlavna Then
                                        Try
                                            Akcija(CType(f, frmGlavna), Del(f, "pnlIzborNarac"))
                                        Catch ex As Exception
                                            Greski.Add(ex)
                                        End Try
                                    ElseIf TypeOf f Is MsgKraj Then
                                        f.DialogResult = DialogResult.Yes
                                    End If
                                End Sub)
        If Greski.Count > 0 Then Throw New Exception(Greski(0).Message, Greski(0))
        Assert.True(Poraki.Count = 0, String.Join(vbLf, Poraki))
    End Sub

    ''' <summary>
    ''' k-prevz-nar: the order by unit, type and number in frmOeNarBr, then k-natamu. Returns the messages.
    ''' </summary>
    Private Shared Function ZemiNaracka(ByVal Panel As Object, ByVal SifraNar As String, ByVal BrojNar As String) As List(Of String)
        Dim Poraki As New List(Of String)
        Poraki.AddRange(Cekor(Sub() Pritisni(Panel, "cmdZemiNaracka"),
                              Sub(f)
                                  If Not TypeOf f Is frmOeNarBr Then Exit Sub
                                  Dim p = Del(f, "pnlOeNarBroj")
                                  CType(Del(p, "txtSifraNar"), TextBox).Text = SifraNar
                                  CType(Del(p, "txtBrojNar"), TextBox).Text = BrojNar
                                  Poraki.AddRange(Cekor(Sub() Pritisni(p, "cmdBaraj")))
                                  Pritisni(p, "cmdIzlezi")
                              End Sub))
        Return Poraki
    End Function

    ''' <summary>
    ''' On the scan tab, types the milk's barcode and Enter; a question is answered No. Returns the messages.
    ''' </summary>
    Private Shared Function Skeniraj(ByVal g As frmGlavna) As List(Of String)
        CType(Del(g, "TabCel"), TabControl).SelectedIndex = 2
        Dim sken As TextBox = Del(Del(g, "pnlStavki"), "txtFokus")
        sken.Text = "5310000001018"
        Return Cekor(Sub() GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(sken, New Object() {New KeyEventArgs(Keys.Enter)}),
                     Sub(f) f.DialogResult = DialogResult.No)
    End Function

    Private Shared Function Stavki(ByVal g As frmGlavna) As String
        Return String.Join(" ", g.TabelaNar.Rows.Cast(Of DataRow).Select(Function(r) r("Sifra_Art") & "x" & r("Kolic") & "/" & r("Paketi")))
    End Function

    ''' <summary>
    ''' Job 1: the customer typed by code is looked up on the server, its name shown and kept as the
    ''' current customer; the unit and an allowed document type typed in become the current ones.
    ''' </summary>
    <Fact>
    Public Sub GlavaKomintEdinicaTipDok()
        VoGlavna("UPDATE eKonfig SET DaliPovekeOE = 'D', SifNarDozvZaRab = '2, 3';",
                 Sub(g, p)
                     Vnesi(p, "txtKomint", "201")
                     Vnesi(p, "txtTekOE", "2")
                     Vnesi(p, "txtSifraDok", "3")
                     Assert.Equal("000201 Mlekara Bitola 30", g.Sifra_Dob & " " & g.ImeDob & " " & g.Rok_Dobav)
                     Assert.Equal("000201", modPrv.TekKomint)
                     Assert.Equal("2", BazaKonfigCE.TekOpcii.Sifra_OE_Pak)
                     Assert.Equal("3", g.RabotamSoSifraDok)
                 End Sub)
    End Sub

    ''' <summary>
    ''' Part of a name and a space lists the matching customers (the grid under the field); Enter on a
    ''' row takes its code and name.
    ''' </summary>
    <Fact>
    Public Sub KomintPoIme()
        VoGlavna("",
                 Sub(g, p)
                     Dim k As TextBox = Del(p, "txtKomint")
                     k.Text = "mar "
                     Dim Grid As DataGrid = Del(k, "bMojGrid")
                     Assert.Equal(2, CType(Grid.DataSource, DataTable).Rows.Count)
                     Grid.CurrentRowIndex = 1
                     GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Grid, New Object() {New KeyEventArgs(Keys.Enter)})
                     Assert.Equal("000202 Marko Markovski", g.Sifra_Dob & " " & g.ImeDob)
                 End Sub)
    End Sub

    ''' <summary>
    ''' A blocked customer is refused when ProvDozvKomint is D, and a document type outside
    ''' SifNarDozvZaRab goes back to the configured one.
    ''' </summary>
    <Theory>
    <InlineData("txtKomint", "203", "", "Zabrana: Komintentot e zapren.")>
    <InlineData("txtSifraDok", "7", "1", "WMobMagDOb5: Invalid Document Type!!")>
    Public Sub GlavaOdbivaNedozvoleno(ByVal Pole As String, ByVal Vnes As String, ByVal Ostanuva As String, ByVal Poraka As String)
        VoGlavna("UPDATE eKonfig SET ProvDozvKomint = 'D', SifNarDozvZaRab = '2, 3';",
                 Sub(g, p)
                     Assert.Equal({Poraka}, Cekor(Sub() Vnesi(p, Pole, Vnes)))
                     Assert.Equal(Ostanuva, CType(Del(p, Pole), TextBox).Text)
                 End Sub)
    End Sub

    ''' <summary>
    ''' Job 2: the open order 1-2/8 by its number; its lines go to tab 1 and its customer to the header.
    ''' </summary>
    <Fact>
    Public Sub ZemaNarackaPoBroj()
        VoGlavna("",
                 Sub(g, p)
                     Assert.Empty(ZemiNaracka(p, "2", "8"))
                     Assert.Equal("000101x36/3 000105x40/2", Stavki(g))
                     Assert.Equal("000201 Mlekara Bitola 2", g.Sifra_Dob & " " & g.ImeDob & " " & g.Sifra_Nar)
                 End Sub)
    End Sub

    ''' <summary>
    ''' An order already realised, or one that doesn't exist, is not taken.
    ''' </summary>
    <Theory>
    <InlineData("55", "WMobMagDOb5: Narackata e veke realizirana")>
    <InlineData("99", "WMobMagDOb5: Nema takva naracka")>
    Public Sub NeZemaRealiziranaIliNepostoeckaNaracka(ByVal Broj As String, ByVal Poraka As String)
        VoGlavna("",
                 Sub(g, p)
                     Assert.Equal({Poraka}, ZemiNaracka(p, "1", Broj))
                     Assert.Equal(0, g.TabelaNar.Rows.Count)
                     Assert.False(CBool(Del(p, "ImaNaracka")))
                 End Sub)
    End Sub

    ''' <summary>
    ''' Job 2 from the list: with the customer chosen, k-prikazi-naracki lists its open orders of the last
    ''' 7 days (frmSiteNaracki) in the unit typed, or in all units when none is; the chosen one is taken.
    ''' </summary>
    <Theory>
    <InlineData("1")>
    <InlineData("")>
    Public Sub ZemaNarackaOdLista(ByVal OrgEd As String)
        VoGlavna("",
                 Sub(g, p)
                     Vnesi(p, "txtKomint", "201")
                     Dim Lista As New List(Of String)
                     Cekor(Sub() Pritisni(p, "cmdZemiNaracka"),
                           Sub(f)
                               If Not TypeOf f Is frmOeNarBr Then Exit Sub
                               Dim pn = Del(f, "pnlOeNarBroj")
                               CType(Del(pn, "txtOrgEd"), TextBox).Text = OrgEd
                               Cekor(Sub() Pritisni(pn, "cmdPrikaziNaracki"),
                                     Sub(l)
                                         Dim pl = Del(l, "pnlSiteNar")
                                         Lista.AddRange(CType(Del(pl, "dtPrik"), DataTable).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("TipNar"))))
                                         Pritisni(pl, "cmdPotvrdi")
                                     End Sub)
                               Pritisni(pn, "cmdIzlezi")
                           End Sub)
                     Assert.Equal("1-2/8", Lista(0))
                     Assert.Equal("000101x36/3 000105x40/2", Stavki(g))
                     Assert.True(CBool(Del(p, "ImaNaracka")))
                 End Sub)
    End Sub

    ''' <summary>
    ''' Job 3: k-prevz-dok takes the open receipt 1-10/13 by number, or from the list of the customer's
    ''' documents of the last 7 days in all units (frmSiteDok); its lines go to tab 1.
    ''' </summary>
    <Theory>
    <InlineData("1", "13")>
    <InlineData("", "")>
    Public Sub ZemaDokument(ByVal OrgEd As String, ByVal Broj As String)
        VoGlavna("",
                 Sub(g, p)
                     Vnesi(p, "txtKomint", "201")
                     Cekor(Sub() Pritisni(p, "cmdZemiDok"),
                           Sub(f)
                               If Not TypeOf f Is frmOeDokBr Then Exit Sub
                               Dim pd = Del(f, "pnlOeDokBroj")
                               CType(Del(pd, "txtOrgEd"), TextBox).Text = OrgEd
                               CType(Del(pd, "txtSifraDok"), TextBox).Text = "10"
                               CType(Del(pd, "txtBrojDok"), TextBox).Text = Broj
                               If Broj = "" Then
                                   Cekor(Sub() Pritisni(pd, "cmdPrikaziDok"), Sub(l) Pritisni(Del(l, "pnlSiteDok"), "cmdPotvrdi"))
                               Else
                                   Pritisni(pd, "cmdBaraj")
                               End If
                               Pritisni(pd, "cmdIzlezi")
                           End Sub)
                     Assert.Equal("000105x60/3", Stavki(g))
                     Assert.True(CBool(Del(p, "ImaDok")))
                     Assert.Equal("000201 Mlekara Bitola", g.Sifra_Dob & " " & g.ImeDob)
                 End Sub)
    End Sub

    ''' <summary>
    ''' Job 4: the mode chosen on tab 1 decides what scanning an item does: Pras.lab. asks whether to
    ''' print its label, Priem (the default) just adds it.
    ''' </summary>
    <Theory>
    <InlineData("OptPrasLabeli", "Da se pecati etiketa ? ")>
    <InlineData("OptPriem", "")>
    Public Sub NacinNaracka(ByVal Opcija As String, ByVal Prasanje As String)
        VoGlavna("",
                 Sub(g, p)
                     ZemiNaracka(p, "2", "8")
                     CType(Del(g, "TabCel"), TabControl).SelectedIndex = 1
                     CType(Del(Del(g, "pnlNaracki"), Opcija), RadioButton).PerformClick()
                     Assert.Equal(If(Prasanje = "", New String() {}, {Prasanje}), Skeniraj(g))
                     Assert.Equal(1, CType(Del(Del(g, "pnlStavki"), "TabStavki"), DataTable).Rows.Count)
                 End Sub)
    End Sub

    ''' <summary>
    ''' Job 13: k-cmd-brisi asks first; Yes clears the order's lines, the scanned items, the customer and
    ''' the order, No keeps them.
    ''' </summary>
    <Theory>
    <InlineData(DialogResult.Yes, "")>
    <InlineData(DialogResult.No, "000101x36/3 000105x40/2")>
    Public Sub BrisiDokument(ByVal Odgovor As DialogResult, ByVal Ostanuva As String)
        VoGlavna("",
                 Sub(g, p)
                     ZemiNaracka(p, "2", "8")
                     Skeniraj(g)
                     CType(Del(g, "TabCel"), TabControl).SelectedIndex = 0
                     Assert.Equal({"Da se ponistat site"}, Cekor(Sub() Pritisni(p, "cmdBrisiDok"), Sub(f) f.DialogResult = Odgovor))
                     Assert.Equal(Ostanuva, Stavki(g))
                     Assert.Equal(Ostanuva <> "", g.ImaNestoSkenirano)
                     Assert.Equal(Ostanuva <> "", CBool(Del(p, "ImaNaracka")) OrElse g.Sifra_Dob <> "")
                 End Sub)
    End Sub

    ''' <summary>
    ''' Job 17: k-izlez asks first; No keeps the main screen, Yes closes it and Sub Main ends.
    ''' </summary>
    <Theory>
    <InlineData(DialogResult.No, True)>
    <InlineData(DialogResult.Yes, False)>
    Public Sub Izlez(ByVal Odgovor As DialogResult, ByVal OstanuvaOtvoren As Boolean)
        VoGlavna("",
                 Sub(g, p)
                     Assert.Equal({"Izlez od programata?"}, Cekor(Sub() CType(Del(p, "cmdIzlez"), Button).PerformClick(), Sub(f) f.DialogResult = Odgovor))
                     Assert.Equal(OstanuvaOtvoren, g.Visible)
                 End Sub)
    End Sub
End Class
