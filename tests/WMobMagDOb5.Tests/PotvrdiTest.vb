Imports System.Data.SqlClient
Imports System.Reflection
Imports WMobMagDOb5

''' <summary>
''' Jobs 10 and 11 of WMobMagDOb5 run from the main screen as a user does: take an open order of unit 2
''' (try data), type the delivered items where the scanner would read, compare and confirm on tab 4.
''' </summary>
Public Class PotvrdiTest
    Private Const Site As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    Private Shared Function Pole(ByVal o As Object, ByVal Ime As String) As Object
        Dim t As Type = o.GetType()
        Do Until t.GetField(Ime, Site) IsNot Nothing OrElse t.GetField("_" & Ime, Site) IsNot Nothing
            t = t.BaseType
        Loop
        Return If(t.GetField("_" & Ime, Site), t.GetField(Ime, Site)).GetValue(o)
    End Function

    Private Shared Sub Nastan(ByVal Kontrola As Control, ByVal Metod As String, ByVal Arg As EventArgs)
        GetType(Control).GetMethod(Metod, Site).Invoke(Kontrola, {Arg})
    End Sub

    Private Shared Sub Vnesi(ByVal Kontrola As Control, ByVal Tekst As String, ByVal Metod As String)
        Kontrola.Text = Tekst
        Nastan(Kontrola, Metod, If(Metod = "OnKeyDown", New KeyEventArgs(Keys.Enter), EventArgs.Empty))
    End Sub

    ''' <summary>
    ''' Rows of the central stand-in's tables as "value|value".
    ''' </summary>
    Private Shared Function Centralno(ByVal Sql As String) As List(Of String)
        Dim Redovi As New List(Of String)
        Using cn As New SqlConnection("server=127.0.0.1," & PortServer() & ";database=wtrgVIN;user ID=wmob;password=wmob")
            cn.Open()
            Using r = New SqlCommand(Sql, cn).ExecuteReader()
                Do While r.Read()
                    Redovi.Add(String.Join("|", Enumerable.Range(0, r.FieldCount).Select(Function(i) Convert.ToString(r(i), Globalization.CultureInfo.InvariantCulture))))
                Loop
            End Using
        End Using
        Return Redovi
    End Function

    ''' <summary>
    ''' The first column of a query on the local database.
    ''' </summary>
    Private Shared Function Lokalno(ByVal Baza As String, ByVal Sql As String) As List(Of String)
        Dim Redovi As New List(Of String)
        Dim cn As New SqlServerCe.SqlCeConnection("Data Source=" & Baza)
        cn.Open()
        Dim r = New SqlServerCe.SqlCeCommand With {.Connection = cn, .CommandText = Sql}.ExecuteReader()
        Do While r.Read()
            Redovi.Add(Convert.ToString(r(0)))
        Loop
        r.Close()
        cn.Close()
        Return Redovi
    End Function

    ''' <summary>
    ''' From Sub Main: takes order 2-1/Broj, types the document type (when given), types each "barcode=quantity"
    ''' on tab 2, goes on to tab 4 and confirms. Questions are answered Yes (the exit question only at the end),
    ''' the return window is confirmed as offered. Gives what the windows said, and the tab shown at the end.
    ''' </summary>
    Private Shared Function Potvrdi(ByVal Postavki As String, ByVal Broj As Integer, ByVal TipDok As String, ByVal ParamArray Skenirani As String()) As List(Of String)
        Dim PatekaExe As String = IO.Path.GetDirectoryName(GetType(modPrv).Assembly.Location)
        Dim Baza As String = NovaLokalnaBaza("004_WMobMagDOb5/src/LokalnaBaza.sql", "stubs/eKonfig004.sql", PatekaExe)
        If Postavki <> "" Then Sqlite3(Baza, Postavki)
        BazaSiteCE.CmdInicSite()
        Dim Rekoa As New List(Of String)
        Dim Gotovo As Boolean = False
        Dim Greska As Exception = Nothing
        Rekoa.AddRange(SoProzorci(AddressOf modPrv.Main,
            Sub(f)
                If TypeOf f Is frmGlavna Then
                    f.BeginInvoke(New MethodInvoker(
                        Sub()
                            Try
                                Dim tc As TabControl = Pole(f, "TabCel")
                                Dim Izbor = Pole(f, "pnlIzborNarac")
                                CType(Pole(Izbor, "cmdZemiNaracka"), Button).PerformClick()
                                If TipDok <> "" Then Vnesi(Pole(Izbor, "txtSifraDok"), TipDok, "OnValidated")
                                tc.SelectedIndex = 2
                                For Each s In Skenirani
                                    Vnesi(Pole(Pole(f, "pnlStavki"), "txtFokus"), s.Split("="c)(0), "OnKeyDown")
                                    Vnesi(Pole(Pole(f, "pnlStavki"), "txtKolic"), s.Split("="c)(1), "OnValidated")
                                Next
                                tc.SelectedIndex = 3
                                tc.SelectedIndex = 4
                                CType(Pole(Pole(f, "pnlSpor"), "cmdNapred"), Button).PerformClick()
                                Rekoa.Add("tab " & tc.SelectedIndex)
                            Catch ex As Exception
                                Greska = ex
                            End Try
                            Gotovo = True
                            f.Close()
                        End Sub))
                ElseIf TypeOf f Is frmOeNarBr Then
                    f.BeginInvoke(New MethodInvoker(
                        Sub()
                            Dim p = Pole(f, "pnlOeNarBroj")
                            CType(Pole(p, "txtOrgEd"), TextBox).Text = "2"
                            CType(Pole(p, "txtSifraNar"), TextBox).Text = "1"
                            CType(Pole(p, "txtBrojNar"), TextBox).Text = Broj.ToString
                            CType(Pole(p, "cmdBaraj"), Button).PerformClick()
                            CType(Pole(p, "cmdIzlezi"), Button).PerformClick()
                        End Sub))
                ElseIf TypeOf f Is frmDokPovrat Then
                    Dim Povrat As DataTable = CType(f, frmDokPovrat).TabelaPovrat
                    Rekoa.Add("vrati " & String.Join(" ", Povrat.Rows.Cast(Of DataRow).Select(Function(r) r("Sifra_Art") & "=" & r("Kolic"))))
                    CType(Pole(Pole(f, "pnlPovr"), "cmdNapred"), Button).PerformClick()
                ElseIf TypeOf f Is MsgKraj Then
                    Dim m As MsgKraj = f
                    Rekoa.Add(m.Poraka & " " & m.Poraka2)
                    m.DialogResult = If(Gotovo OrElse Not m.Poraka.StartsWith("Izlez"), DialogResult.Yes, DialogResult.No)
                End If
            End Sub))
        If Greska IsNot Nothing Then Throw New Exception(String.Join(vbLf, Rekoa) & Greska.ToString, Greska)
        Rekoa.Add(Baza)
        Return Rekoa
    End Function

    ''' <summary>
    ''' Job 10, document (NarIliDokr DOK, AzServer D): the packing list is kept locally and marked sent, saved
    ''' centrally, the delivery document of type 20 is posted with its lines and the order is realised; the
    ''' print step then reaches the serial port, which has no coredll here, and says so.
    ''' </summary>
    <Fact>
    Public Sub PotvrdiDokumentOdGlavna()
        Dim Rekoa = Potvrdi("", 1, "20", "5310000001018=12", "5310000001025=10")
        Dim Dok = Rekoa.Single(Function(s) s.StartsWith("Dokument")).Split("/"c)(1).Trim
        Assert.Contains("tab 0", Rekoa)
        Assert.Contains(Rekoa, Function(s) s.Contains("coredll"))
        Assert.Equal({"000101|-12.0000", "000102|-10.0000"}, Centralno("SELECT S.Sifra_Art, S.Kolic FROM Stavr S JOIN Dokr D ON D.DokrID = S.DokrID " &
            "WHERE D.Sifra_Oe = 1 AND D.Sifra_Dok = 20 AND D.Broj_Dok = " & Dok & " AND D.Sifra_Kup = '000202' ORDER BY S.RBr"))
        Assert.Equal({"D", "D"}, Centralno("SELECT Realiziran FROM StaNaracki WHERE NarID = 2"))
        Assert.Equal({"D"}, Lokalno(Rekoa.Last, "SELECT ePrenesen FROM ePakLista"))
    End Sub

    ''' <summary>
    ''' Job 10, order (NarIliDokr NAR): the delivery is posted as a new order of type Sifra_Nar_Vo_Nar with the
    ''' taken order's reference and the delivered lines; the local packing list is marked sent.
    ''' </summary>
    <Fact>
    Public Sub PotvrdiNarackaOdGlavna()
        Dim Rekoa = Potvrdi("UPDATE eKonfig SET NarIliDokr = 'NAR';", 2, "", "5310000001018=5", "5310000001025=4")
        Dim Nar = Rekoa.Single(Function(s) s.StartsWith("Naracka")).Split("/"c)(1).Trim
        Assert.Contains("tab 0", Rekoa)
        Assert.Equal({"000101|5.0000", "000102|4.0000"}, Centralno("SELECT L.Sifra_Art, L.Kolic FROM StaNaracki L JOIN Naracki N ON N.NarID = L.NarID " &
            "WHERE N.Sifra_Oe = 1 AND N.Sifra_Nar = 1 AND N.Broj_Nar = " & Nar & " AND N.Sifra_Kup = '000202' ORDER BY L.RBr"))
        Assert.Equal({"D"}, Lokalno(Rekoa.Last, "SELECT ePrenesen FROM ePakLista"))
    End Sub

    ''' <summary>
    ''' Job 11: what is delivered above the order (milk 12 of 10) is offered for return on confirmation; with
    ''' DokSamoSoNarac the over-delivery goes back as an order of type TipNarPovrat (2), and the confirmed
    ''' return as a document of type TipDokPovrat (30).
    ''' </summary>
    <Fact>
    Public Sub VratiPovekeIsporacanoOdGlavna()
        Dim Rekoa = Potvrdi("UPDATE eKonfig SET DokSamoSoNarac = 'D';", 3, "20", "5310000001018=12", "5310000001025=5")
        Assert.Contains("vrati 000101=-2", Rekoa)
        Dim Nar = Rekoa.Single(Function(s) s.StartsWith("Naracka")).Split("/"c)(1).Trim
        Dim Dok = Rekoa.Where(Function(s) s.StartsWith("Dokument")).Select(Function(s) s.Split("/"c)(1).Trim)
        Assert.Equal({"000101|2.0000"}, Centralno("SELECT L.Sifra_Art, L.Kolic FROM StaNaracki L JOIN Naracki N ON N.NarID = L.NarID " &
            "WHERE N.Sifra_Oe = 1 AND N.Sifra_Nar = 2 AND N.Broj_Nar = " & Nar))
        Assert.Equal({"000101|-2.0000"}, Centralno("SELECT S.Sifra_Art, S.Kolic FROM Stavr S JOIN Dokr D ON D.DokrID = S.DokrID " &
            "WHERE D.Sifra_Oe = 1 AND D.Sifra_Dok = 30 AND D.Broj_Dok = " & Dok.Last))
    End Sub
End Class
