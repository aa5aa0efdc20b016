Imports WMobMagDOb5

Public Class StartTest
    ''' <summary>
    ''' Sub Main reads the settings from the local database, asks the server for Konfig.Zaokr_Fra
    ''' and opens the main screen with its nine tabs, texts from the resource file.
    ''' </summary>
    <Fact>
    Public Sub MainCitaPostavkiIOtvoraGlavna()
        Dim PatekaExe As String = IO.Path.GetDirectoryName(GetType(modPrv).Assembly.Location)
        NovaLokalnaBaza("004_WMobMagDOb5/src/LokalnaBaza.sql", "stubs/eKonfig004.sql", PatekaExe)
        Dim Jazicinja As New List(Of String)
        Dim Poraki = SoProzorci(AddressOf modPrv.Main,
                                Sub(f)
                                    If TypeOf f Is frmGlavna Then
                                        Dim tc = f.Controls.OfType(Of TabControl)().Single()
                                        Jazicinja.AddRange(tc.TabPages.Cast(Of TabPage).Select(Function(t) t.Text))
                                    ElseIf TypeOf f Is MsgKraj Then
                                        f.DialogResult = DialogResult.Yes
                                    End If
                                End Sub)
        Assert.True(Poraki.Count = 0, String.Join(vbLf, Poraki))
        Assert.Equal(2, modPrv.ZaokrFra)
        Assert.Equal(modPrv.KoiUredi.BezBKCitac, modPrv.KojUred)
        Assert.Equal("127.0.0.1," & PortServer(), BazaKonfigCE.TekOpcii.IPAdr)
        Assert.Equal(9, Jazicinja.Count)
        Assert.DoesNotContain(Jazicinja, Function(t) t.StartsWith("k-") OrElse t = "")
    End Sub
End Class
