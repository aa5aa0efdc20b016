' Reads and writes a one-row configuration table in a local SQL Server Compact database through
' the shared connection cn, and exposes its values through shared fields and helpers. ZemiStr
' reads the first row into a KonfigPolinja through DodeliPolinja and caches it in TekOpcii. ZemiIP
' and ZemiPrn call ZemiStr again on every use rather than reading that cache.
' ZemiNekoePolePoImeAkoGoIma fetches one column by name and returns an empty string when the row
' or the column is absent. ZacuvajKonfig inserts three columns and IzmeniKonfig updates the same
' three; cn must be open before any of these run.
Option Explicit On
Imports System.Data.SqlServerCe


Public Class BazaKonfigCE

    Public Shared ImeTabelaVoDataSet As String = "eKonfig"
    ''' <summary>
    ''' Set only by a successful ZemiStr; until then it holds the structure's default values.
    ''' </summary>
    Public Shared TekOpcii As KonfigPolinja

    Public Shared KolkuBrz_Kom As Integer = 2
    Public Shared KolkuBrz_Art As Integer = 2


    ''' <summary>
    ''' Starts as "D"; ProcitajDaliSerBr can only switch it to "N", never back.
    ''' </summary>
    Public Shared PrasSerBr As String = "D"
    Public Shared NaracSoDokr As String = "N"

    Shared Sub ProcitajDaliSerBr()
        ' A missing pras_ser_br column or a failed read yields "", so the default "D" is kept.
        Dim Vred As String = ZemiNekoePolePoImeAkoGoIma("pras_ser_br")
        If Vred = "N" Then WMobMagDOb5.BazaKonfigCE.PrasSerBr = "N"
    End Sub

    Public Structure KonfigPolinja
        Public KojP As String
        Public MakStrana As String
        Public IPAdr As String
        Public ImeBaza As String
        Public LibPecat As String

        Public PecKade As String
        Public AzServer As String

        Public Sifra_OE_Pak As String
        Public Mesto_Pak As String

        'Nardnacka i Dokrznica
        Public Sifra_Dok_Vo_Dokr As Integer
        Public Sifra_Nar_Vo_Nar As Integer
    End Structure

    ''' <summary>
    ''' Returns True only when the table has at least one row and every column was read; only the
    ''' first row is used. On any exception it shows a message and returns False, and KonfigSite may
    ''' already be partly filled, because DodeliPolinja assigns fields in order.
    ''' </summary>
    Public Shared Function ZemiStr(ByRef KonfigSite As KonfigPolinja) As Boolean
        Dim cmdSqlCe1 As SqlCeCommand
        Dim SqlREad As SqlCeDataReader = Nothing
        Dim ImaStr As Boolean = False
        cmdSqlCe1 = New SqlCeCommand

        Try
            With cmdSqlCe1
                .Connection = cn
                .CommandType = CommandType.Text
                .CommandText = "Select KojP, MakStrana, IPAdr, ImeBaza, Lib_Pecat, PecKade, AzServer, Sifra_Oe_Pak, Mesto_Pak, Sifra_Dok_Vo_Dokr, Sifra_Nar_Vo_Nar From eKonfig "
                .Parameters.Clear()
            End With
            SqlREad = cmdSqlCe1.ExecuteReader()
            If (SqlREad.Read() = False) Then
                ImaStr = False
            Else
                ' DA postoi rekord vo bazata na konfig 
                DodeliPolinja(KonfigSite, SqlREad)
                ' KonfigPolinja is a structure, so this stores a copy; later changes to the
                ' caller's variable do not reach TekOpcii.
                TekOpcii = KonfigSite
                ImaStr = True
            End If
            SqlREad.Close()
        Catch exp As Exception
            If SqlREad IsNot Nothing Then SqlREad.Close()
            ImaStr = False
            MessageBox.Show(exp.GetBaseException().ToString() & " " & exp.Message)
        End Try
        cmdSqlCe1.Dispose()
        Return ImaStr
    End Function

    ''' <summary>
    ''' KojP, MakStrana and Lib_Pecat are stored untrimmed here; ZemiPrn trims them when it reads
    ''' them.
    ''' </summary>
    Private Shared Sub DodeliPolinja(ByRef KonfigSite As KonfigPolinja, ByVal SqlRead As SqlCeDataReader)
        KonfigSite.KojP = Konv.ObjVoStr(SqlRead("KojP"))
        KonfigSite.MakStrana = Konv.ObjVoStr(SqlRead("MakStrana"))
        KonfigSite.IPAdr = Konv.ObjVoStr(SqlRead("IPAdr")).Trim
        KonfigSite.ImeBaza = Konv.ObjVoStr(SqlRead("ImeBaza")).Trim
        KonfigSite.LibPecat = Konv.ObjVoStr(SqlRead("Lib_Pecat"))
        KonfigSite.PecKade = Konv.ObjVoStr(SqlRead("PecKade")).Trim
        KonfigSite.AzServer = Konv.ObjVoStr(SqlRead("AzServer")).Trim
        KonfigSite.Sifra_OE_Pak = Konv.ObjVoStr(SqlRead("Sifra_OE_Pak")).Trim
        KonfigSite.Mesto_Pak = Konv.ObjVoStr(SqlRead("Mesto_Pak")).Trim

        KonfigSite.Sifra_Nar_Vo_Nar = Konv.ObjVoInt(SqlRead("Sifra_Nar_Vo_Nar"))
        KonfigSite.Sifra_Dok_Vo_Dokr = Konv.ObjVoInt(SqlRead("Sifra_Dok_Vo_Dokr"))
    End Sub

    ''' <summary>
    ''' Only KojP, MakStrana and Lib_Pecat are written, so the other columns get their table
    ''' defaults. It returns True on success; only SqlCeException is caught, and then it shows a
    ''' message and returns False.
    ''' </summary>
    Public Shared Function ZacuvajKonfig(ByVal KonfigSite As KonfigPolinja) As Boolean
        Dim cmdSqlCe1 As New SqlCeCommand
        With cmdSqlCe1
            .Connection = cn
            .CommandType = CommandType.Text
            .CommandText = "INSERT INTO eKonfig (KojP, MakStrana, Lib_Pecat) VALUES (?, ?, ?) "
            .Parameters.Clear()
            .Parameters.Add("KojP", KonfigSite.KojP)
            .Parameters.Add("MakStrana", KonfigSite.MakStrana)
            .Parameters.Add("Lib_Pecat", KonfigSite.LibPecat)
        End With

        Try
            cmdSqlCe1.ExecuteNonQuery()
            ZacuvajKonfig = True
        Catch exp As SqlCeException
            MessageBox.Show(exp.Message)
        End Try
        cmdSqlCe1.Dispose()
        cmdSqlCe1 = Nothing

    End Function
    Public Shared Function IzmeniKonfig(ByVal KonfigSite As KonfigPolinja) As Boolean
        Dim cmdSqlCe1 As New SqlCeCommand
        With cmdSqlCe1
            .Connection = cn
            .CommandType = CommandType.Text
            ' With no WHERE clause, every row is updated, which matches the one-row use of the
            ' table.
            .CommandText = "Update eKonfig SET KojP =?, MakStrana=?, Lib_Pecat=? "
            .Parameters.Clear()
            .Parameters.Add("KojP", KonfigSite.KojP)
            .Parameters.Add("MakStrana", KonfigSite.MakStrana)
            .Parameters.Add("Lib_Pecat", KonfigSite.LibPecat)


        End With

        Try
            cmdSqlCe1.ExecuteNonQuery()
            IzmeniKonfig = True
        Catch exp As SqlCeException
            MessageBox.Show(exp.Message)
        End Try
        cmdSqlCe1.Dispose()
        cmdSqlCe1 = Nothing
    End Function

    ''' <summary>
    ''' Returns "" when no configuration row can be read.
    ''' </summary>
    Public Shared Function ZemiIP() As String
        Dim HostIP As String = ""
        Dim wKonfigRec As KonfigPolinja
        If (ZemiStr(wKonfigRec)) Then HostIP = wKonfigRec.IPAdr.Trim
        Return HostIP
    End Function

    ''' <summary>
    ''' If no row is read, the caller's incoming values are kept. Any value that is empty or Nothing
    ''' then falls back to a default: KojP becomes "E", MakStrana "N" and Lib_Pecat "1".
    ''' </summary>
    Public Shared Sub ZemiPrn(ByRef wKojP As String, ByRef wTekMak As String, ByRef wTekLibPecat As String)
        Dim wKonfigRec As KonfigPolinja
        If (ZemiStr(wKonfigRec)) Then
            wKojP = wKonfigRec.KojP.Trim
            wTekMak = wKonfigRec.MakStrana.Trim
            wTekLibPecat = wKonfigRec.LibPecat.Trim
        End If
        If (wKojP = "") Then wKojP = "E"
        If (wTekMak = "") Then wTekMak = "N"
        If (wTekLibPecat = "") Then wTekLibPecat = "1"
    End Sub

    Public Shared Function ZemiNekoePolePoImeAkoGoIma(ByVal ImePole As String) As String
        Dim cmdSqlCe1 As SqlCeCommand
        Dim SqlREad As SqlCeDataReader = Nothing
        Dim ImaStr As Boolean = False
        cmdSqlCe1 = New SqlCeCommand
        Dim NekoeStr As String = ""

        Try
            With cmdSqlCe1
                .Connection = cn
                .CommandType = CommandType.Text
                ' Selecting every column lets any name be looked up. An unknown name makes Item
                ' throw, which is caught, so NekoeStr stays "" and no message is shown, unlike
                ' ZemiStr.
                .CommandText = "Select * From eKonfig "
                .Parameters.Clear()
            End With
            SqlREad = cmdSqlCe1.ExecuteReader()
            If (SqlREad.Read() = False) Then
                ImaStr = False
            Else
                ' DA postoi rekord vo bazata na konfig 
                ImaStr = True
                NekoeStr = Konv.ObjVoStr(SqlREad.Item(ImePole))
            End If
            SqlREad.Close()
        Catch exp As Exception
            If SqlREad IsNot Nothing Then SqlREad.Close()
            ImaStr = False
        End Try
        cmdSqlCe1.Dispose()
        Return NekoeStr
    End Function

End Class
