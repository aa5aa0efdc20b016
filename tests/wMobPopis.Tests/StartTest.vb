Imports wMobPopis

Public Class StartTest
    ''' <summary>
    ''' Sub Main reads the settings from the local database and opens the main screen on the open
    ''' count list: its number and description in the header, its lines on the items tab, the menu
    ''' tab and the reports tab; texts from the resource file.
    ''' </summary>
    <Fact>
    Public Sub MainCitaPostavkiIOtvoraOtvorenaLista()
        NovaBaza("INSERT INTO ePopis VALUES (1, 7, '2026-01-05', 'Magacin', 0, 'N', 3);" &
                 "INSERT INTO ePopListi VALUES (1, 7, '000101', 4, 3, 1);")
        Dim Jazicinja As New List(Of String), Lista As String = "", Stavki As DataTable = Nothing
        Dim Poraki = SoGlavna(Sub(g)
                                  Jazicinja.AddRange(CType(Clen(g, "TabCel"), TabControl).TabPages.Cast(Of TabPage).Select(Function(t) t.Text))
                                  Lista = g.Broj_Lista & " " & g.Opis
                                  Stavki = g.tblStavkitePopListi
                              End Sub)
        Assert.Empty(Poraki)
        Assert.Equal(modPrv.KoiUredi.BezBKCitac, modPrv.KojUred)
        Assert.Equal("1", modPrv.TekovnaOrgEd)
        Assert.Equal({ResNasi.Daj("krt-pop"), ResNasi.Daj("krt-art"), "File", ResNasi.Daj("i-izvestai")}, Jazicinja)
        Assert.Equal("Popis", Jazicinja(0))
        Assert.Equal("7 Magacin", Lista)
        Assert.Equal("000101 Sok jabolko 4", Stavki.Rows(0)("Sifra_Art") & " " & Stavki.Rows(0)("ImeArt") & " " & Stavki.Rows(0)("Kolic"))
    End Sub

    ''' <summary>
    ''' With the language EN in the settings, the main screen's tabs, a button and a menu option show
    ''' the English texts of resEN, not the keys.
    ''' </summary>
    <Fact>
    Public Sub SoJazikENGlavnaNaAngliski()
        NovaBaza("UPDATE eKonfig SET Jazik = 'EN';")
        Dim Jazicinja As New List(Of String), Kopce As String = "", Opcija As String = ""
        Dim Poraki = SoGlavna(Sub(g)
                                  Dim Tabovi As TabControl = Clen(g, "TabCel")
                                  Jazicinja.AddRange(Tabovi.TabPages.Cast(Of TabPage).Select(Function(t) t.Text))
                                  Kopce = CType(Clen(Clen(g, "_pnlGlava"), "_cmdNovaLista"), Button).Text
                                  Opcija = CType(Clen(Tabovi.TabPages(2), "MoeMeni"), ContextMenu).MenuItems(0).Text
                              End Sub)
        Assert.Empty(Poraki)
        Assert.Equal({"Count", "Items", "File", "Reports"}, Jazicinja)
        Assert.Equal("New list", Kopce)
        Assert.Equal("Save database", Opcija)
    End Sub
End Class
