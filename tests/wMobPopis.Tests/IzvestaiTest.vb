Imports wMobPopis

Public Class IzvestaiTest
    ''' <summary>
    ''' The reports tab's "Pregled listi" shows the lists on the device.
    ''' </summary>
    <Fact>
    Public Sub PregledListiGiPokazuvaListite()
        Dim Listi As New List(Of String)
        NovaBaza(DveListi)
        Assert.Empty(SoGlavna(Sub(g) Opcija(g, 3, "m-pdok"),
                              Sub(f)
                                  Dim Tabela = CType(Clen(Clen(f, "pnlDok"), "dsDokStav"), DataSet).Tables(0)
                                  Listi.AddRange(Tabela.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Broj_Lista") & " " & r("Opis"))))
                              End Sub))
        Assert.Equal({"2 Regal B", "1 Regal A"}, Listi)
    End Sub
End Class
