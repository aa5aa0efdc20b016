Imports wMobPopis

Public Class PratiTest
    ''' <summary>
    ''' "Prati": after signing in to the centre, directly or through the web service, the lists not yet
    ''' sent go as a new sheet of the unit's latest count, are marked sent, and the second press
    ''' compacts the local database.
    ''' </summary>
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub PratiNeprateniListiVoPopisot(ByVal PrekuWeb As Boolean)
        Dim Rez As New List(Of String)
        Dim Kopija As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(modPrv).Assembly.Location), "wTrgBck.sdf")
        IO.File.Delete(Kopija)
        Dim Baza = NovaBaza(DveListi)
        Assert.Empty(SoGlavna(Sub(g) Opcija(g, 2, "m-daj-g"),
                              Sub(f)
                                  Dim p = Clen(f, "pnlPrati")
                                  CType(Clen(p, "chkTipPrak"), CheckBox).Checked = PrekuWeb
                                  CType(Clen(p, "txtPwd"), TextBox).Text = "wmob"
                                  CType(Clen(p, "cmdPovrziSe"), Button).PerformClick()
                                  CType(Clen(p, "cmdPocni"), Button).PerformClick()
                                  Rez.AddRange(CType(Clen(p, "dsPopRez"), DataSet).Tables(0).Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray)))
                                  CType(Clen(p, "cmdPocni"), Button).PerformClick()
                              End Sub))
        Dim Broj As String = Assert.Single(Rez).Replace("1 1 D vns.vo lst.", "")
        Assert.Equal({"1|000101|12.5000|W", "2|000103|3.0000|W"}, Centralno("SELECT Rbr, Sifra_art, Popis, TipUred FROM LPopis WHERE IDPopis = 1 AND Broj = " & CInt(Broj) & " ORDER BY Rbr"))
        Assert.Equal("D D", Citaj(Baza, "SELECT group_concat(Prenesen, ' ') FROM ePopis"))
        Assert.True(IO.File.Exists(Kopija))
    End Sub

    ''' <summary>
    ''' A unit with no count on the centre sends nothing and its lists stay unsent.
    ''' </summary>
    <Fact>
    Public Sub BezPopisVoCentralaNePrakja()
        Dim Poraki As List(Of String) = Nothing
        Dim Baza = NovaBaza(DveListi & "UPDATE eBrDok SET Sifra_Oe = 3; UPDATE ePopis SET Sifra_Oe = 3;")
        SoGlavna(Sub(g) Opcija(g, 2, "m-daj-g"),
                 Sub(f)
                     Dim p = Clen(f, "pnlPrati")
                     CType(Clen(p, "txtPwd"), TextBox).Text = "wmob"
                     CType(Clen(p, "cmdPovrziSe"), Button).PerformClick()
                     Poraki = Klikni(p, "cmdPocni")
                 End Sub)
        Assert.Equal({": Nema vakov popis"}, Poraki)
        Assert.Equal("N D", Citaj(Baza, "SELECT group_concat(Prenesen, ' ') FROM ePopis"))
    End Sub
End Class
