Imports System.IO
Imports System.Diagnostics

''' <summary>
''' The surroundings a program starts in, as the README's start makes them: a local database made
''' from the program's schema and its try settings, Konfig.xml beside the exe, and the central
''' SQL Server stand-in that tests/run.sh started (port in WMOB_SQL_PORT).
''' </summary>
Public Module Okolina
    Public ReadOnly Koren As String = NajdiKoren()

    Private Function NajdiKoren() As String
        Dim d As String = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)
        Do Until File.Exists(Path.Combine(d, "WMobSuite.slnx"))
            d = Path.GetDirectoryName(d.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Return d
    End Function

    Public Function PortServer() As String
        Dim p As String = Environment.GetEnvironmentVariable("WMOB_SQL_PORT")
        Return If(String.IsNullOrEmpty(p), "14330", p)
    End Function

    ''' <summary>
    ''' Runs SQL text on an SQLite file with Debian's sqlite3, as the README does.
    ''' </summary>
    Public Sub Sqlite3(ByVal Baza As String, ByVal Sql As String)
        Dim pi As New ProcessStartInfo("sqlite3", """" & Baza & """")
        pi.UseShellExecute = False
        pi.RedirectStandardInput = True
        pi.RedirectStandardError = True
        Using p As Process = Process.Start(pi)
            p.StandardInput.Write(Sql)
            p.StandardInput.Close()
            Dim greska As String = p.StandardError.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New Exception("sqlite3: " & greska)
        End Using
    End Sub

    ''' <summary>
    ''' A fresh local database from the program's schema and its try settings (the port of the
    ''' central stand-in put in), named in Konfig.xml beside the program's exe.
    ''' </summary>
    Public Function NovaLokalnaBaza(ByVal Sema As String, ByVal Postavki As String, ByVal PatekaExe As String) As String
        Dim Baza As String = Path.Combine(Path.GetTempPath(), "wmob-test-" & Guid.NewGuid().ToString("N") & ".sdf")
        Sqlite3(Baza, File.ReadAllText(Path.Combine(Koren, Sema)) & vbLf & _
                File.ReadAllText(Path.Combine(Koren, Postavki)).Replace("PORT", PortServer()))
        File.WriteAllText(Path.Combine(PatekaExe, "Konfig.xml"), "<Konfig><ImeBazaSpec>" & Baza & "</ImeBazaSpec></Konfig>")
        Return Baza
    End Function

    ''' <summary>
    ''' Runs a program's step that opens modal windows. Windows already open are left alone; each
    ''' window the step opens is handed to Odgovor (which may read it, answer it or close it), then
    ''' closed if still open (a question closed so is answered No). With IOtvoreniVoOdgovor, the
    ''' windows an answer opens in turn are handed to Odgovor the same way. Message boxes go to Odgovor
    ''' only with IPoraki. An error in Odgovor is thrown when the step ends. Returns the captions and
    ''' texts of the message boxes that showed.
    ''' </summary>
    Public Function SoProzorci(ByVal Cekor As Action, Optional ByVal Odgovor As Action(Of Form) = Nothing,
                               Optional ByVal IOtvoreniVoOdgovor As Boolean = False, Optional ByVal IPoraki As Boolean = False) As List(Of String)
        Dim Poraki As New List(Of String)
        Dim Videni As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim Greska As Exception = Nothing
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If Not f.Visible OrElse Not Videni.Add(f) Then Continue For
                                   Dim Poraka As Boolean = f.GetType().Name.Contains("MessageBox")
                                   If Poraka Then
                                       Dim Tekst = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                       Poraki.Add(f.Text & ": " & If(Tekst Is Nothing, "", CStr(Tekst.GetValue(f))))
                                   End If
                                   If Odgovor IsNot Nothing AndAlso (IPoraki OrElse Not Poraka) Then
                                       Try
                                           If IOtvoreniVoOdgovor Then Poraki.AddRange(SoProzorci(Sub() Odgovor(f), Odgovor, True)) Else Odgovor(f)
                                       Catch ex As Exception
                                           If Greska Is Nothing Then Greska = ex
                                       End Try
                                   End If
                                   If Not f.IsDisposed AndAlso f.Visible Then f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
                               Next
                           End Sub
        t.Start()
        Try
            Cekor()
        Finally
            t.Dispose()
        End Try
        If Greska IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(Greska).Throw()
        Return Poraki
    End Function

    ''' <summary>A member a screen keeps to itself: a field or property (WithEvents), its own or a base class's.</summary>
    Public Function Clen(ByVal Objekt As Object, ByVal Ime As String) As Object
        Const Vid = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.DeclaredOnly
        Dim t As Type = Objekt.GetType()
        Do
            Dim p = t.GetProperty(Ime, Vid)
            If p IsNot Nothing Then Return p.GetValue(Objekt)
            Dim f = t.GetField(Ime, Vid)
            If f IsNot Nothing Then Return f.GetValue(Objekt)
            t = t.BaseType
        Loop
    End Function

    ''' <summary>
    ''' Raises a control's event through its protected On... method, as the user's input does: OnKeyDown and
    ''' OnKeyUp get the key Kluc (Enter), OnKeyPress the character Znak, any other plain EventArgs.
    ''' </summary>
    Public Sub Nastan(ByVal Kontrola As Control, Optional ByVal Metod As String = "OnKeyDown", Optional ByVal Znak As Char = Nothing,
                      Optional ByVal Kluc As Keys = Keys.Enter)
        Dim Argument As EventArgs = EventArgs.Empty
        If Metod = "OnKeyPress" Then Argument = New KeyPressEventArgs(Znak) Else If Metod.StartsWith("OnKey") Then Argument = New KeyEventArgs(Kluc)
        GetType(Control).GetMethod(Metod, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Kontrola, {Argument})
    End Sub

    ''' <summary>Types Tekst into a box, then Enter (OnKeyDown) or the event Metod names (e.g. OnValidated, leaving it).</summary>
    Public Sub Vnesi(ByVal Kutija As Control, ByVal Tekst As String, Optional ByVal Metod As String = "OnKeyDown")
        Kutija.Text = Tekst
        Nastan(Kutija, Metod)
    End Sub

    ''' <summary>Rows of a query on the central SQL Server stand-in, "value|value" each.</summary>
    Public Function Centralno(ByVal Sql As String) As String()
        Dim Redovi As New List(Of String)
        Using cn As New SqlClient.SqlConnection("Data Source=127.0.0.1," & PortServer() & ";Initial Catalog=wtrgVIN;User ID=wmob;Password=wmob")
            cn.Open()
            Using r = New SqlClient.SqlCommand(Sql, cn).ExecuteReader()
                Do While r.Read()
                    Redovi.Add(String.Join("|", Enumerable.Range(0, r.FieldCount).Select(Function(i) Convert.ToString(r(i), Globalization.CultureInfo.InvariantCulture))))
                Loop
            End Using
        End Using
        Return Redovi.ToArray()
    End Function

    ''' <summary>The first column of a query on a program's local database (its .sdf), row by row.</summary>
    Public Function Lokalno(ByVal Baza As String, ByVal Sql As String) As String()
        Dim Redovi As New List(Of String)
        Using cn As New SqlServerCe.SqlCeConnection("Data Source=" & Baza)
            cn.Open()
            Dim r = New SqlServerCe.SqlCeCommand With {.Connection = cn, .CommandText = Sql}.ExecuteReader()
            Do While r.Read()
                Redovi.Add(Convert.ToString(r(0), Globalization.CultureInfo.InvariantCulture))
            Loop
            r.Close()
        End Using
        Return Redovi.ToArray()
    End Function
End Module
