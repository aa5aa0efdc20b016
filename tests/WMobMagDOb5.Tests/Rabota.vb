Imports System.Reflection
Imports WMobMagDOb5

''' <summary>
''' The main screen as a user reaches it: Sub Main starts, Cekor runs on frmGlavna once it shows,
''' then the program is left (exit question answered Yes). Other windows go to Odgovor.
''' </summary>
Module Rabota
    Private Const Vid As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    Public Function SoGlavna(ByVal Cekor As Action(Of frmGlavna), Optional ByVal Odgovor As Action(Of Form) = Nothing) As List(Of String)
        Dim Glavna As frmGlavna = Nothing
        Dim Zapocnat As Boolean = False
        Dim Greska As Exception = Nothing
        Dim Poraki = SoProzorci(AddressOf modPrv.Main,
                          Sub(f)
                              If TypeOf f Is frmGlavna Then
                                  Glavna = f
                              ElseIf TypeOf f Is MsgKraj AndAlso Not Zapocnat Then
                                  ' The runner's own close of the main screen is refused; the job runs instead.
                                  Zapocnat = True
                                  f.DialogResult = DialogResult.No
                                  Glavna.BeginInvoke(New MethodInvoker(Sub()
                                                                           Try
                                                                               Cekor(Glavna)
                                                                           Catch ex As Exception
                                                                               Greska = ex
                                                                           End Try
                                                                           Glavna.Close()
                                                                       End Sub))
                              Else
                                  If Odgovor IsNot Nothing Then Odgovor(f)
                                  If TypeOf f Is MsgKraj AndAlso f.DialogResult = DialogResult.None Then f.DialogResult = DialogResult.Yes
                              End If
                          End Sub)
        If Greska IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(Greska).Throw()
        Return Poraki
    End Function

    ''' <summary>A private field or WithEvents member of a screen.</summary>
    Public Function Clen(ByVal Objekt As Object, ByVal Ime As String) As Object
        Dim t As Type = Objekt.GetType()
        Do
            Dim p = t.GetProperty(Ime, Vid Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing Then Return p.GetValue(Objekt)
            Dim f = t.GetField(Ime, Vid Or BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then Return f.GetValue(Objekt)
            t = t.BaseType
        Loop
    End Function

    Public Sub Enter(ByVal Kontrola As Control)
        GetType(Control).GetMethod("OnKeyDown", Vid).Invoke(Kontrola, {New KeyEventArgs(Keys.Enter)})
    End Sub

    ''' <summary>One value from the local database (the program's .sdf).</summary>
    Public Function Lokalno(ByVal Baza As String, ByVal Sql As String) As Object
        Using cn As New SqlServerCe.SqlCeConnection("Data Source=" & Baza)
            cn.Open()
            Dim r = New SqlServerCe.SqlCeCommand With {.Connection = cn, .CommandText = Sql}.ExecuteReader()
            r.Read()
            Lokalno = r(0)
            r.Close()
        End Using
    End Function

    ''' <summary>One value from the central SQL Server stand-in.</summary>
    Public Function Centralno(ByVal Sql As String) As Object
        Using cn As New SqlClient.SqlConnection("Data Source=127.0.0.1," & PortServer() & ";Initial Catalog=wtrgVIN;User ID=wmob;Password=wmob")
            cn.Open()
            Return New SqlClient.SqlCommand(Sql, cn).ExecuteScalar()
        End Using
    End Function

    Public ReadOnly Property PatekaExe As String
        Get
            Return IO.Path.GetDirectoryName(GetType(modPrv).Assembly.Location)
        End Get
    End Property

    Public Function NovaBaza() As String
        Return NovaLokalnaBaza("004_WMobMagDOb5/src/LokalnaBaza.sql", "stubs/eKonfig004.sql", PatekaExe)
    End Function
End Module
