Imports System.IO
Imports WMobMagDOb5

Public Class VerzijaTest
    ''' <summary>
    ''' Tab 6: "k-zemiver" opens the download screen, whose FTP (wininet, which can't be had) ends in
    ''' its message; its exit closes it; the tab's own exit asks and leaves the program.
    ''' </summary>
    <Fact>
    Public Sub ZemiVerzijaIIzlez()
        NovaBaza()
        File.WriteAllText(Path.Combine(PatekaExe, "WebServiceUrl.ini"), "<Postavki><ftpServer>ftp://wmob:wmob@127.0.0.1/wMobVer</ftpServer></Postavki>")
        Dim Poraka As String = ""
        Dim Zatvorena As Boolean
        Dim Poraki = SoGlavna(Sub(f)
                                  Clen(f, "TabCel").SelectedIndex = 6
                                  Clen(Clen(f, "pnlVerzija"), "cmdZemiVer").PerformClick()
                                  Clen(Clen(f, "pnlVerzija"), "cmdIzlez").PerformClick()
                                  Zatvorena = Not f.Visible
                              End Sub,
                              Sub(p)
                                  If TypeOf p Is frmZemiVer Then
                                      Dim pnl = Clen(p, "pnlNovaVer")
                                      Clen(pnl, "cmdZemiVer").PerformClick()
                                      Poraka = Clen(pnl, "txtPoraki").Text
                                      Clen(pnl, "cmdIzlez").PerformClick()
                                  Else
                                      p.DialogResult = DialogResult.Yes
                                  End If
                              End Sub)
        File.Delete(Path.Combine(PatekaExe, "WebServiceUrl.ini"))
        Assert.Equal({"? Izlez od programata?"}, Poraki)
        Assert.StartsWith("Downloading FileList.txt....." & vbCrLf & "Error:", Poraka)
        Assert.True(Zatvorena)
    End Sub

    ''' <summary>
    ''' After the download, the files in \Temp are put in place: each *.sql runs its #BEGIN..#END
    ''' blocks (any case, lines joined) on the local database, skipping the lines outside them; a
    ''' failing block is reported and the next still runs; *.xml go to \wIzves\, the rest beside the exe.
    ''' </summary>
    <Fact>
    Public Sub SqlBlokoviOdTemp()
        Dim Baza = NovaBaza()
        For Each f In Directory.GetFiles("/Temp")
            File.Delete(f)
        Next
        File.WriteAllText("/Temp/nova.sql", String.Join(vbLf, {"#BEGIN", "UPDATE eKonfig", "SET ImeEtiketa = 'MZ320'", "#END", "#begin",
            "INSERT INTO nepostoi VALUES (1)", "#end", "#Begin", "CREATE TABLE eNova (Sifra int)", "#End", "UPDATE eKonfig SET ImeEtiketa = 'nadvor'"}))
        File.WriteAllText("/Temp/NovaEtiketa.xml", "<Etiketa/>")
        File.WriteAllText("/Temp/nova.txt", "x")
        Dim Poraka As String = ""
        Dim Uspeh As Boolean
        SoGlavna(Sub(f)
                     Dim pnl As New pnlZemiVer(f)
                     Uspeh = GetType(pnlZemiVer).GetMethod("KopirajOdTemp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(pnl, Nothing)
                     Poraka = Clen(pnl, "txtPoraki").Text
                 End Sub)
        Assert.True(Uspeh, Poraka)
        Assert.Equal({"MZ320"}, Lokalno(Baza, "SELECT ImeEtiketa FROM eKonfig"))
        Assert.Equal({"0"}, Lokalno(Baza, "SELECT COUNT(*) FROM eNova"))
        Assert.Contains("INSERT INTO nepostoi VALUES (1)ERROR : ", Poraka)
        Assert.True(File.Exists("/wIzves/NovaEtiketa.xml"))
        Assert.True(File.Exists(Path.Combine(PatekaExe, "nova.txt")))
    End Sub
End Class
