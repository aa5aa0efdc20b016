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
    ''' Runs a program's step that opens modal windows; each window that shows is handed to
    ''' Odgovor (which may read it, answer it or close it), then closed if still open (a question closed
    ''' so is answered No). Windows already open are left alone, so an answer may run a step of its own.
    ''' Returns the captions and texts of the message boxes that showed.
    ''' </summary>
    Public Function SoProzorci(ByVal Cekor As Action, Optional ByVal Odgovor As Action(Of Form) = Nothing) As List(Of String)
        Dim Poraki As New List(Of String)
        Dim Videni As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If Not f.Visible OrElse Videni.Contains(f) Then Continue For
                                   Videni.Add(f)
                                   If f.GetType().Name.Contains("MessageBox") Then
                                       Dim Tekst = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                       Poraki.Add(f.Text & ": " & If(Tekst Is Nothing, "", CStr(Tekst.GetValue(f))))
                                   ElseIf Odgovor IsNot Nothing Then
                                       Odgovor(f)
                                   End If
                                   If Not f.IsDisposed AndAlso f.Visible Then f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
                               Next
                           End Sub
        t.Start()
        Try
            Cekor()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return Poraki
    End Function
End Module
