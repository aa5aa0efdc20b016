Imports System.Reflection
Imports wMobPopis

Public Class VerzijaTest
    ''' <summary>
    ''' The version screen's key B, answered "No" (over SQL) and with a password, reads the company's
    ''' name from the centre's Konfig.
    ''' </summary>
    <Fact>
    Public Sub KlucBDavaImePretOdCentrala()
        Dim Poraki As List(Of String) = Nothing
        OdGlavna(2, "m-ver", Sub(f)
                                 Dim Izlez = Del(Del(f, "pnlTekVer"), "cmdIzlez")
                                 Poraki = SoPrasanja(Sub() GetType(Control).GetMethod("OnKeyPress", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Izlez, {New KeyPressEventArgs("B"c)}), "No", "wmob=OK", "OK")
                             End Sub, Nothing)
        Assert.Equal(2, Poraki.Count)
        Assert.EndsWith(": ImePret: Proba Trgovija DOO", Poraki(1))
    End Sub
End Class
