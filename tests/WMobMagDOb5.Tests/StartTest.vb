Imports WMobMagDOb5

Public Class StartTest
    ''' <summary>
    ''' Sub Main reads the settings from the local database, asks the server for Konfig.Zaokr_Fra
    ''' and opens the main screen with its nine tabs, texts from the resource file.
    ''' </summary>
    <Fact>
    Public Sub MainCitaPostavkiIOtvoraGlavna()
        NovaBaza()
        Dim Jazicinja As New List(Of String)
        Assert.Empty(SoGlavna(Sub(f) Jazicinja.AddRange(f.Controls.OfType(Of TabControl)().Single().TabPages.Cast(Of TabPage).Select(Function(t) t.Text))))
        Assert.Equal(2, modPrv.ZaokrFra)
        Assert.Equal(modPrv.KoiUredi.BezBKCitac, modPrv.KojUred)
        Assert.Equal("127.0.0.1," & PortServer(), BazaKonfigCE.TekOpcii.IPAdr)
        Assert.Equal(9, Jazicinja.Count)
        Assert.DoesNotContain(Jazicinja, Function(t) t.StartsWith("k-") OrElse t = "")
    End Sub
End Class
