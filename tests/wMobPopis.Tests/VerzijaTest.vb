Imports System.Reflection
Imports wMobPopis

Public Class VerzijaTest
    Private Shared Sub Kluc(ByVal Ekran As Object, ByVal Znak As Char)
        GetType(Control).GetMethod("OnKeyPress", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Del(Ekran, "cmdIzlez"), {New KeyPressEventArgs(Znak)})
    End Sub

    ''' <summary>
    ''' The version screen's key B, with a password, reads the company's name from the centre's
    ''' Konfig through the web service (Yes) or over SQL (No).
    ''' </summary>
    <Theory>
    <InlineData("Yes")>
    <InlineData("No")>
    Public Sub KlucBDavaImePretOdCentrala(ByVal PrekuWeb As String)
        Dim Poraki As List(Of String) = Nothing
        OdGlavna(2, "m-ver", Sub(f) Poraki = SoPrasanja(Sub() Kluc(Del(f, "pnlTekVer"), "B"c), PrekuWeb, "wmob=OK", "OK"), Nothing)
        Assert.Equal(2, Poraki.Count)
        Assert.EndsWith(": ImePret: Proba Trgovija DOO", Poraki(1))
    End Sub

    ''' <summary>
    ''' Key I shows the web service's address, key T (answered Yes) its answer on the test panel.
    ''' </summary>
    <Fact>
    Public Sub KluceviIITPokazuvaatServis()
        Dim Poraki As List(Of String) = Nothing, Test As String = ""
        OdGlavna(2, "m-ver", Sub(f)
                                 Dim p = Del(f, "pnlTekVer")
                                 Poraki = SoPrasanja(Sub()
                                                         Kluc(p, "I"c)
                                                         Kluc(p, "T"c)
                                                     End Sub, "OK", "Yes")
                                 Test = CType(Del(p, "txtTest"), TextBox).Text
                             End Sub, Nothing)
        Assert.EndsWith(": http://127.0.0.1:" & Environment.GetEnvironmentVariable("WMOB_WEB_PORT") & "/wmobsrv/wMobService.asmx", Poraki(0))
        Assert.Contains("Odgovor: wMobService OK", Test)
    End Sub
End Class
