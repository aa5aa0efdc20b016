Imports wMobPopis

Public Class PrevzemiTest
    ''' <summary>
    ''' "Prevzemi" brings the centre's items (with the unit's prices) and their barcodes into the local
    ''' database, directly or through the web service: all of them with 0 days (old barcodes deleted
    ''' first on the direct path), only those changed in the last days otherwise, only the active ones
    ''' when "Aktiv." is ticked.
    ''' </summary>
    <Theory>
    <InlineData(False, "0", False, "000101 52 000102 33 000103 45.75 000104 62 000105 135 000106 350 012345", "2800000001013 5310000001018 5310000001025 5310000001049 5310000001056")>
    <InlineData(False, "7", False, "000101  000102  000105 135 012345", "5310000001018 5310000001056 P5310000009999")>
    <InlineData(False, "0", True, "000101 52 000102 33 000103 45.75 000105 135 000106 350 012345", "2800000001013 5310000001018 5310000001025 5310000001056")>
    <InlineData(True, "7", False, "000101  000102  000105 135 012345", "5310000001018 5310000001056 P5310000009999")>
    Public Sub PrevzemiArtikliIBarKodovi(ByVal PrekuWeb As Boolean, ByVal Dena As String, ByVal Aktivni As Boolean, ByVal Artikli As String, ByVal BarKodovi As String)
        Dim Poraki As List(Of String) = Nothing
        Dim Baza = NovaBaza(DveListi)
        SoGlavna(Sub(g) Opcija(g, 2, "m-zem"),
                 Sub(f)
                     Dim p = Clen(f, "pnlZemi")
                     CType(Clen(p, "chkTipPrevz"), CheckBox).Checked = PrekuWeb
                     CType(Clen(p, "txtPwd"), TextBox).Text = "wmob"
                     CType(Clen(p, "txtKolkuDena"), TextBox).Text = Dena
                     CType(Clen(p, "chAktiven"), CheckBox).Checked = Aktivni
                     Poraki = Klikni(p, "cmdPocni")
                 End Sub)
        Assert.Empty(Poraki)
        Assert.Equal(Artikli, Citaj(Baza, "SELECT group_concat(Sifra_Art || ' ' || COALESCE(MalCena, ''), ' ') FROM (SELECT * FROM eKatart ORDER BY Sifra_Art)"))
        Assert.Equal(BarKodovi, Citaj(Baza, "SELECT group_concat(Nom, ' ') FROM (SELECT Nom FROM eABarKod ORDER BY Nom)"))
    End Sub

    ''' <summary>
    ''' A full direct download whose barcodes can't be fetched (the centre's barcode table is renamed
    ''' away meanwhile) says so and keeps the local barcodes.
    ''' </summary>
    <Fact>
    Public Sub NeuspesniBarKodoviOstanuvaatLokalnite()
        Dim Poraki As List(Of String) = Nothing
        Dim Baza = NovaBaza()
        Centralno("ALTER TABLE ABarKod RENAME TO PrevzemiTestABarKod")
        Try
            SoGlavna(Sub(g) Opcija(g, 2, "m-zem"),
                     Sub(f)
                         Dim p = Clen(f, "pnlZemi")
                         CType(Clen(p, "chkTipPrevz"), CheckBox).Checked = False
                         CType(Clen(p, "txtPwd"), TextBox).Text = "wmob"
                         CType(Clen(p, "txtKolkuDena"), TextBox).Text = "0"
                         Poraki = Klikni(p, "cmdPocni")
                     End Sub)
        Finally
            Centralno("ALTER TABLE PrevzemiTestABarKod RENAME TO ABarKod")
        End Try
        Assert.NotEmpty(Poraki)
        Assert.Equal("5310000001018 P5310000009999", Citaj(Baza, "SELECT group_concat(Nom, ' ') FROM (SELECT Nom FROM eABarKod ORDER BY Nom)"))
    End Sub
End Class
