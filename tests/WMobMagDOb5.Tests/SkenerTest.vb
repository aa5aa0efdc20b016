Imports WMobMagDOb5

Public Class SkenerTest
    ''' <summary>
    ''' The device's reader (eKonfig pocket_pc: P Dalsavan, S Symbol) reads a barcode on the scan
    ''' tab: the item becomes a line there.
    ''' </summary>
    <Theory>
    <InlineData("P")>
    <InlineData("S")>
    Public Sub SkeniranKodStanuvaStavka(ByVal Ured As String)
        NovaBaza("UPDATE eKonfig SET pocket_pc = '" & Ured & "';")
        Dim Stavki As New List(Of String)
        Dim Poraki = SoGlavna(Sub(f)
                                  Clen(f, "TabCel").SelectedIndex = 2
                                  If Ured = "P" Then
                                      CType(Clen(Clen(f.MojBarKodLok, "bBarKodDalsavan"), "Scanner1"), IxroVex.Barcode.Scanner).Scan("5310000001025")
                                  Else
                                      CType(Clen(Clen(f.MojBarKodLok, "bBarKodSymbol"), "MyReader"), Symbol.Barcode.Reader).Scan("5310000001025")
                                  End If
                                  Stavki.AddRange(CType(Clen(f, "pnlStavki"), pnlArtStav).TabStavki.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Nom")) & " " & CStr(r("Sifra_Art"))))
                              End Sub)
        Assert.Empty(Poraki)
        Assert.Equal({"5310000001025 000102"}, Stavki)
    End Sub

    ''' <summary>
    ''' The reader (pocket_pc P, Dalsavan) reads a customer code while the header's customer box has
    ''' focus: the customer is filled as typing the code does (GlavaNarackaTest).
    ''' </summary>
    <Fact>
    Public Sub SkeniranKodStanuvaKomint()
        NovaBaza("UPDATE eKonfig SET pocket_pc = 'P';")
        Dim Komint As String = Nothing
        Dim Poraki = SoGlavna(Sub(f)
                                  CType(Clen(Clen(f, "pnlIzborNarac"), "txtKomint"), Control).Focus()
                                  CType(Clen(Clen(f.MojBarKodLok, "bBarKodDalsavan"), "Scanner1"), IxroVex.Barcode.Scanner).Scan("201")
                                  Komint = f.Sifra_Dob & " " & f.ImeDob & " " & modPrv.TekKomint
                              End Sub)
        Assert.Empty(Poraki)
        Assert.Equal("000201 Mlekara Bitola 000201", Komint)
    End Sub

    ''' <summary>
    ''' IfcBarKodUnv makes the reader of the device Main chose from pocket_pc: Symbol for 3 (MC30)
    ''' and K (MC50), none for X (typed input) and D (iPAQ); the Unitech default goes to USI.dll
    ''' through USICF, which can't be had here.
    ''' </summary>
    <Theory>
    <InlineData("3", "bBarKodSymbol")>
    <InlineData("K", "bBarKodSymbol")>
    <InlineData("X", "")>
    <InlineData("D", "")>
    <InlineData("", "WMobMagDOb5: Sub Main: USI.dll assembly:<unknown assembly> type:<unknown type> member:(null)")>
    Public Sub UredIzbiraCitac(ByVal Ured As String, ByVal Citac As String)
        NovaBaza("UPDATE eKonfig SET pocket_pc = '" & Ured & "';")
        Dim Sozdadeni As String = Nothing
        Dim Poraki = SoGlavna(Sub(f)
                                  Sozdadeni = String.Join(",", {"bBarKodUnitech", "bBarKodDalsavan", "bBarKodSymbol"}.Where(Function(c) Clen(f.MojBarKodLok, c) IsNot Nothing))
                              End Sub)
        Assert.Equal(Citac, If(Sozdadeni, String.Join(vbLf, Poraki)))
    End Sub
End Class
