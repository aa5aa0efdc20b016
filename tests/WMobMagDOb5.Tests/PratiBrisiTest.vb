Imports WMobMagDOb5

Public Class PratiBrisiTest
    Private Const Listi As String =
        "INSERT INTO ePakLista VALUES (1, 901, date('now', '-10 days'), 0, NULL), (1, 902, date('now', '-10 days'), 0, 'D'), (1, 903, date('now'), 0, NULL);" &
        "INSERT INTO ePakListaStav VALUES (1, 901, '000101', 2, '5310000001018', 1, '', 0, NULL), (1, 902, '000102', 1, '', 1, '', 0, NULL)," &
        "(1, 903, '000103', 1.5, '', 1, '', 0, NULL);"

    ''' <summary>
    ''' Tab 5 "k-prati": every list not yet sent goes to the central tables and is marked sent;
    ''' a list already sent is not sent again.
    ''' </summary>
    <Fact>
    Public Sub PratiGiNeprateniteListi()
        Dim Baza = NovaBaza(Listi)
        Dim Pred As Integer = Centralno("SELECT COUNT(*) FROM PakListaStav WHERE Sifra_Art = '000103' AND Kolicina = 1.5").Single
        Dim PredListi As Integer = Centralno("SELECT COUNT(*) FROM PakLista").Single
        Assert.Equal({"? Dokument :", "? Dokument :"}, SoGlavna(Sub(f)
                                                                 Clen(f, "TabCel").SelectedIndex = 5
                                                                 Clen(Clen(f, "pnlPrati"), "cmdPrenesi").PerformClick()
                                                             End Sub))
        Assert.Equal({"0"}, Lokalno(Baza, "SELECT COUNT(*) FROM ePakLista WHERE ePrenesen IS NULL"))
        Assert.Equal({PredListi + 2 & ""}, Centralno("SELECT COUNT(*) FROM PakLista"))
        Assert.Equal({Pred + 1 & ""}, Centralno("SELECT COUNT(*) FROM PakListaStav WHERE Sifra_Art = '000103' AND Kolicina = 1.5"))
    End Sub

    ''' <summary>
    ''' Tab 5 "k-brisi": sent lists older than the days given go, with their lines; lists not yet
    ''' sent and each unit's newest list stay (unit 2's 902 as well, though unit 1's old 902 goes);
    ''' the database is compacted and its copy written.
    ''' </summary>
    <Fact>
    Public Sub BrisiStariPrateniIKompaktira()
        Dim Baza = NovaBaza(Listi & "UPDATE ePakLista SET ePrenesen = 'D' WHERE Broj_Pak = 903;" &
                            "INSERT INTO ePakLista VALUES (2, 902, date('now'), 0, 'D'); INSERT INTO ePakListaStav VALUES (2, 902, '000101', 1, '', 1, '', 0, NULL);")
        Dim Kopija = IO.Path.Combine(PatekaExe, "wTrgBck.sdf")
        IO.File.Delete(Kopija)
        Assert.Empty(SoGlavna(Sub(f)
                                  Clen(f, "TabCel").SelectedIndex = 5
                                  Clen(Clen(f, "pnlPrati"), "cmdBrisiStari").PerformClick()
                              End Sub))
        Assert.Equal({"1 901", "1 903", "2 902"}, Lokalno(Baza, "SELECT Sifra_Oe || ' ' || Broj_Pak FROM ePakLista ORDER BY 1"))
        Assert.Equal({"1 901", "1 903", "2 902"}, Lokalno(Baza, "SELECT Sifra_Oe || ' ' || Broj_Pak FROM ePakListaStav ORDER BY 1"))
        Assert.True(IO.File.Exists(Kopija))
    End Sub
End Class
