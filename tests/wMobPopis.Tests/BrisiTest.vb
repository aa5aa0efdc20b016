Imports wMobPopis

Public Class BrisiTest
    ''' <summary>
    ''' "Brisi listi" deletes every list and its lines and keeps the catalogue; "Brisi se" deletes the
    ''' catalogue and barcodes too.
    ''' </summary>
    <Theory>
    <InlineData("m-brisidok", 1)>
    <InlineData("m-brisi", 0)>
    Public Sub BrisiGiBrise(ByVal Kod As String, ByVal OstanatiArtikli As Integer)
        Dim Poraki As List(Of String) = Nothing
        Dim Baza = OdGlavna(2, Kod, Sub(f) CType(Del(Del(f, "pnlBrisi"), "cmdPocni"), Button).PerformClick(), Poraki, DveListi)
        Assert.Empty(Poraki)
        Assert.Equal(0L, Lokalno(Baza, "SELECT COUNT(*) FROM ePopis"))
        Assert.Equal(0L, Lokalno(Baza, "SELECT COUNT(*) FROM ePopListi"))
        Assert.Equal(CLng(OstanatiArtikli), Lokalno(Baza, "SELECT COUNT(*) FROM eKatart"))
        Assert.Equal(CLng(OstanatiArtikli), Lokalno(Baza, "SELECT COUNT(*) FROM eABarKod"))
    End Sub
End Class
