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
    ''' Starts the program on a local database made from its schema, the try settings and Podatoci (SQL),
    ''' opens the main screen's tab Jazice and picks its option Kod; the windows the option opens go to
    ''' Odgovor. Returns the local database and, in Poraki, the message boxes that showed.
    ''' </summary>
    Public Function OdGlavna(ByVal Jazice As Integer, ByVal Kod As String, ByVal Odgovor As Action(Of Form), _
                             ByRef Poraki As List(Of String), Optional ByVal Podatoci As String = "") As String
        Dim Baza As String = NovaLokalnaBaza("005_wMobPopis/src/LokalnaBaza.sql", "stubs/eKonfig005.sql", _
                                             IO.Path.GetDirectoryName(GetType(modPrv).Assembly.Location))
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
    ''' Two counted lists of unit 1 (the second already sent) with their lines, and the catalogue's
    ''' first item with a barcode.
    ''' </summary>
    Public Const DveListi As String = _
        "INSERT INTO ePopis VALUES (1, 1, '2024-03-05', 'Regal A', 0, 'N', 1), (1, 2, '2024-03-05', 'Regal B', 0, 'D', 2);" & _
        "INSERT INTO ePopListi VALUES (1, 1, '000101', 12.5, 1, 1), (1, 1, '000103', 3, 1, 2), (1, 2, '000102', 7, 2, 1);" & _
        "INSERT INTO eKatart (Sifra_Art, ImeArt) VALUES ('000101', 'Mleko 1L'); INSERT INTO eABarKod VALUES ('000101', '5310000001018');"
End Module
