' Reads up to five barcode layouts for scale labels from the eKonfig table and uses them to split
' a scanned barcode into an item code plus a quantity, weight amount or price. ProcitajVagaKonfig
' must run first. For each slot from 1 to 5 it calls Zemi_1_Flex, which builds a SELECT of that
' slot's numbered columns with Dodaj_Pole and AdjImePole and fills a BarVaga through
' Flex_Dodeli_Polinja. Only active slots are kept in the shared array Bar_9_VagaKonfig.
' MerenArtiklLiE_FlexN then tries each stored layout in order, and MerenArtiklLiE_1_FlexN matches
' the prefix and cuts the fields out of the barcode by position.
Imports System.Data.SqlServerCe

Public Class IfcMer
    ''' <summary>
    ''' One barcode layout slot: start positions are 1-based character positions in the scanned
    ''' string, and lengths are character counts.
    ''' </summary>
    Public Structure BarVaga
        ''' <summary>
        ''' Set only when the slot's prefix column is non-empty after trimming.
        ''' </summary>
        Dim BarKonfigAktiven As Boolean
        Dim Prefix As String
        Dim Poc_Sifr As Integer                             'Reden broj prv karakter sifra
        Dim Dolz_Sifr As Integer
        Dim Poc_Tez As Integer
        Dim Dolz_Tez As Integer
        ''' <summary>
        ''' When this is D, the item code is resolved through BazaKatArt.NajdiArtiklUnv from
        ''' Prefix_Nom plus the code digits instead of being taken as-is.
        ''' </summary>
        Dim Bar_Vo_Bar As String
        Dim Inde_Konf As Integer
        ''' <summary>
        ''' V, C or any other value selects how the numeric field is scaled and which output flags
        ''' are set in MerenArtiklLiE_1_FlexN.
        ''' </summary>
        Dim Tip_Podat As String
        Dim Prefix_Nom As String
    End Structure
    Public Structure BarCenaBar
        Dim BarKonfigAktiven As Boolean
        Dim Prefix As String
        Dim Poc_Sifr As Integer
        Dim Dolz_Sifr As Integer
        Dim Poc_Cena As Integer
        Dim Dolz_Cena As Integer
    End Structure
    '--------------------------------------------------------------------------------------------------
    '--------------------------  Konfig vaga  ---------------------------------------------------------
    '--------------------------------------------------------------------------------------------------
    Public Shared Bar_9_VagaKonfigKolku As Integer
    ''' <summary>
    ''' Compacted list of active layouts in slot order, grown by one per active slot. Readers must
    ''' bound their loops with Bar_9_VagaKonfigKolku, because a reload that finds fewer slots resets
    ''' the count but leaves the old entries in the array.
    ''' </summary>
    Public Shared Bar_9_VagaKonfig() As BarVaga

    Public Shared Sub ProcitajVagaKonfig()
        Dim wIndeKonf As Integer
        Dim wBarVaga As BarVaga

        ' Resetting the count makes the array refill from index 0. Slots that fail to read or are
        ' inactive are skipped, so slot 3 may end up at index 1.
        Bar_9_VagaKonfigKolku = 0
        wIndeKonf = 1
        Do
            ' The same structure is reused on each pass, and Flex_Dodeli_Polinja only ever sets
            ' the flag to True. Clearing it here stops an active earlier slot from making an empty
            ' later slot look active.
            wBarVaga.BarKonfigAktiven = False
            If Zemi_1_Flex(wBarVaga, wIndeKonf) Then
                If wBarVaga.BarKonfigAktiven Then
                    ReDim Preserve Bar_9_VagaKonfig(Bar_9_VagaKonfigKolku)
                    Bar_9_VagaKonfig(Bar_9_VagaKonfigKolku) = wBarVaga
                    Bar_9_VagaKonfigKolku += 1
                End If
            End If
            wIndeKonf += 1
        Loop Until wIndeKonf > 5
    End Sub

    ''' <summary>
    ''' Reads one slot's columns from the first row of eKonfig into wBarVaga over the shared
    ''' connection cn. It returns False when the table has no row, a column is missing or anything
    ''' throws; in that case wBarVaga may be partly filled and is ignored by the caller.
    ''' </summary>
    Private Shared Function Zemi_1_Flex(ByRef wBarVaga As BarVaga, ByVal wKoj As Integer) As Boolean
        Dim sqlCmd As SqlCeCommand
        Dim sqlRead As SqlCeDataReader
        Dim wTekst As String
        Dim wUspesnoCitanje As Boolean

        wUspesnoCitanje = False
        sqlCmd = New SqlCeCommand

        ' For wKoj = 2 the text becomes Select barvaga_2_prefix, barvaga_2_poc_sifr, ...,
        ' barvaga_2_prefix_nom From eKonfig. The last field passes True so that no trailing comma
        ' is added.
        wTekst = "Select "
        Call Dodaj_Pole(wTekst, "barvaga_x_prefix", wKoj)
        Call Dodaj_Pole(wTekst, "barvaga_x_poc_sifr", wKoj)
        Call Dodaj_Pole(wTekst, "barvaga_x_dolz_sifr", wKoj)
        Call Dodaj_Pole(wTekst, "barvaga_x_poc_tez", wKoj)
        Call Dodaj_Pole(wTekst, "barvaga_x_dolz_tez", wKoj)
        Call Dodaj_Pole(wTekst, "barvaga_x_bar_vo_bar", wKoj)
        Call Dodaj_Pole(wTekst, "barvaga_x_tip_podat", wKoj)
        Call Dodaj_Pole(wTekst, "barvaga_x_prefix_nom", wKoj, True)
        wTekst = wTekst & " From eKonfig"

        Try
            With sqlCmd
                .Connection = cn
                .CommandType = Data.CommandType.Text
                .CommandText = wTekst
                .Parameters.Clear()
            End With

            sqlRead = sqlCmd.ExecuteReader()
            If Not sqlRead.Read() Then
                wUspesnoCitanje = False
            Else
                'Iscitaj zapis
                wUspesnoCitanje = Flex_Dodeli_Polinja(wBarVaga, sqlRead, wKoj)
            End If
            sqlRead.Close()
        Catch ex As Exception
            wUspesnoCitanje = False
            ' sqlRead is still Nothing if ExecuteReader itself threw, so this close is wrapped to
            ' swallow a second error.
            Try
                sqlRead.Close()
            Catch ex2 As Exception
            End Try
        End Try
        ' The command is disposed on every path, but the connection cn is not closed here.
        sqlCmd.Dispose()
        Return (wUspesnoCitanje)
    End Function
    Private Shared Sub Dodaj_Pole(ByRef wKumulText As String, ByVal wPole As String, ByVal wKoj As Integer, Optional ByVal wPosleden As Boolean = False)
        wKumulText = wKumulText & AdjImePole(wPole, wKoj)
        If Not wPosleden Then
            wKumulText = wKumulText & ", "
        End If
    End Sub
    ''' <summary>
    ''' Substitutes the slot number for the _x_ marker; for example, barvaga_x_poc_tez with wKoj 4
    ''' gives barvaga_4_poc_tez.
    ''' </summary>
    Private Shared Function AdjImePole(ByVal wPole As String, ByVal wKoj As Integer) As String
        Return wPole.Replace("_x_", "_" & wKoj.ToString("0") & "_")
    End Function
    ''' <summary>
    ''' Copies the reader's columns for slot wKoj into the structure, trimming text. A conversion or
    ''' column-name error returns False even though earlier fields, and possibly the active flag,
    ''' were already set.
    ''' </summary>
    Private Shared Function Flex_Dodeli_Polinja(ByRef wBarVaga As BarVaga, ByVal sqlRead As SqlCeDataReader, ByVal wKoj As Integer) As Boolean
        Try
            wBarVaga.Prefix = Konv.ObjVoStr(sqlRead(AdjImePole("barvaga_x_prefix", wKoj))).Trim
            ' An empty prefix leaves the slot inactive, which is how an unused slot is recognised.
            If wBarVaga.Prefix <> "" Then
                wBarVaga.BarKonfigAktiven = True
            End If
            wBarVaga.Poc_Sifr = Konv.ObjVoInt((sqlRead(AdjImePole("barvaga_x_poc_sifr", wKoj))))
            wBarVaga.Dolz_Sifr = Konv.ObjVoInt((sqlRead(AdjImePole("barvaga_x_dolz_sifr", wKoj))))
            wBarVaga.Poc_Tez = Konv.ObjVoInt((sqlRead(AdjImePole("barvaga_x_poc_tez", wKoj))))
            wBarVaga.Dolz_Tez = Konv.ObjVoInt((sqlRead(AdjImePole("barvaga_x_dolz_tez", wKoj))))
            wBarVaga.Bar_Vo_Bar = Konv.ObjVoStr(sqlRead(AdjImePole("barvaga_x_bar_vo_bar", wKoj))).Trim
            wBarVaga.Tip_Podat = Konv.ObjVoStr(sqlRead(AdjImePole("barvaga_x_tip_podat", wKoj))).Trim
            wBarVaga.Prefix_Nom = Konv.ObjVoStr(sqlRead(AdjImePole("barvaga_x_prefix_nom", wKoj))).Trim
            Return (True)
        Catch ex As Exception
            Return (False)
        End Try
    End Function

    ''' <summary>
    ''' Tries the loaded layouts in slot order and returns True at the first whose prefix starts the
    ''' barcode. Because MerenArtiklLiE_1_FlexN returns True whenever its prefix matches,
    ''' overlapping prefixes resolve to the earliest slot, and the ByRef outputs are written only by
    ''' that layout.
    ''' </summary>
    Public Shared Function MerenArtiklLiE_FlexN(ByVal wOnLineReuse As Boolean, ByRef wPadnaSQL As Boolean, ByVal wNekojString As String, ByRef wSifraArt As String, ByRef wKolic As Decimal, _
                                                ByRef wDaliIznosOdVaga As Boolean, ByRef wDobienIznosOdVaga As Decimal, ByRef wDaliBarCena As Boolean) As Boolean
        Dim wNaso As Boolean
        Dim i As Integer
        Dim wNajdovPrefix As Boolean

        wNajdovPrefix = False
        For i = 0 To Bar_9_VagaKonfigKolku - 1
            wNaso = MerenArtiklLiE_1_FlexN(wOnLineReuse, wPadnaSQL, Bar_9_VagaKonfig(i), wNekojString, wSifraArt, wKolic, wDaliIznosOdVaga, wDobienIznosOdVaga, wDaliBarCena, wNajdovPrefix)
            If wNaso Then
                Return (True)
            Else
                If wNajdovPrefix Then
                    Return (False)
                End If
            End If
        Next
        Return (False)
    End Function
    ''' <summary>
    ''' Checks one layout against the barcode and, on a prefix match, sets wNajdovPrefix and fills
    ''' the outputs. The configured positions must fit inside the barcode; otherwise Substring
    ''' throws ArgumentOutOfRangeException, which is not caught here.
    ''' </summary>
    Public Shared Function MerenArtiklLiE_1_FlexN(ByVal wOnLineReuse As Boolean, ByRef wPadnaSQL As Boolean, ByVal wBarVagaKonfig As BarVaga, ByVal wNekojString As String, ByRef wSifraArt As String, ByRef wKolic As Decimal, _
              ByRef wDaliIznosOdVaga As Boolean, ByRef wDobienIznosOdVaga As Decimal, ByRef wDaliBarCena As Boolean, ByRef wNajdovPrefix As Boolean) As Boolean
        Dim wSifraIdString As String
        Dim wNasolItemCode As Boolean
        Dim wItemCodeAlt As String
        Dim wSerNivoPot As String
        Dim wSifraOrg As String

        If Not wBarVagaKonfig.BarKonfigAktiven Then
            Return (False)
        Else
            If wBarVagaKonfig.Prefix = "" Then
                Return (False)
            Else
                If Not wNekojString.StartsWith(wBarVagaKonfig.Prefix) Then
                    Return (False)
                Else
                    wNajdovPrefix = True
                End If
            End If
        End If

        ' Poc_Sifr is 1-based, hence the minus one: with Poc_Sifr 3 and Dolz_Sifr 5, the barcode
        ' 2812345012506 gives 12345.
        wSifraIdString = wNekojString.Substring(wBarVagaKonfig.Poc_Sifr - 1, wBarVagaKonfig.Dolz_Sifr)
        If wBarVagaKonfig.Bar_Vo_Bar = "D" Then
            ' This path takes the code digits directly after the prefix rather than from Poc_Sifr,
            ' and puts Prefix_Nom in front of them before the lookup.
            wItemCodeAlt = wBarVagaKonfig.Prefix_Nom & wNekojString.Substring(wBarVagaKonfig.Prefix.Length, wBarVagaKonfig.Dolz_Sifr)
            wSifraOrg = ""
            wSerNivoPot = BazaKonfigCE.TekOpcii.Sifra_OE_Pak
            wNasolItemCode = BazaKatArt.NajdiArtiklUnv(Nothing, wSerNivoPot, wItemCodeAlt, wSifraOrg, _
                        "", "", "", 0, 0, 0, 0, 0, "", "", wPadnaSQL, wOnLineReuse, "", "", "", 0, 0, False, "")
            ' On success, the code left in wSifraOrg, cleared just before the call, replaces the
            ' digits. Otherwise the incoming wSifraArt is marked with the b-! prefix.
            If wNasolItemCode Then
                wSifraIdString = wSifraOrg
            Else
                wSifraIdString = "b-!" & wSifraArt
            End If
        End If
        wSifraArt = wSifraIdString

        ' Each branch sets the flags so that only one interpretation holds. V and C scale the
        ' field by 100, and any other value scales it by 1000. If the field converts to 1250, V
        ' gives an amount of 12.50 with quantity 0, C gives 12.50 with quantity 1, and the default
        ' gives quantity 1.25.
        If wBarVagaKonfig.Tip_Podat = "V" Then 'Vo slucaj da prenesuva Tezina vo .DaliIznosOdVaga, Promenliva
            wDaliIznosOdVaga = True
            wDaliBarCena = False
            wKolic = 0
            wDobienIznosOdVaga = Konv.TxtVoDec(wNekojString.Substring(wBarVagaKonfig.Poc_Tez - 1, wBarVagaKonfig.Dolz_Tez)) / 100
        Else
            If wBarVagaKonfig.Tip_Podat = "C" Then ' Vo slucaj da Cena vo kolicina = 1 Fix, Promenliva  
                wDaliIznosOdVaga = False
                wDaliBarCena = True
                wKolic = 1
                wDobienIznosOdVaga = Konv.TxtVoDec(wNekojString.Substring(wBarVagaKonfig.Poc_Tez - 1, wBarVagaKonfig.Dolz_Tez)) / 100
            Else 'Vo slucaj da prenesuva Kolicina Fix
                wDaliIznosOdVaga = False
                wDaliBarCena = False
                wKolic = Konv.TxtVoDec(wNekojString.Substring(wBarVagaKonfig.Poc_Tez - 1, wBarVagaKonfig.Dolz_Tez)) / 1000
            End If
        End If
        Return True
    End Function

End Class
