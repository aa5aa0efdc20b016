Imports System.IO
Imports WMobMagDOb5

Public Class EtiketiTest
    ''' <summary>
    ''' A pseudo-terminal pair (socat) stands for the serial label printer: the program writes to
    ''' ttyA, what reaches the printer is read on ttyB.
    ''' </summary>
    Public Class Pecatar
        Implements IDisposable
        Public ReadOnly Port As String
        Private ReadOnly Socat As Process
        Private ReadOnly Primeni As New MemoryStream

        Public Sub New()
            Dim Papka As String = Path.Combine(Path.GetTempPath(), "wmob-pec-" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(Papka)
            Port = Path.Combine(Papka, "ttyA")
            Socat = Process.Start(New ProcessStartInfo("socat", "pty,raw,echo=0,link=" & Port & " pty,raw,echo=0,link=" & Papka & "/ttyB") With {.UseShellExecute = False})
            Do Until File.Exists(Port) AndAlso File.Exists(Papka & "/ttyB")
                Threading.Thread.Sleep(50)
            Loop
            Dim Strim As New FileStream(Papka & "/ttyB", FileMode.Open, FileAccess.Read)
            Dim Citac As New Threading.Thread(Sub()
                                                  Dim b(4095) As Byte
                                                  Try
                                                      Do
                                                          Dim n = Strim.Read(b, 0, b.Length)
                                                          If n <= 0 Then Exit Do
                                                          SyncLock Primeni
                                                              Primeni.Write(b, 0, n)
                                                          End SyncLock
                                                      Loop
                                                  Catch
                                                  End Try
                                              End Sub) With {.IsBackground = True}
            Citac.Start()
        End Sub

        Public Function Procitano() As String
            Threading.Thread.Sleep(300)
            SyncLock Primeni
                Return Text.Encoding.ASCII.GetString(Primeni.ToArray())
            End SyncLock
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If Not Socat.HasExited Then Socat.Kill()
        End Sub
    End Class

    ''' <summary>
    ''' Labels mode on tab 1, an item scanned on tab 2: the shelf label (the shipped layout
    ''' \wIzves\EtiketaBelnotra.xml, the name drawn as an image) goes out on the port KojComPortPec names.
    ''' </summary>
    <Fact>
    Public Sub SkeniranArtiklPecatiEtiketaNaSeriskiPort()
        Using Pec As New Pecatar()
            NovaBaza("UPDATE eKonfig SET KojComPortPec = '" & Pec.Port & "', ImeEtiketa = 'Flex';")
            Dim Poraki = SoGlavna(Sub(f)
                                      Clen(f, "TabCel").SelectedIndex = 1
                                      CType(Clen(Clen(f, "pnlNaracki"), "OptLabeli"), RadioButton).Checked = True
                                      Clen(f, "TabCel").SelectedIndex = 2
                                      Vnesi(Clen(Clen(f, "pnlStavki"), "txtFokus"), "5310000001018")
                                  End Sub)
            Dim Etiketa = Pec.Procitano()
            Assert.Empty(Poraki)
            Assert.StartsWith("! 0 200 200 240 1", Etiketa)
            Assert.Contains(vbLf & "EG 38 32 10 10 ", Etiketa)
            Assert.Contains("B 128  1 2 50 20 120 5310000001018", Etiketa)
            Assert.Contains("(000101)", Etiketa)
            Assert.EndsWith("FORM" & vbLf & "PRINT" & vbLf, Etiketa)
        End Using
    End Sub

    ''' <summary>
    ''' ImeEtiketa MZ320: the shipped template \wIzves\MZ320.Lbl filled in (the price right-aligned to three
    ''' places with its cents, the name split at the last space within 18 characters) goes out as is.
    ''' </summary>
    <Theory>
    <InlineData(7.05, "Kafe mleano 200g", "  7,05 den|Kafe mleano 200g||")>
    <InlineData(123.5, "Sok od portokal svez 1L", "123,50 den|Sok od portokal|svez 1L|")>
    Public Sub MZ320PopolnuvaSablon(ByVal Cena As Decimal, ByVal Ime As String, ByVal Ocekuvano As String)
        Using Pec As New Pecatar()
            Dim Art As New BazaKatartCE.ArtPolinja With {.Sifra_Art = "000105", .ImeArt = Ime, .Cena = Cena, .Nom = "5310000001056"}
            Dim Port As New IO.Ports.SerialPort(Pec.Port, 19200, IO.Ports.Parity.None, 8, IO.Ports.StopBits.One)
            Call New Etiketi("").PecEtikMZ320(Port, Art)
            Assert.Equal(Ocekuvano.Replace("|", vbLf) & "5310000001056 (000105)" & vbLf, Pec.Procitano())
            Assert.False(Port.IsOpen)
        End Using
    End Sub
End Class
