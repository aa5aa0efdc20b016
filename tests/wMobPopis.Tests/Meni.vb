Imports System.Reflection
Imports wMobPopis

''' <summary>
''' The stock count program run as a user runs it: Sub Main on a fresh local database with the try
''' settings, then on the main screen a tab and an option of its menu.
''' </summary>
Public Module Meni
    ''' <summary>
    ''' A field or property (of any access) of one of the program's objects, by its name in the code.
    ''' </summary>
    Public Function Del(ByVal o As Object, ByVal Ime As String) As Object
        Const f As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.DeclaredOnly
        Dim t As Type = o.GetType()
        Do Until t.GetProperty(Ime, f) IsNot Nothing OrElse t.GetField(Ime, f) IsNot Nothing
            t = t.BaseType
        Loop
        If t.GetProperty(Ime, f) IsNot Nothing Then Return t.GetProperty(Ime, f).GetValue(o, Nothing)
        Return t.GetField(Ime, f).GetValue(o)
    End Function

    ''' <summary>
    ''' Presses the button Ime of a screen; returns the message boxes it shows.
    ''' </summary>
    Public Function Klikni(ByVal Ekran As Object, ByVal Ime As String) As List(Of String)
        Return SoProzorci(AddressOf CType(Del(Ekran, Ime), Button).PerformClick)
    End Function

    ''' <summary>
    ''' Runs a step that asks: each window that shows (a message box, an input box) takes the next of
    ''' Odgovori, "Kopce" or "Tekst=Kopce": Tekst typed in its text box, then its button Kopce pressed.
    ''' Returns the captions and texts of the message boxes that showed.
    ''' </summary>
    Public Function SoPrasanja(ByVal Cekor As Action, ByVal ParamArray Odgovori() As String) As List(Of String)
        Dim Red As New Queue(Of String)(Odgovori)
        Dim Videni As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim Poraki As New List(Of String)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If Not f.Visible OrElse Not Videni.Add(f) Then Continue For
                                   Dim Tekst = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                   If Tekst IsNot Nothing Then Poraki.Add(f.Text & ": " & CStr(Tekst.GetValue(f)))
                                   Dim Odgovor = Red.Dequeue().Split("="c)
                                   For Each Pole In f.Controls.OfType(Of TextBox)()
                                       Pole.Text = Odgovor(0)
                                   Next
                                   f.Controls.OfType(Of Button)().Single(Function(k) k.Text.Replace("&", "") = Odgovor.Last()).PerformClick()
                               Next
                           End Sub
        t.Start()
        Try
            Cekor()
        Finally
            t.Dispose()
        End Try
        Return Poraki
    End Function

    ''' <summary>
    ''' Starts the program on a local database made from its schema, the try settings and Podatoci (SQL),
    ''' with the web service stand-in (WMOB_WEB_PORT) in WebServiceUrl.ini beside it as the start does; opens the main screen's tab Jazice and picks its option Kod; the windows the option opens go to
    ''' Odgovor. Returns the local database and, in Poraki, the message boxes that showed.
    ''' </summary>
    Public Function OdGlavna(ByVal Jazice As Integer, ByVal Kod As String, ByVal Odgovor As Action(Of Form), _
                             ByRef Poraki As List(Of String), Optional ByVal Podatoci As String = "") As String
        Dim PatekaExe As String = IO.Path.GetDirectoryName(GetType(modPrv).Assembly.Location)
        Dim Baza As String = NovaLokalnaBaza("005_wMobPopis/src/LokalnaBaza.sql", "stubs/eKonfig005.sql", PatekaExe)
        IO.File.WriteAllText(IO.Path.Combine(PatekaExe, "WebServiceUrl.ini"), "<Konfig><WebServiceUrl>http://127.0.0.1:" & _
                             Environment.GetEnvironmentVariable("WMOB_WEB_PORT") & "/wmobsrv/wMobService.asmx</WebServiceUrl></Konfig>")
        If Podatoci <> "" Then Sqlite3(Baza, Podatoci)
        Dim Vnatre As New List(Of String)
        Poraki = SoProzorci(AddressOf modPrv.Main,
                            Sub(f)
                                If TypeOf f Is frmGlavna Then
                                    Dim Jazicinja = CType(Del(f, "TabCel"), TabControl)
                                    Dim Popup = CType(Del(Jazicinja.TabPages(Jazice), If(Jazice = 2, "MoeMeni", "MoeMeniIzv")), ContextMenu)
                                    ' The tab pops its menu up and waits for a tap on an option: Mono's ContextMenu.Hide ends the wait.
                                    f.BeginInvoke(New MethodInvoker(Sub() GetType(ContextMenu).GetMethod("Hide", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Popup, Nothing)))
                                    Jazicinja.SelectedIndex = Jazice
                                    Dim Opcija = Popup.MenuItems.Cast(Of MeniMdiOpcija).Single(Function(m) m.KodOpcija = Kod)
                                    Vnatre.AddRange(SoProzorci(AddressOf Opcija.PerformClick, Odgovor))
                                ElseIf TypeOf f Is MsgKraj Then
                                    f.DialogResult = DialogResult.Yes
                                End If
                            End Sub)
        Poraki.InsertRange(0, Vnatre)
        Return Baza
    End Function

    ''' <summary>
    ''' The first value the SQL gives on a local database.
    ''' </summary>
    Public Function Lokalno(ByVal Baza As String, ByVal Sql As String) As Object
        Using c As New System.Data.SqlServerCe.SqlCeConnection("Data Source=" & Baza)
            c.Open()
            Dim r = New System.Data.SqlServerCe.SqlCeCommand With {.Connection = c, .CommandText = Sql}.ExecuteReader()
            r.Read()
            Return r(0)
        End Using
    End Function

    ''' <summary>
    ''' The rows the SQL gives on the central stand-in, each as its values joined by spaces.
    ''' </summary>
    Public Function Centralno(ByVal Sql As String) As List(Of String)
        Using c As New SqlClient.SqlConnection("server=127.0.0.1," & PortServer() & ";database=wtrgVIN;user ID=wmob;password=wmob")
            c.Open()
            Dim r = New SqlClient.SqlCommand(Sql, c).ExecuteReader()
            Dim Redovi As New List(Of String)
            While r.Read()
                Redovi.Add(String.Join(" ", Enumerable.Range(0, r.FieldCount).Select(Function(i) r(i).ToString())))
            End While
            Return Redovi
        End Using
    End Function

    ''' <summary>
    ''' Two counted lists of unit 1 (the second already sent) with their lines, and the catalogue's
    ''' first item with a barcode.
    ''' </summary>
    Public Const DveListi As String = _
        "INSERT INTO ePopis VALUES (1, 1, '2024-03-05', 'Regal A', 0, 'N', 1), (1, 2, '2024-03-05', 'Regal B', 0, 'D', 2);" & _
        "INSERT INTO ePopListi VALUES (1, 1, '000101', 12.5, 1, 1), (1, 1, '000103', 3, 1, 2), (1, 2, '000102', 7, 2, 1);" & _
        "INSERT INTO eKatart (Sifra_Art, ImeArt) VALUES ('000101', 'Mleko 1L'); INSERT INTO eABarKod VALUES ('000101', '5310000001018');"
End Module
