Imports wMobPopis

Public Class SnimiTest
    ''' <summary>
    ''' Menu "Snimi baza" copies the local database beside the program as wTrgBckR.sdf.
    ''' </summary>
    <Fact>
    Public Sub SnimiBazaKopiraBazata()
        Dim Kopija As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(modPrv).Assembly.Location), "wTrgBckR.sdf")
        IO.File.Delete(Kopija)
        Dim Baza = NovaBaza("INSERT INTO ePopis (Sifra_Oe, Broj_Lista, PopisId) VALUES (1, 7, 1);")
        Assert.Equal({": BAZATA E SNIMENA"}, SoGlavna(Sub(g) Opcija(g, 2, "m-snimi")))
        Assert.Equal(IO.File.ReadAllBytes(Baza), IO.File.ReadAllBytes(Kopija))
    End Sub
End Class
