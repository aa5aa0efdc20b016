Imports WMobMagDOb5

''' <summary>
''' Each test starts Sub Main on a fresh local database, drives the main screen in the first
''' callback and handles every window it opens in the second.
''' </summary>
Public Class MeniTest
    ''' <summary>
    ''' Opens the menu as Otvori does and, while it shows, taps the option Kod (as the menu does on a click).
    ''' </summary>
    Private Shared Sub Izberi(ByVal f As frmGlavna, ByVal Kod As String, ByVal Otvori As Action)
        Dim Meni = CType(Clen(Clen(f, "pnlMeni"), "MoeMeni"), ContextMenu)
        Dim Opcija = Meni.MenuItems.Cast(Of MeniMdiOpcija).Single(Function(m) m.KodOpcija = Kod)
        ' Klik starts as Nothing so the lambda below can refer to itself when it unhooks.
        Dim Klik As EventHandler = Nothing
        Klik = Sub(o, e)
                   ' Unhooking on the first Popup means each opening taps exactly one option, and
                   ' a later Izberi call never fires an earlier handler.
                   RemoveHandler Meni.Popup, Klik
                   ' BeginInvoke queues the tap, so it runs only once the menu is showing and
                   ' pumping messages.
                   f.BeginInvoke(New MethodInvoker(Sub()
                                                       Dim Sledac = Clen(Meni, "tracker")
                                                       ' ExecFocusedItem is not public, so it is found with
                                                       ' the NonPublic and Instance flags and called on the
                                                       ' menu's tracker with the menu and the chosen
                                                       ' option.
                                                       Sledac.GetType().GetMethod("ExecFocusedItem", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Sledac, {Meni, Opcija})
                                                   End Sub))
               End Sub
        AddHandler Meni.Popup, Klik
        ' Otvori must make the menu pop up, or the handler never runs and nothing is chosen.
        Otvori()
    End Sub

    ''' <summary>
    ''' The menu tab: "m-konfig" stores the printer settings, "m-ver" shows the version screen,
    ''' "m-snimi" writes the backup copy of the local database.
    ''' </summary>
    <Fact>
    Public Sub MeniPostavkiVerzijaSnimi()
        ' NovaBaza's return value is the local database that Lokalno reads at the end.
        Dim Baza = NovaBaza()
        Dim Kopija = IO.Path.Combine(PatekaExe, "wTrgBckR.sdf")
        ' Deleting the backup first makes the Exists check prove that m-snimi wrote it.
        IO.File.Delete(Kopija)
        Dim Prozorci As New List(Of String)
        Dim Poraki = SoGlavna(Sub(f)
                                  Dim Meni = CType(Clen(f, "pnlMeni"), pnlGlavnoMeni)
                                  ' Selecting tab 8 opens the menu for m-konfig; the other two
                                  ' options reopen it through FokusPrv.
                                  Izberi(f, "m-konfig", Sub() Clen(f, "TabCel").SelectedIndex = 8)
                                  Izberi(f, "m-ver", AddressOf Meni.FokusPrv)
                                  Izberi(f, "m-snimi", AddressOf Meni.FokusPrv)
                              End Sub,
                              Sub(p)
                                  ' Every opened window is recorded, so the check of exactly two
                                  ' names also shows that m-snimi opens none.
                                  Prozorci.Add(p.GetType().Name)
                                  If TypeOf p Is frmKonfig Then
                                      Dim pnl = CType(Clen(p, "pnlTekKonfig"), pnlKonfig)
                                      Clen(pnl, "txtKojP").Text = "P"
                                      Clen(pnl, "txtMakStrana").Text = "D"
                                      Clen(pnl, "txtLibPecat").Text = "2"
                                      ' Confirming stores the three typed values, read back joined
                                      ' with '|' as "P|D|2".
                                      Clen(pnl, "cmdPotvrdi").PerformClick()
                                  ElseIf TypeOf p Is frmVer Then
                                      Clen(Clen(p, "pnlTekVer"), "cmdIzlez").PerformClick()
                                  End If
                              End Sub)
        Assert.Equal({"frmKonfig", "frmVer"}, Prozorci)
        Assert.Equal({": BAZATA E SNIMENA"}, Poraki)
        Assert.Equal({"P|D|2"}, Lokalno(Baza, "SELECT KojP || '|' || MakStrana || '|' || Lib_Pecat FROM eKonfig"))
        Assert.True(IO.File.Exists(Kopija))
    End Sub

    ''' <summary>
    ''' The reprint tab: "k-prepecati" lists the local packing lists; the one chosen goes to PecDok,
    ''' which reads its lines and opens the printer port through CFPrinting (coredll, which can't be had).
    ''' </summary>
    <Fact>
    Public Sub PrepecatiIzbranaLista()
        ' List 901 is marked sent and has one line (000101); list 902 has two lines.
        NovaBaza("INSERT INTO ePakLista VALUES (1, 901, date('now'), 0, 'D'), (1, 902, date('now'), 0, NULL);" &
                "INSERT INTO ePakListaStav VALUES (1, 901, '000101', 2, '', 1, '', 0, NULL), (1, 902, '000102', 3, '', 1, '', 0, NULL), (1, 902, '000103', 1.5, '', 2, '', 0, NULL);")
        Dim Greska As Exception = Nothing
        Dim Naslov As String = ""
        Dim Poraki = SoGlavna(Sub(f)
                                  Clen(f, "TabCel").SelectedIndex = 7
                                  ' Printing throws out of the click, so the exception is kept and
                                  ' checked by type at the end.
                                  Try
                                      CType(Clen(Clen(f, "pnlPrePec"), "cmdPocni"), Button).PerformClick()
                                  Catch ex As Exception
                                      Greska = ex
                                  End Try
                              End Sub,
                              Sub(p)
                                  If TypeOf p Is frmIzberiDok Then
                                      Dim Mreza = CType(Clen(Clen(p, "pnlDok"), "bGridPrik"), DataGrid)
                                      Naslov = Mreza.TableStyles(0).GridColumnStyles(0).HeaderText
                                      ' Row index 1 is the one whose lines must come out as list
                                      ' 901's single 000101.
                                      Mreza.CurrentRowIndex = 1
                                      ' A key-up on the grid takes its current row.
                                      Nastan(Mreza, "OnKeyUp")
                                  End If
                              End Sub)
        ' No message or question appears along the whole path.
        Assert.Empty(Poraki)
        Assert.Equal({"000101"}, PecDok.StavkiSite.Select(Function(s) s.Sifra_Art.Trim))
        Assert.Equal("Org.ed.", Naslov)
        Assert.IsType(Of DllNotFoundException)(Greska)
    End Sub
End Class
