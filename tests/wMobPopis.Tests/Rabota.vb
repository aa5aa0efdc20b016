Imports System.Reflection
Imports wMobPopis

''' <summary>
''' The stock count program run as a user runs it: Sub Main on a fresh local database with the try
''' settings and catalogue, then steps on its main screen, typed where the scanner would read.
''' </summary>
Public Module Rabota
    Private Const Skrieno As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>
    ''' Three items, one with its barcode in the catalogue, one packed by 12 with a barcode in the
    ''' barcode table, one with a barcode stored as "P" + barcode.
    ''' </summary>
    Public Const Katalog As String =
        "INSERT INTO eKatart (Sifra_Art, ImeArt, ImaKomerc, Nom) VALUES ('000101', 'Sok jabolko', 1, '3870000000017'), " &
        "('000102', 'Sok portokal', 12, ''), ('012345', 'Sirenje', 1, '');" &
        "INSERT INTO eABarKod VALUES ('000102', '5310000001018'), ('000101', 'P5310000009999');"

    ''' <summary>
    ''' Two counted lists of unit 1 (the second already sent) with their lines.
    ''' </summary>
    Public Const DveListi As String = _
        "INSERT INTO ePopis VALUES (1, 1, '2024-03-05', 'Regal A', 0, 'N', 1), (1, 2, '2024-03-05', 'Regal B', 0, 'D', 2);" & _
        "INSERT INTO ePopListi VALUES (1, 1, '000101', 12.5, 1, 1), (1, 1, '000103', 3, 1, 2), (1, 2, '000102', 7, 2, 1);"

    ''' <summary>
    ''' A fresh local database from the program's schema, the try settings, Katalog and Sql, with the
    ''' web service stand-in (WMOB_WEB_PORT) in WebServiceUrl.ini beside the program as the start does.
    ''' </summary>
    Public Function NovaBaza(Optional ByVal Sql As String = "") As String
        Dim PatekaExe As String = IO.Path.GetDirectoryName(GetType(modPrv).Assembly.Location)
        Dim Baza As String = NovaLokalnaBaza("005_wMobPopis/src/LokalnaBaza.sql", "stubs/eKonfig005.sql", PatekaExe)
        IO.File.WriteAllText(IO.Path.Combine(PatekaExe, "WebServiceUrl.ini"), "<Konfig><WebServiceUrl>http://127.0.0.1:" & _
                             Environment.GetEnvironmentVariable("WMOB_WEB_PORT") & "/wmobsrv/wMobService.asmx</WebServiceUrl></Konfig>")
        Sqlite3(Baza, Katalog & Sql)
        Return Baza
    End Function

    ''' <summary>
    ''' Sub Main starts; Cekor runs on the main screen once it shows (the windows it opens go to
    ''' Odgovor, a question MsgKraj is answered Yes), then the main screen closes. Returns the captions
    ''' and texts of the message boxes that showed.
    ''' </summary>
    Public Function SoGlavna(ByVal Cekor As Action(Of frmGlavna), Optional ByVal Odgovor As Action(Of Form) = Nothing) As List(Of String)
        Return SoProzorci(AddressOf modPrv.Main,
                          Sub(f)
                              If TypeOf f Is frmGlavna Then
                                  Dim Gotovo As Boolean = False
                                  AddHandler f.FormClosing, Sub(s, e) e.Cancel = Not Gotovo
                                  f.BeginInvoke(New MethodInvoker(Sub()
                                                                      Try
                                                                          Pumpaj()
                                                                          Cekor(f)
                                                                      Finally
                                                                          Gotovo = True
                                                                          f.Close()
                                                                      End Try
                                                                  End Sub))
                              ElseIf TypeOf f Is MsgKraj Then
                                  f.DialogResult = DialogResult.Yes
                              ElseIf Odgovor IsNot Nothing Then
                                  Odgovor(f)
                              End If
                          End Sub)
    End Function

    ''' <summary>
    ''' Opens the main screen's tab Jazice (2 the menu, 3 the reports) and picks its option Kod.
    ''' </summary>
    Public Sub Opcija(ByVal g As frmGlavna, ByVal Jazice As Integer, ByVal Kod As String)
        Dim Jazicinja As TabControl = Clen(g, "TabCel")
        Dim Popup As ContextMenu = Clen(Jazicinja.TabPages(Jazice), If(Jazice = 2, "MoeMeni", "MoeMeniIzv"))
        ' The tab pops its menu up and waits for a tap on an option: Mono's ContextMenu.Hide ends the wait.
        g.BeginInvoke(New MethodInvoker(Sub() GetType(ContextMenu).GetMethod("Hide", Skrieno).Invoke(Popup, Nothing)))
        Jazicinja.SelectedIndex = Jazice
        Popup.MenuItems.Cast(Of MeniMdiOpcija).Single(Function(m) m.KodOpcija = Kod).PerformClick()
    End Sub

    ''' <summary>Lets the screen's timers and focus changes run.</summary>
    Public Sub Pumpaj()
        For i = 1 To 5
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Next
    End Sub

    ''' <summary>Presses the key k on a control, as its key-down handlers see it.</summary>
    Public Sub Kluc(ByVal Kontrola As Control, ByVal k As Keys)
        Nastan(Kontrola, Kluc:=k)
        Pumpaj()
    End Sub

    ''' <summary>Types the character c on a control, as its key-press handlers see it.</summary>
    Public Sub Znak(ByVal Kontrola As Control, ByVal c As Char)
        Nastan(Kontrola, "OnKeyPress", c)
        Pumpaj()
    End Sub

    ''' <summary>
    ''' Presses the button Ime of a screen; returns the message boxes it shows.
    ''' </summary>
    Public Function Klikni(ByVal Ekran As Object, ByVal Ime As String) As List(Of String)
        Return SoProzorci(AddressOf CType(Clen(Ekran, Ime), Button).PerformClick)
    End Function

    ''' <summary>
    ''' Runs a step that asks: each window that shows (a message box, an input box) takes the next of
    ''' Odgovori, "Kopce" or "Tekst=Kopce": Tekst typed in its text box, then its button Kopce pressed.
    ''' Returns the captions and texts of the message boxes that showed.
    ''' </summary>
    Public Function SoPrasanja(ByVal Cekor As Action, ByVal ParamArray Odgovori() As String) As List(Of String)
        Dim Red As New Queue(Of String)(Odgovori)
        Return SoProzorci(Cekor, Sub(f)
                                     Dim Odgovor = Red.Dequeue().Split("="c)
                                     For Each Pole In f.Controls.OfType(Of TextBox)()
                                         Pole.Text = Odgovor(0)
                                     Next
                                     f.Controls.OfType(Of Button)().Single(Function(k) k.Text.Replace("&", "") = Odgovor.Last()).PerformClick()
                                 End Sub, IPoraki:=True)
    End Function

    ''' <summary>Rows of a query on the local database, "|" between columns and ";" between rows.</summary>
    Public Function Citaj(ByVal Baza As String, ByVal Sql As String) As String
        Dim pi As New ProcessStartInfo("sqlite3", """" & Baza & """ """ & Sql & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p = Process.Start(pi)
            Return p.StandardOutput.ReadToEnd().Trim().Replace(vbLf, ";")
        End Using
    End Function
End Module
