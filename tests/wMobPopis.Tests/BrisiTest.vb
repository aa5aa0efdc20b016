Imports wMobPopis

Public Class BrisiTest
    ''' <summary>
    ''' "Brisi listi" deletes every list and its lines and keeps the catalogue; "Brisi se" deletes the
    ''' catalogue and barcodes too.
    ''' </summary>
    <Theory>
    <InlineData("m-brisidok", "0|0|3|2")>
    <InlineData("m-brisi", "0|0|0|0")>
    Public Sub BrisiGiBrise(ByVal Kod As String, ByVal Ostanati As String)
        Dim Baza = NovaBaza(DveListi)
        Assert.Empty(SoGlavna(Sub(g) Opcija(g, 2, Kod), Sub(f) CType(Clen(Clen(f, "pnlBrisi"), "cmdPocni"), Button).PerformClick()))
        Assert.Equal(Ostanati, Citaj(Baza, "SELECT (SELECT COUNT(*) FROM ePopis), (SELECT COUNT(*) FROM ePopListi), " &
                                           "(SELECT COUNT(*) FROM eKatart), (SELECT COUNT(*) FROM eABarKod)"))
    End Sub
End Class
