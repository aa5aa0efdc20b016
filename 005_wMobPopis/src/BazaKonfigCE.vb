' Reads and writes the single configuration row of the eKonfig table in a SQL Server Compact
' database through shared methods over the shared connection cn. ZemiStr fills a KonfigPolinja
' from the row. It probes the optional columns Kom, Dali_Pakuv and Jazik one query at a time,
' records in shared flags which of them exist, and adds Kom when it is missing. IzmeniKonfig
' builds its UPDATE from those flags, so ZemiStr must run first for the optional columns to be
' written. ZemiIP, ZemiPrn and ProcitajKolkuBrz are read helpers that trim, default or clamp the
' values they fetch.
Option Strict On
Option Explicit On 
Imports System.Data.SqlServerCe

Public Class BazaKonfigCE
    ''' <summary>
    ''' In-memory copy of one eKonfig row. KojP, MakStrana and IPAdr come from the first query in
    ''' ZemiStr, and Kom, DaliPakuv and Jazik come from its separate optional-column probes.
    ''' </summary>
    Public Structure KonfigPolinja ' Tabela: eKonfig
        Dim KojP As String
        Dim MakStrana As String
        Dim IPAdr As String
        Dim Kom As Integer
        Dim DaliPakuv As String
        Dim Jazik As String
    End Structure

    Public Shared ImeTabelaVoDataSet As String = "eKonfig"
    Public Shared KolkuBrz_Kom As Integer = 1
    Public Shared KolkuBrz_Art As Integer = 4
    Public Shared PrasSerBr As String = "D"
    Public Shared NaracSoDokr As String = "N"
    ''' <summary>
    ''' These three flags are set by ZemiStr when the matching column is read from a row.
    ''' IzmeniKonfig adds a SET clause and a parameter for a column only while its flag is True.
    ''' </summary>
    Public Shared ImaPoleKom As Boolean = False
    Public Shared ImaPoleDaliPakuv As Boolean = False
    Public Shared ImaPoleJazik As Boolean = False

    ''' <summary>
    ''' Clamps both counts to at least 1, so a non-positive stored value never leaves them at zero
    ''' or below. For example, a stored 0 or -3 becomes 1, while 5 is kept.
    ''' </summary>
    Public Shared Sub ProcitajKolkuBrz()
        Dim j As Integer
        j = Konv.TxtVoInt(ZemiNekoePolePoImeAkoGoIma("KolkuBrz_Kom"))
        If j < 1 Then
            j = 1
        End If
        KolkuBrz_Kom = j

        j = Konv.TxtVoInt(ZemiNekoePolePoImeAkoGoIma("KolkuBrz_Art"))
        If j < 1 Then
            j = 1
        End If
        KolkuBrz_Art = j


    End Sub

    Public Shared Sub CmdInicSite()

    End Sub

    ''' <summary>
    ''' Adds the Kom column as SMALLINT and returns True only if the ALTER TABLE ran without an
    ''' exception; any error yields False.
    ''' </summary>
    Private Shared Function DodajPoleVoKonfig_Kom() As Boolean
        Dim Sql As New SqlCeCommand
        Dim bOK As Boolean = False

        Try
            With Sql
                .Connection = cn
                .CommandType = CommandType.Text

                .CommandText = "ALTER TABLE eKonfig ADD Kom SMALLINT"
                .ExecuteNonQuery()

            End With
            bOK = True
        Catch ex As Exception
            bOK = False
        End Try

        Sql.Dispose()
        DodajPoleVoKonfig_Kom = bOK
    End Function


    ''' <summary>
    ''' Returns True only when the first query finds a row; the later probes never change that
    ''' result. Each optional column is read in its own query, so a missing column throws only
    ''' inside its own Try and does not stop the other probes.
    ''' </summary>
    Public Shared Function ZemiStr(ByRef KonfigSite As KonfigPolinja) As Boolean
        Dim Sql As New SqlCeCommand
        Dim SqlRead As SqlCeDataReader
        Dim bOK As Boolean = False

        Try
            With Sql
                .Connection = cn
                .CommandType = CommandType.Text
                .CommandText = "Select KojP, MakStrana, IPAdr From eKonfig "
                .Parameters.Clear()
            End With
            SqlRead = Sql.ExecuteReader()

            ' Only the first row is read; the table is treated as holding one configuration row.
            If SqlRead.Read = False Then
                bOK = False
            Else
                DodeliPolinja(KonfigSite, SqlRead)
                bOK = True
            End If
            SqlRead.Close()

        Catch ex As Exception
            bOK = False
            MessageBox.Show(ex.GetBaseException.ToString & " " & ex.Message)
        End Try

        Dim Ok2 As Boolean

        Try
            With Sql
                .Connection = cn
                .CommandType = CommandType.Text
                .CommandText = "Select Kom From eKonfig "
                .Parameters.Clear()
            End With
            SqlRead = Sql.ExecuteReader()

            ' If the table has no rows, both Kom in the structure and the ImaPoleKom flag are left
            ' untouched.
            If SqlRead.Read = True Then
                DodeliKom(KonfigSite, Konv.ObjVoInt(SqlRead("Kom")))
                BazaKonfigCE.ImaPoleKom = True
            End If
            SqlRead.Close()
        Catch ex As Exception
            ' A failed select is taken as the Kom column being absent. The column is added, Kom is
            ' set to 0, and the flag records whether the ALTER succeeded, so a later IzmeniKonfig
            ' writes Kom only if the column now exists.
            Ok2 = DodajPoleVoKonfig_Kom()
            DodeliKom(KonfigSite, 0)
            BazaKonfigCE.ImaPoleKom = Ok2
        End Try

        Try
            With Sql
                .Connection = cn
                .CommandType = CommandType.Text
                .CommandText = "Select Dali_Pakuv From eKonfig "
                .Parameters.Clear()
            End With
            SqlRead = Sql.ExecuteReader()

            If SqlRead.Read = True Then
                KonfigSite.DaliPakuv = Konv.ObjVoStr(SqlRead("Dali_Pakuv"))
                BazaKonfigCE.ImaPoleDaliPakuv = True
            End If
            SqlRead.Close()
        Catch ex As Exception
            ' Unlike Kom, a missing Dali_Pakuv column is not created. The default N is used, and
            ' updates leave the column out.
            KonfigSite.DaliPakuv = "N"
            BazaKonfigCE.ImaPoleDaliPakuv = False
        End Try

        Try
            With Sql
                .Connection = cn
                .CommandType = CommandType.Text
                .CommandText = "Select Jazik From eKonfig "
                .Parameters.Clear()
            End With
            SqlRead = Sql.ExecuteReader()

            If SqlRead.Read = True Then
                KonfigSite.Jazik = Konv.ObjVoStr(SqlRead("Jazik"))
                BazaKonfigCE.ImaPoleJazik = True
            End If
            SqlRead.Close()
        Catch ex As Exception
            ' A missing Jazik column falls back to MK and is left out of updates.
            KonfigSite.Jazik = "MK"
            BazaKonfigCE.ImaPoleJazik = False
        End Try

        Sql.Dispose()
        ZemiStr = bOK
    End Function

    Private Shared Sub DodeliKom(ByRef KonfigSite As KonfigPolinja, ByVal Kom As Integer)
        KonfigSite.Kom = Kom
    End Sub

    Private Shared Sub DodeliPolinja(ByRef KonfigSite As KonfigPolinja, ByVal SqlRead As SqlCeDataReader)
        KonfigSite.KojP = Konv.ObjVoStr(SqlRead("KojP"))
        KonfigSite.MakStrana = Konv.ObjVoStr(SqlRead("MakStrana"))
        KonfigSite.IPAdr = Konv.ObjVoStr(SqlRead("IPAdr"))
    End Sub

    Public Shared Function ZacuvajKonfig(ByVal KonfigSite As KonfigPolinja) As Boolean
        Dim Cmd As New SqlCeCommand
        With Cmd
            .Connection = cn
            .CommandType = CommandType.Text
            ' Writes only KojP and MakStrana and returns True on success. An SqlCeException shows
            ' its message and leaves the result False; other exception types are not caught here.
            .CommandText = "INSERT INTO eKonfig (KojP, MakStrana) VALUES (?, ?) "
            .Parameters.Clear()
            .Parameters.Add("KojP", KonfigSite.KojP)
            .Parameters.Add("MakStrana", KonfigSite.MakStrana)
            Try
                .ExecuteNonQuery()
                ZacuvajKonfig = True
            Catch ex As SqlCeException
                MessageBox.Show(ex.Message)
            End Try

        End With
        Cmd.Dispose()
        Cmd = Nothing

    End Function

    Public Shared Function IzmeniKonfig(ByVal KonfigSite As KonfigPolinja) As Boolean
        Dim Cmd As New SqlCeCommand
        With Cmd
            .Connection = cn
            .CommandType = CommandType.Text

            ' There is no WHERE clause, so every row in eKonfig is set. With all three flags True,
            ' the text ends with ", Kom=? , Dali_Pakuv=? , Jazik=? ".
            .CommandText = "Update eKonfig SET " & _
                    "KojP =?, MakStrana=? " & _
                   Konv.ObjVoStr(IIf(BazaKonfigCE.ImaPoleKom, ", Kom=? ", "")) & _
                   Konv.ObjVoStr(IIf(BazaKonfigCE.ImaPoleDaliPakuv, ", Dali_Pakuv=? ", "")) & _
                   Konv.ObjVoStr(IIf(BazaKonfigCE.ImaPoleJazik, ", Jazik=? ", ""))
            .Parameters.Clear()

            ' Placeholders are positional, so parameters must be added in the same order and under
            ' the same flags as the SET clauses. Adding or reordering a clause needs the matching
            ' change here.
            .Parameters.Add("KojP", KonfigSite.KojP)
            .Parameters.Add("MakStrana", KonfigSite.MakStrana)
            If BazaKonfigCE.ImaPoleKom Then .Parameters.Add("Kom", KonfigSite.Kom)
            If BazaKonfigCE.ImaPoleDaliPakuv Then .Parameters.Add("Dali_Pakuv", KonfigSite.DaliPakuv)
            If BazaKonfigCE.ImaPoleJazik Then .Parameters.Add("Jazik", KonfigSite.Jazik)
            Try
                .ExecuteNonQuery()
                IzmeniKonfig = True
            Catch ex As SqlCeException
                MessageBox.Show(ex.Message)
            End Try

        End With
        Cmd.Dispose()
        Cmd = Nothing
    End Function

    ''' <summary>
    ''' Returns an empty string when ZemiStr finds no row or fails; otherwise it returns the trimmed
    ''' IP address.
    ''' </summary>
    Public Shared Function ZemiIP() As String
        Dim IPAdresa As String = ""
        Dim Konfig As KonfigPolinja
        If ZemiStr(Konfig) Then
            IPAdresa = Konfig.IPAdr.Trim
        End If
        ZemiIP = IPAdresa

    End Function

    ''' <summary>
    ''' The caller's values are replaced only when ZemiStr succeeds. Whichever value ends up empty
    ''' falls back to E for wKojP and N for wTekMak; for example, a stored blank MakStrana gives N.
    ''' </summary>
    Public Shared Sub ZemiPrn(ByRef wKojP As String, ByRef wTekMak As String)
        Dim Konfig As KonfigPolinja
        If ZemiStr(Konfig) Then
            wKojP = Konfig.KojP.Trim
            wTekMak = Konfig.MakStrana.Trim
        End If
        If wKojP = "" Then
            wKojP = "E"
        End If
        If wTekMak = "" Then
            wTekMak = "N"
        End If

    End Sub

    ''' <summary>
    ''' Reads the named column from the first row of Select *, so callers can ask for columns that
    ''' may not exist. An unknown column name or a query failure throws inside the Try, and the
    ''' result stays an empty string, as it does when there is no row.
    ''' </summary>
    Public Shared Function ZemiNekoePolePoImeAkoGoIma(ByVal ImePole As String) As String
        Dim Sql As New SqlCeCommand
        Dim SqlRead As SqlCeDataReader
        Dim bOK As Boolean = False
        Dim Vrednost As String = ""

        Try
            With Sql
                .Connection = cn
                .CommandType = CommandType.Text
                .CommandText = "Select * From eKonfig "
                .Parameters.Clear()
            End With
            SqlRead = Sql.ExecuteReader()

            If SqlRead.Read = False Then
                bOK = False
            Else
                bOK = True
                Vrednost = Konv.ObjVoStr(SqlRead(ImePole))
            End If
            SqlRead.Close()
        Catch ex As Exception
            bOK = False
        End Try
        Sql.Dispose()
        ZemiNekoePolePoImeAkoGoIma = Vrednost

    End Function
End Class
