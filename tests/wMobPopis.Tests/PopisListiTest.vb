Imports System.Reflection
Imports wMobPopis

''' <summary>
''' The count-list jobs run from the main screen as a user does (typed input where the scanner would
''' read), and the rules they rest on: barcode forms, list numbering, packages and quantities.
''' </summary>
Public Class PopisListiTest
    Private Shared Function Fokus(ByVal Kontrola As Control) As Control
        If Kontrola.Focused Then Return Kontrola
        For Each d As Control In Kontrola.Controls
            Dim f = Fokus(d)
            If f IsNot Nothing Then Return f
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Types each text into the box that has the focus and presses Enter, as the user does; "" only
    ''' presses Enter.
    ''' </summary>
    Private Shared Sub Vnesi(ByVal g As frmGlavna, ByVal ParamArray Teksti() As String)
        For Each t In Teksti
            Dim f = Fokus(g)
            If t <> "" Then f.Text = t
            Kluc(f, Keys.Enter)
        Next
    End Sub

    ''' <summary>Opens the main screen's tab Broj: 0 the header, 1 the items.</summary>
    Private Shared Sub Jazice(ByVal g As frmGlavna, ByVal Broj As Integer)
        CType(Clen(g, "TabCel"), TabControl).SelectedIndex = Broj
        Pumpaj()
    End Sub

    ''' <summary>
    ''' With no open list the header offers list 1 as new; a description and a counted item
    ''' store it with its line; "new list" then goes on with the same open list.
    ''' </summary>
    <Fact>
    Public Sub NovaListaSeZacuvuvaIProdolzuva()
        Dim Baza = NovaBaza()
        Dim Glava As String = "", Ponatamu As String = ""
        Dim Poraki = SoGlavna(Sub(g)
                                  Glava = g.Broj_Lista & " " & g.SostMask.ToString
                                  Dim Opis As Control = Clen(Clen(g, "_pnlGlava"), "_txtIdentifBr")
                                  Opis.Text = "Magacin A"
                                  Znak(Opis, "."c)
                                  Vnesi(g, "101", "3")
                                  CType(Clen(Clen(g, "_pnlGlava"), "_cmdNovaLista"), Button).PerformClick()
                                  Ponatamu = g.Broj_Lista & " " & g.Opis & " " & g.tblStavkitePopListi.Rows(0)("Kolic").ToString
                              End Sub)
        Assert.Empty(Poraki)
        Assert.Equal("1 DefiniranNov", Glava)
        Assert.Equal("1|1|Magacin A|0|N", Citaj(Baza, "SELECT Sifra_Oe, Broj_Lista, Opis, Br_Pec, Prenesen FROM ePopis"))
        Assert.Equal("1|1|000101|3|1", Citaj(Baza, "SELECT Sifra_Oe, Broj_Lista, Sifra_Art, Kolic, Rbr FROM ePopListi"))
        Assert.Equal("1 Magacin A 3", Ponatamu)
    End Sub

    ''' <summary>
    ''' "*" opens the lists; 0 and 1 mark the list under the cursor not sent / sent, and
    ''' choosing one brings its header and lines (a sent list read-only, its lines kept from delete).
    ''' </summary>
    <Fact>
    Public Sub IzberiListaIOznaciPratena()
        Dim Baza = NovaBaza("INSERT INTO ePopis VALUES (1, 5, '2026-01-05', 'Prva', 0, 'D', 1), (1, 6, '2026-01-06', 'Vtora', 0, 'N', 2);" &
                            "INSERT INTO ePopListi VALUES (1, 5, '000101', 9, 1, 1), (1, 6, '000102', 4, 2, 1);")
        Dim Izbrana As String = ""
        Dim Poraki = SoGlavna(Sub(g)
                                  Znak(Clen(Clen(g, "_pnlGlava"), "_txtIdentifBr"), "*"c)
                                  Dim Art As TextBox = Clen(Clen(g, "_pnlStavki"), "_txtBrzArt")
                                  Izbrana = g.Broj_Lista & " " & g.Opis & " " & g.Prenesen & " " & CType(Clen(g, "_TabCel"), TabControl).SelectedIndex &
                                            " " & g.tblStavkitePopListi.Rows(0)("Sifra_Art").ToString & " " & Art.ReadOnly
                                  Dim Stavki As DataGrid = Clen(Clen(g, "_pnlStavki"), "_bGridPrik")
                                  Stavki.CurrentRowIndex = 0
                                  Nastan(Stavki, "OnKeyUp")
                                  CType(Clen(Clen(g, "_pnlStavki"), "_cmdBrisiStav"), Button).PerformClick()
                              End Sub,
                              Sub(f)
                                  If TypeOf f Is frmIzberiDok Then
                                      Dim Lista As DataGrid = Clen(Clen(f, "_pnlDok"), "_bGridPrik")
                                      Lista.CurrentRowIndex = 1
                                      Znak(Lista, "0"c)
                                      Lista.CurrentRowIndex = 0
                                      Znak(Lista, "1"c)
                                      GetType(Control).GetMethod("OnKeyUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Lista, {New KeyEventArgs(Keys.Enter)})
                                  End If
                              End Sub)
        Assert.Empty(Poraki)
        Assert.Equal("5|N;6|D", Citaj(Baza, "SELECT Broj_Lista, Prenesen FROM ePopis ORDER BY Broj_Lista"))
        Assert.Equal("6 Vtora D 1 000102 True", Izbrana)
        Assert.Equal("6|000102", Citaj(Baza, "SELECT Broj_Lista, Sifra_Art FROM ePopListi WHERE Broj_Lista = 6"))
    End Sub

    ''' <summary>
    ''' Items typed by code, by part of the name, by barcode ("*" + barcode) and by an in-store
    ''' weight barcode, a package count; an unknown code is not taken.
    ''' </summary>
    <Fact>
    Public Sub StavkiPoSifraImeIBarKod()
        Dim Baza = NovaBaza()
        Dim Poraki = SoGlavna(Sub(g)
                                  Jazice(g, 1)
                                  Vnesi(g, "101", "3", "*jab", "2", "*5310000001018", "5", "Sok p", "2",
                                        "*2012345012505", "", "999", "4")
                              End Sub)
        Assert.Empty(Poraki)
        Assert.Equal("000101|3|1;000101|2|2;000102|5|3;000102|24|4;012345|1.25|5",
                     Citaj(Baza, "SELECT Sifra_Art, Kolic, Rbr FROM ePopListi ORDER BY Rbr"))
    End Sub

    ''' <summary>
    ''' The delete button or quantity 0 on a middle line removes it, the lines after it move
    ''' up, and the boxes are left blank for the next item, which goes to a new line at the end.
    ''' </summary>
    <Fact>
    Public Sub Kolicina0IBrisiBrisatStavka()
        Dim Baza = NovaBaza()
        Dim Kutii As String = "", Redovi As String = ""
        Dim Poraki = SoGlavna(Sub(g)
                                  Jazice(g, 1)
                                  Vnesi(g, "101", "1", "12345", "2", "101", "3")
                                  Dim p As pnlPopStav = Clen(g, "_pnlStavki")
                                  Dim Lista As DataGrid = Clen(p, "_bGridPrik"), Art = Clen(p, "_txtBrzArt"), Kolic = Clen(p, "_txtKolic")
                                  Lista.CurrentRowIndex = 1
                                  Nastan(Lista, "OnKeyUp")
                                  CType(Clen(p, "_cmdBrisiStav"), Button).PerformClick()
                                  Pumpaj()
                                  Kutii = Art.Text & "|" & Art.OpisPole & "|" & Kolic.Text
                                  Vnesi(g, "102", "4")
                                  Lista.CurrentRowIndex = 1
                                  Nastan(Lista, "OnKeyUp")
                                  Vnesi(g, "", "0")
                                  Kutii &= " " & Art.Text & "|" & Kolic.Text
                                  Vnesi(g, "12345", "5")
                                  Redovi = String.Join(";", p.TabStavki.Rows.Cast(Of DataRow).Select(Function(r) r("Sifra_Art") & "|" & r("Kolic")))
                              End Sub)
        Assert.Empty(Poraki)
        Assert.Equal("||0 |0", Kutii)
        Assert.Equal("000101|1;000102|48;012345|5;|0", Redovi)
        Assert.Equal({"000101|1|1", "000102|48|2", "012345|5|3"},
                     Lokalno(Baza, "SELECT Sifra_Art || '|' || Kolic || '|' || Rbr FROM ePopListi ORDER BY Rbr"))
    End Sub

    ''' <summary>
    ''' The article box cleared on a stored line and confirmed deletes that line, and the one after
    ''' it moves up.
    ''' </summary>
    <Fact>
    Public Sub PraznaSifraBriseStavka()
        Dim Baza = NovaBaza()
        Dim Poraki = SoGlavna(Sub(g)
                                  Jazice(g, 1)
                                  Vnesi(g, "101", "1", "12345", "2")
                                  Dim p As pnlPopStav = Clen(g, "_pnlStavki")
                                  Dim Lista As DataGrid = Clen(p, "_bGridPrik")
                                  Lista.CurrentRowIndex = 0
                                  Nastan(Lista, "OnKeyUp")
                                  Clen(p, "_txtBrzArt").Text = ""
                                  Vnesi(g, "", "")
                              End Sub)
        Assert.Empty(Poraki)
        Assert.Equal({"012345|2|1"}, Lokalno(Baza, "SELECT Sifra_Art || '|' || Kolic || '|' || Rbr FROM ePopListi ORDER BY Rbr"))
    End Sub

    ''' <summary>
    ''' The unit and the last list number are stored; a new list takes the next number.
    ''' </summary>
    <Fact>
    Public Sub OrgEdinicaIBrojNaLista()
        Dim Baza = NovaBaza()
        Dim Ponudeno As Integer
        Dim Poraki = SoGlavna(Sub(g)
                                  Opcija(g, 2, "m-oe-dok")
                                  Jazice(g, 0)
                                  CType(Clen(Clen(g, "_pnlGlava"), "_cmdNovaLista"), Button).PerformClick()
                                  Ponudeno = g.Broj_Lista
                              End Sub,
                              Sub(f)
                                  If TypeOf f Is frmTekOeDok Then
                                      Dim p = Clen(f, "_pnlTekOeDok")
                                      CType(Clen(p, "txtOrgEd"), TextBox).Text = "2"
                                      CType(Clen(p, "txtDok"), TextBox())(0).Text = "40"
                                      CType(Clen(p, "_cmdPotvrdi"), Button).PerformClick()
                                  End If
                              End Sub)
        Assert.Empty(Poraki)
        Assert.Equal("2|40|40", Citaj(Baza, "SELECT Sifra_Oe, Poc_Broj, Broj_Dok FROM eBrDok"))
        Assert.Equal("2", modPrv.TekovnaOrgEd)
        Assert.Equal(41, Ponudeno)
    End Sub

    ''' <summary>
    ''' The settings are stored, and English, once chosen, is the language at the next start.
    ''' </summary>
    <Fact>
    Public Sub PostavkiSeZacuvuvaat()
        Dim Baza = NovaBaza()
        Dim Poraki = SoGlavna(Sub(g) Opcija(g, 2, "m-konfig"),
                              Sub(f)
                                  If TypeOf f Is frmKonfig Then
                                      Dim p = Clen(f, "_pnlTekKonfig")
                                      CType(Clen(p, "txtKojP"), TextBox).Text = "P"
                                      CType(Clen(p, "txtMakStrana"), TextBox).Text = "D"
                                      CType(Clen(p, "_chkKom"), CheckBox).Checked = True
                                      CType(Clen(p, "_chkDaliPakuv"), CheckBox).Checked = False
                                      CType(Clen(p, "_cbKultura"), ComboBox).SelectedIndex = 1
                                      ' Confirming shows the restart notice, a window of its own.
                                      f.BeginInvoke(New MethodInvoker(AddressOf CType(Clen(p, "_cmdPotvrdi"), Button).PerformClick))
                                  End If
                              End Sub)
        Assert.Equal(1, Poraki.Count)
        Assert.Equal("P|D|1|N|EN", Citaj(Baza, "SELECT KojP, MakStrana, Kom, Dali_Pakuv, Jazik FROM eKonfig"))
        SoGlavna(Sub(g)
                 End Sub)
        Assert.Equal("EN", modPrv.Kultura)
    End Sub

    ''' <summary>
    ''' On a Dalsavan or Symbol handheld each scan in the item box brings the item (the first
    ''' one counted in packages of 12), and the counts are stored.
    ''' </summary>
    <Theory>
    <InlineData("P", "_bBarKodDalsavan", "_Scanner1")>
    <InlineData("S", "_bBarKodSymbol", "MyReader")>
    Public Sub SkenerCitaStavka(ByVal Ured As String, ByVal Citac As String, ByVal Skener As String)
        Dim Baza = NovaBaza("UPDATE eKonfig SET pocket_pc = '" & Ured & "';")
        Dim Poraki = SoGlavna(Sub(g)
                                  Jazice(g, 1)
                                  Dim s = Clen(Clen(modPrv.MojBarKod, Citac), Skener)
                                  s.GetType().GetMethod("Scan").Invoke(s, {"5310000001018"})
                                  Pumpaj()
                                  Vnesi(g, "3")
                                  s.GetType().GetMethod("Scan").Invoke(s, {"3870000000017"})
                                  Pumpaj()
                                  Vnesi(g, "2")
                              End Sub)
        Assert.Empty(Poraki)
        Assert.Equal("000102|36;000101|2", Citaj(Baza, "SELECT Sifra_Art, Kolic FROM ePopListi ORDER BY Rbr"))
    End Sub

    ''' <summary>
    ''' On a Unitech handheld the main screen needs USI.dll, which can't be had here: Sub
    ''' Main says so and no main screen opens.
    ''' </summary>
    <Fact>
    Public Sub UnitechBaraUsiDll()
        NovaBaza("UPDATE eKonfig SET pocket_pc = '';")
        Dim Glavna As Boolean = False
        Dim Poraki = SoGlavna(Sub(g) Glavna = True)
        Assert.False(Glavna)
        Assert.Contains(Poraki, Function(p) p.Contains("Sub Main: USI.dll"))
    End Sub

    ''' <summary>
    ''' What a read code becomes in the item box (pnlPopStav.ProcitanKodArt): a barcode in the
    ''' catalogue or the barcode table, one stored as "P" + barcode, an item code, an in-store weight
    ''' barcode ("2", item code, weight in grams) that also fills the quantity; an unknown code is
    ''' refused, or taken as it is when unknown codes are allowed.
    ''' </summary>
    <Theory>
    <InlineData("N", "3870000000017", "000101 0", "")>
    <InlineData("N", "5310000001018", "000102 0", "")>
    <InlineData("N", "5310000009999", "000101 0", "")>
    <InlineData("N", "012345", "012345 0", "")>
    <InlineData("N", "2012345012505", "012345 1.25", "")>
    <InlineData("N", "2999999012505", " 0", "wMobPopis: Artikl so bar-kod 2999999012505 ne postoi")>
    <InlineData("D", "2999999012505", "\\2999999012505 0", "")>
    Public Sub ProcitanKodVoStavka(ByVal Nepoznati As String, ByVal Kod As String, ByVal Stavka As String, ByVal Poraka As String)
        NovaBaza("UPDATE eKonfig SET PrimiNepoznatiSifri = '" & Nepoznati & "';")
        Dim Procitano As String = ""
        Dim Poraki = SoGlavna(Sub(g)
                                  Jazice(g, 1)
                                  Dim p As pnlPopStav = Clen(g, "_pnlStavki")
                                  p.ProcitanKodArt(Kod)
                                  Pumpaj()
                                  Procitano = CType(Clen(p, "_txtBrzArt"), TextBox).Text & " " & CType(Clen(p, "_txtKolic"), TextBox).Text
                              End Sub)
        Assert.Equal(Poraka, String.Join(vbLf, Poraki))
        Assert.Equal(Stavka, Procitano)
    End Sub

    ''' <summary>
    ''' Numbering of a new list: after the highest list kept and after the unit's last number,
    ''' whichever is higher.
    ''' </summary>
    <Theory>
    <InlineData(41, 58)>
    <InlineData(60, 61)>
    Public Sub BrojNaNovaLista(ByVal Cuvana As Integer, ByVal Broj As Integer)
        NovaBaza("UPDATE eBrDok SET Broj_Dok = 57; INSERT INTO ePopis VALUES (1, " & Cuvana & ", '2026-01-05', '', 0, 'D', 1);")
        Dim Ponudeno As Integer
        SoGlavna(Sub(g) Ponudeno = g.Broj_Lista)
        Assert.Equal(Broj, Ponudeno)
    End Sub

    ''' <summary>
    ''' Packages and quantities (Dali_Pakuv D: packages for items packed by more than one, P: always,
    ''' N: never): quantity = packages x pack size; a part package asks for the quantity itself.
    ''' </summary>
    <Theory>
    <InlineData("D", "102", "2", "24")>
    <InlineData("D", "102", "1.5|20", "20")>
    <InlineData("D", "101", "7", "7")>
    <InlineData("N", "102", "7", "7")>
    <InlineData("P", "101", "3|", "3")>
    Public Sub PakuvanjeIKolicina(ByVal DaliPakuv As String, ByVal Artikl As String, ByVal Vnes As String, ByVal Kolic As String)
        Dim Baza = NovaBaza("UPDATE eKonfig SET Dali_Pakuv = '" & DaliPakuv & "';")
        Dim Poraki = SoGlavna(Sub(g)
                                  Jazice(g, 1)
                                  Vnesi(g, Artikl)
                                  Vnesi(g, Vnes.Split("|"c))
                              End Sub)
        Assert.Empty(Poraki)
        Assert.Equal(Kolic, Citaj(Baza, "SELECT Kolic FROM ePopListi"))
    End Sub

    ''' <summary>
    ''' An item without a pack size whose package box is emptied still takes the quantity typed.
    ''' </summary>
    <Fact>
    Public Sub PrazenPaketBezPakuvanje()
        Dim Baza = NovaBaza("UPDATE eKatart SET ImaKomerc = 0 WHERE Sifra_Art = '000101';")
        Dim Redovi As String = ""
        Dim Poraki = SoGlavna(Sub(g)
                                  Jazice(g, 1)
                                  Vnesi(g, "101")
                                  Clen(Clen(g, "_pnlStavki"), "_txtPakuv").Text = ""
                                  Vnesi(g, "5")
                                  Redovi = String.Join(";", g.tblStavkitePopListi.Rows.Cast(Of DataRow).Select(Function(r) r("Sifra_Art") & "|" & r("Kolic")))
                              End Sub)
        Assert.Empty(Poraki)
        Assert.Equal("000101|5;|0", Redovi)
    End Sub
End Class
