Imports wMobPopis

Public Class VerzijaTest
    ''' <summary>
    ''' The version screen's key B, with a password, reads the company's name from the centre's
    ''' Konfig through the web service (Yes) or over SQL (No).
    ''' </summary>
    <Theory>
    <InlineData("Yes")>
    <InlineData("No")>
    Public Sub KlucBDavaImePretOdCentrala(ByVal PrekuWeb As String)
        Dim Poraki As List(Of String) = Nothing
        NovaBaza()
        SoGlavna(Sub(g) Opcija(g, 2, "m-ver"), Sub(f) Poraki = SoPrasanja(Sub() Znak(Clen(Clen(f, "pnlTekVer"), "cmdIzlez"), "B"c), PrekuWeb, "wmob=OK", "OK"))
        Assert.Equal(2, Poraki.Count)
        Assert.EndsWith(": ImePret: Proba Trgovija DOO", Poraki(1))
    End Sub

    ''' <summary>
    ''' Key I shows the web service's address, key T (answered Yes) its answer on the test panel.
    ''' </summary>
    <Fact>
    Public Sub KluceviIITPokazuvaatServis()
        Dim Poraki As List(Of String) = Nothing, Test As String = ""
        NovaBaza()
        SoGlavna(Sub(g) Opcija(g, 2, "m-ver"),
                 Sub(f)
                     Dim p = Clen(f, "pnlTekVer")
                     Poraki = SoPrasanja(Sub()
                                             Znak(Clen(p, "cmdIzlez"), "I"c)
                                             Znak(Clen(p, "cmdIzlez"), "T"c)
                                         End Sub, "OK", "Yes")
                     Test = CType(Clen(p, "txtTest"), TextBox).Text
                 End Sub)
        Assert.EndsWith(": http://127.0.0.1:" & Environment.GetEnvironmentVariable("WMOB_WEB_PORT") & "/wmobsrv/wMobService.asmx", Poraki(0))
        Assert.Contains("Odgovor: wMobService OK", Test)
    End Sub
End Class
