' Keeps document-numbering records in the local SQL Server CE table eBrDok and works out the next
' list number from it and from ePopis. Each query is a shared SqlCeCommand that its Podgotvi
' routine builds and prepares on first use against cn and then reuses, and CmdInicSite drops them
' so the next call builds them again. ZemiStr reads a row, ZacuvajBrDok inserts one, IzmeniBrDok
' updates one, and AzurBrDok1 chooses between update and insert. A ten-slot table of document
' kinds, indexed by the short document code 0 to 9, drives the sign, permission and code-list
' helpers. Errors are shown to the user and become False or empty results instead of being thrown.
Option Strict Off
Option Explicit On

Imports System.Data.SqlServerCe

Public Class BazaBrDokCE

    ''' <summary>
    ''' One eBrDok row in memory. DodeliPolinja fills only Sifra_Oe, Poc_Broj and Broj_Dok, so
    ''' Sifra_Dok and Broj_Lista keep whatever the caller's variable already held, which is zero for
    ''' a fresh local.
    ''' </summary>
    Public Structure BrDokPolinja
        Public Sifra_Oe As Integer
        Public Sifra_Dok As Integer
        Public Poc_Broj As Integer
        Public Broj_Dok As Integer
        Public Broj_Lista As Integer
    End Structure

    ''' <summary>
    ''' Settings for one document kind. DozvTipOdTipSirok compares FakturaNaracka with "F" or "N",
    ''' and ZnakDok returns Znak only when Dozvolen is set.
    ''' </summary>
    Public Structure VidoviDok
        Public Dozvolen As Boolean
        Public FakturaNaracka As String
        Public Znak As Integer
        Public NaslovDok As String
        Public ImeDok As String
        Public PecImeKup As String
        Public Odma_KP As String
    End Structure

    ''' <summary>
    ''' Bound 9 gives slots 0 to 9. Every lookup range-checks the numeric short code against 0..9
    ''' before indexing.
    ''' </summary>
    Private Shared bSiteVidoviDok(9) As VidoviDok

    Private Shared bDozvTipKakoString As String

    Public Shared ImeTabelaVoDataSet As String = "eBrDok"

    Public Shared cmdZemiStrDok As SqlCeCommand
    Public Shared cmdZemiStrOeDok As SqlCeCommand

    Public Shared cmdSledenBroj As SqlCeCommand
    Public Shared cmdZacuvajBrDok As SqlCeCommand
    Public Shared cmdIzmeniBrDok As SqlCeCommand

    ''' <summary>
    ''' The one code that VistSifDok returns without the "8" prefix.
    ''' </summary>
    Public Shared SifraUplata As Integer = 380

    ''' <summary>
    ''' The Podgotvi routines build a command only while its field is Nothing. Disposing each
    ''' command and clearing the field here makes the next use create and prepare a fresh one.
    ''' </summary>
    Public Shared Sub CmdInicSite()
        If cmdZemiStrDok IsNot Nothing Then cmdZemiStrDok.Dispose()
        cmdZemiStrDok = Nothing
        If cmdZemiStrOeDok IsNot Nothing Then cmdZemiStrOeDok.Dispose()
        cmdZemiStrOeDok = Nothing
        If cmdSledenBroj IsNot Nothing Then cmdSledenBroj.Dispose()
        cmdSledenBroj = Nothing
        If cmdIzmeniBrDok IsNot Nothing Then cmdIzmeniBrDok.Dispose()
        cmdIzmeniBrDok = Nothing
        If cmdZacuvajBrDok IsNot Nothing Then cmdZacuvajBrDok.Dispose()
        cmdZacuvajBrDok = Nothing
    End Sub

    ''' <summary>
    ''' A fixed full code. KratkaSifDok turns it into "1", which AzurBrDok1 uses for the short form.
    ''' </summary>
    Public Shared Function OsnovenTipDok() As String
        OsnovenTipDok = "81"
    End Function

    ''' <summary>
    ''' Returns the Sifra_Oe of the first row read from eBrDok with no filter, as text. It returns
    ''' "" when the table is empty or the read fails.
    ''' </summary>
    Public Shared Function SvojaOrgEd() As String
        Dim wBrDok As BrDokPolinja
        If ZemiStr("", wBrDok) Then
            SvojaOrgEd = wBrDok.Sifra_Oe.ToString
        Else
            SvojaOrgEd = ""
        End If
    End Function

    Private Shared Sub PodgotviZemiStrDok()

        ' The empty Then branch means the command is built only once. The field is assigned before
        ' Prepare, so if Prepare throws, the field is no longer Nothing and later calls use that
        ' command as it is.
        If Not cmdZemiStrDok Is Nothing Then
        Else
            cmdZemiStrDok = New SqlCeCommand
            Try
                With cmdZemiStrDok
                    .Connection = cn
                    .CommandType = CommandType.Text
                    .CommandText = "Select * From eBrDok "
                    .Parameters.Clear()
                    .Prepare()
                End With
            Catch ex As SqlCeException
                UnvCE.PrikaziCEGreska(ex)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End If
    End Sub

    Private Shared Sub PodgotviZemiStrOeDok()
        If Not cmdZemiStrOeDok Is Nothing Then
        Else
            cmdZemiStrOeDok = New SqlCeCommand
            Try
                With cmdZemiStrOeDok
                    .Connection = cn
                    .CommandType = CommandType.Text
                    ' The single positional ? is filled through Parameters(0) in ZemiStr.
                    .CommandText = "Select * From eBrDok Where Sifra_Oe=? "
                    .Parameters.Clear()
                    .Parameters.Add(New SqlCeParameter("Sifra_OE", SqlDbType.SmallInt))
                    .Prepare()
                End With
            Catch ex As SqlCeException
                UnvCE.PrikaziCEGreska(ex)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' An empty Sif_Oe reads the whole table, and any other value filters by that unit. Only the
    ''' first row returned is copied into BrDokSite. The result is True only when a row was read,
    ''' and BrDokSite is left untouched otherwise.
    ''' </summary>
    Public Shared Function ZemiStr(ByVal Sif_Oe As String, ByRef BrDokSite As BrDokPolinja) As Boolean
        Dim cmdcom As SqlCeCommand
        Dim SqlRead As SqlCeDataReader
        ZemiStr = False
        If Sif_Oe = "" Then
            PodgotviZemiStrDok()
            cmdcom = cmdZemiStrDok
        Else
            PodgotviZemiStrOeDok()
            cmdcom = cmdZemiStrOeDok
        End If
        Try
            With cmdcom
                ' The unfiltered command has no parameters, so Parameters(0) may be set only on
                ' the filtered path.
                If Sif_Oe = "" Then
                Else
                    .Parameters(0).Value = Konv.TxtVoInt(Sif_Oe)
                End If
                SqlRead = .ExecuteReader()
            End With
            If SqlRead.Read Then
                DodeliPolinja(BrDokSite, SqlRead)
                ZemiStr = True
            End If
            SqlRead.Close()
        Catch ex As SqlCeException
            UnvCE.PrikaziCEGreska(ex)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Maps the reader's current row onto the structure by column name, converting each value with
    ''' Konv.ObjVoInt.
    ''' </summary>
    Private Shared Sub DodeliPolinja(ByRef BrDokSite As BrDokPolinja, ByVal SqlRead As SqlCeDataReader)
        BrDokSite.Sifra_Oe = Konv.ObjVoInt(SqlRead.Item("Sifra_Oe"))
        BrDokSite.Poc_Broj = Konv.ObjVoInt(SqlRead.Item("Poc_Broj"))
        BrDokSite.Broj_Dok = Konv.ObjVoInt(SqlRead.Item("Broj_Dok"))
    End Sub

    ''' <summary>
    ''' Turns a short code into a full one. For example, "3" becomes "83", while "380" matches
    ''' SifraUplata and comes back trimmed but otherwise unchanged.
    ''' </summary>
    Public Shared Function VistSifDok(ByVal Sifra_Dok As String) As String
        If Sifra_Dok = SifraUplata.ToString Then
            VistSifDok = Sifra_Dok.Trim
        Else
            VistSifDok = "8" & Sifra_Dok.Trim
        End If
    End Function

    ''' <summary>
    ''' The reverse of VistSifDok. For example, "81" becomes "1". A lone "8" stays "8" because the
    ''' trimmed text must be longer than one character, and "380" has no leading 8 so it is kept as
    ''' is.
    ''' </summary>
    Public Shared Function KratkaSifDok(ByVal Sifra_Dok As String) As String

        If Sifra_Dok.StartsWith("8") AndAlso Sifra_Dok.Trim.Length > 1 Then
            KratkaSifDok = Sifra_Dok.Substring(1).Trim
        Else
            KratkaSifDok = Sifra_Dok.Trim
        End If
    End Function

    ''' <summary>
    ''' For example, "85" shortens to "5" and returns slot 5. A code outside 0..9, such as "812"
    ''' which shortens to 12, never assigns the result, so the caller gets a default VidoviDok with
    ''' Dozvolen False.
    ''' </summary>
    Public Shared Function PodatZaTipDok(ByVal Sifra_Dok As String) As VidoviDok
        Dim wBroj As Integer
        Dim wKratkaSifra As String
        wKratkaSifra = KratkaSifDok(Sifra_Dok)
        wBroj = Konv.TxtVoInt(wKratkaSifra)
        If wBroj >= 0 AndAlso wBroj <= 9 Then
            PodatZaTipDok = bSiteVidoviDok(wBroj)
        End If
    End Function

    ''' <summary>
    ''' Returns the configured sign only for a permitted kind inside 0..9. Unknown codes and kinds
    ''' that are not permitted both give 1.
    ''' </summary>
    Public Shared Function ZnakDok(ByVal Sifra_Dok As String) As Integer
        Dim wBr As Integer
        Dim wKratkaSifra As String
        wKratkaSifra = KratkaSifDok(Sifra_Dok)
        wBr = Konv.TxtVoInt(wKratkaSifra)
        If wBr >= 0 AndAlso wBr <= 9 Then
            If bSiteVidoviDok(wBr).Dozvolen Then
                ZnakDok = bSiteVidoviDok(wBr).Znak
            Else
                ZnakDok = 1
            End If
        Else
            ZnakDok = 1
        End If
    End Function

    Private Shared Sub PodgotviSledenBroj()
        If Not cmdSledenBroj Is Nothing Then
        Else
            cmdSledenBroj = New SqlCeCommand
            Try
                With cmdSledenBroj
                    .Connection = cn
                    .CommandType = CommandType.Text
                    ' An aggregate without GROUP BY yields exactly one row, so Read succeeds even
                    ' when ePopis has no rows.
                    .CommandText = "Select Max(Broj_Lista) Broj_Lista From ePopis "
                    .Parameters.Clear()
                    .Prepare()
                End With
            Catch ex As SqlCeException
                UnvCE.PrikaziCEGreska(ex)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Takes the larger of the ePopis maximum Broj_Lista plus one and SledenBrojOdBrDok. For
    ''' example, if the ePopis maximum is 41 the candidate is "42", but if eBrDok holds Broj_Dok 50
    ''' then "51" is larger and is returned.
    ''' </summary>
    Public Shared Function SledenBroj(ByVal Sifra_OE As String) As String
        Dim wPopolnetBroj As String
        Dim wMaxBroj As String
        Dim cmdcom As SqlCeCommand
        Dim SqlRead As SqlCeDataReader
        SledenBroj = ""

        ' This is read first, through ZemiStr, before the ePopis command is prepared and run.
        wMaxBroj = SledenBrojOdBrDok()

        PodgotviSledenBroj()
        Try
            cmdcom = cmdSledenBroj
            With cmdcom
                SqlRead = .ExecuteReader(CommandBehavior.SingleRow)
            End With
            If SqlRead.Read Then
                wPopolnetBroj = Konv.ObjVoStr(SqlRead.Item("Broj_Lista"))
                ' Only a non-negative maximum produces a number here. Otherwise the result stays
                ' empty before the comparison with wMaxBroj.
                If Konv.TxtVoInt(wPopolnetBroj) >= 0 Then
                    SledenBroj = (Konv.TxtVoInt(wPopolnetBroj) + 1).ToString
                End If
            End If
            SqlRead.Close()

            If Konv.TxtVoInt(wMaxBroj) > Konv.TxtVoInt(SledenBroj) Then
                SledenBroj = wMaxBroj
            End If
        Catch ex As SqlCeException
            ' On a database error, SledenBroj keeps whatever value it already held. On any other
            ' error, the next branch resets it to "".
            UnvCE.PrikaziCEGreska(ex)
        Catch ex As Exception
            SledenBroj = ""
            MessageBox.Show(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Returns Broj_Dok plus one from the first unfiltered eBrDok row. For example, 50 gives "51".
    ''' It returns "1" when no row can be read.
    ''' </summary>
    Public Shared Function SledenBrojOdBrDok() As String
        Dim wBrDokSite As BrDokPolinja
        SledenBrojOdBrDok = ""
        If ZemiStr("", wBrDokSite) Then
            SledenBrojOdBrDok = Convert.ToString(wBrDokSite.Broj_Dok + 1)
        Else
            SledenBrojOdBrDok = "1"
        End If
    End Function

    Private Shared Sub PodgotviZacuvajBrDok()
        If Not cmdZacuvajBrDok Is Nothing Then
        Else
            cmdZacuvajBrDok = New SqlCeCommand
            Try
                With cmdZacuvajBrDok
                    .Connection = cn
                    .CommandType = CommandType.Text
                    ' Broj_Lista is not written. The four ? placeholders are filled by position
                    ' from Parameters(0) to Parameters(3) in ZacuvajBrDok.
                    .CommandText = "Insert eBrDok (Sifra_Oe, Poc_Broj, Broj_Dok, Sifra_Dok) " _
                        & "Values(?,?,?,?) "
                    .Parameters.Clear()
                    .Parameters.Add(New SqlCeParameter("Sifra_Oe", SqlDbType.SmallInt))
                    .Parameters.Add(New SqlCeParameter("Poc_Broj", SqlDbType.Int))
                    .Parameters.Add(New SqlCeParameter("Broj_Dok", SqlDbType.Int))
                    .Parameters.Add(New SqlCeParameter("Sifra_Dok", SqlDbType.SmallInt))
                    .Prepare()
                End With
            Catch ex As SqlCeException
                UnvCE.PrikaziCEGreska(ex)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns True whenever ExecuteNonQuery completes without an exception. The affected-row count
    ''' is not checked.
    ''' </summary>
    Public Shared Function ZacuvajBrDok(ByVal BrDokSite As BrDokPolinja) As Boolean
        ZacuvajBrDok = False
        PodgotviZacuvajBrDok()
        With cmdZacuvajBrDok
            Try
                .Parameters(0).Value = BrDokSite.Sifra_Oe
                .Parameters(1).Value = BrDokSite.Poc_Broj
                .Parameters(2).Value = BrDokSite.Broj_Dok
                .Parameters(3).Value = BrDokSite.Sifra_Dok
                .ExecuteNonQuery()
                ZacuvajBrDok = True
            Catch ex As SqlCeException
                UnvCE.PrikaziCEGreska(ex)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End With
    End Function

    Private Shared Sub PodgotviIzmeniBrDok()
        If Not cmdIzmeniBrDok Is Nothing Then
        Else
            cmdIzmeniBrDok = New SqlCeCommand
            Try
                With cmdIzmeniBrDok
                    .Connection = cn
                    .CommandType = CommandType.Text
                    ' Sifra_Oe can itself be changed. The fourth placeholder carries the original
                    ' key that selects the row, and Sifra_Dok is not updated.
                    .CommandText = "Update eBrDok set Sifra_oe=?,Poc_Broj=?,Broj_Dok=? " _
                       & "Where Sifra_Oe=?"
                    .Parameters.Clear()
                    .Parameters.Add(New SqlCeParameter("Sifra_Oe", SqlDbType.SmallInt))
                    .Parameters.Add(New SqlCeParameter("Poc_Broj", SqlDbType.Int))
                    .Parameters.Add(New SqlCeParameter("Broj_Dok", SqlDbType.Int))
                    .Parameters.Add(New SqlCeParameter("Sifra_Oe_Orig", SqlDbType.SmallInt))

                    .Prepare()
                End With
            Catch ex As SqlCeException
                UnvCE.PrikaziCEGreska(ex)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' OrigSifOe is converted to a number for the WHERE key. The result is True even when no row
    ''' matched, because the row count is ignored.
    ''' </summary>
    Public Shared Function IzmeniBrDok(ByVal OrigSifOe As String, ByVal BrDokSite As BrDokPolinja) As Boolean
        Dim wOK As Boolean = False
        PodgotviIzmeniBrDok()
        With cmdIzmeniBrDok
            Try
                .Parameters(0).Value = BrDokSite.Sifra_Oe
                .Parameters(1).Value = BrDokSite.Poc_Broj
                .Parameters(2).Value = BrDokSite.Broj_Dok
                .Parameters(3).Value = Konv.TxtVoInt(OrigSifOe)
                .ExecuteNonQuery()
                wOK = True
            Catch ex As SqlCeException
                UnvCE.PrikaziCEGreska(ex)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End With
        IzmeniBrDok = wOK
    End Function

    ''' <summary>
    ''' Builds a row with the full code "81" or, when wSkraten is set, the short code "1", and uses
    ''' the same number for both Poc_Broj and Broj_Dok. If a row is found under wOrigOe (any first
    ''' row when wOrigOe is empty), that row's actual Sifra_Oe is used as the update key. For
    ''' example, with wOrigOe "" and an existing unit 3, rows where Sifra_Oe=3 are rewritten. If no
    ''' row is found, the new row is inserted.
    ''' </summary>
    Public Shared Function AzurBrDok1(ByVal wOrigOe As String, ByVal wSifOe As String, ByVal wBrojDok As String, _
                                     ByVal wSkraten As Boolean) As Boolean
        Dim wBrDokSite As BrDokPolinja
        Dim wExBrDokTab As BrDokPolinja
        Dim wSifraDok As String
        If wSkraten Then
            wSifraDok = KratkaSifDok(OsnovenTipDok())
        Else
            wSifraDok = OsnovenTipDok()
        End If
        wBrDokSite.Sifra_Oe = Konv.TxtVoInt(wSifOe)
        wBrDokSite.Sifra_Dok = Konv.TxtVoInt(wSifraDok)
        wBrDokSite.Poc_Broj = Konv.TxtVoInt(wBrojDok)
        wBrDokSite.Broj_Dok = Konv.TxtVoInt(wBrojDok)

        If BazaBrDokCE.ZemiStr(wOrigOe, wExBrDokTab) Then
            AzurBrDok1 = BazaBrDokCE.IzmeniBrDok(wExBrDokTab.Sifra_Oe.ToString, wBrDokSite)
        Else
            AzurBrDok1 = BazaBrDokCE.ZacuvajBrDok(wBrDokSite)
        End If
    End Function


    ''' <summary>
    ''' Uses a one-off command that is not cached, so it is disposed here on both the success and
    ''' the error path.
    ''' </summary>
    Public Shared Function BrisiSiteZapisi() As Boolean
        Dim wOK As Boolean = False
        Dim cmdcom As New SqlCeCommand
        With cmdcom
            .Connection = cn
            .CommandType = CommandType.Text
            .CommandText = "DELETE FROM eBrDok"
            .Parameters.Clear()
            Try
                .ExecuteNonQuery()
                wOK = True
            Catch ex As SqlCeException
                UnvCE.PrikaziCEGreska(ex)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End With
        cmdcom.Dispose()
        BrisiSiteZapisi = wOK
    End Function

    ''' <summary>
    ''' Finds the 1-based position among permitted slots. For example, if slots 2, 5 and 7 are
    ''' permitted, a request for 2 returns 5. A request of 0, or one larger than the number of
    ''' permitted slots, returns -1.
    ''' </summary>
    Public Shared Function DajRedenPopolnetTip(ByVal wBaraReden As Integer) As Integer
        Dim wRedenDozvol As Integer = 0
        Dim I As Integer
        For I = 0 To 9
            If bSiteVidoviDok(I).Dozvolen Then
                wRedenDozvol += 1
                If wRedenDozvol = wBaraReden Then
                    DajRedenPopolnetTip = I
                    Exit Function
                End If
            End If
        Next
        DajRedenPopolnetTip = -1
    End Function

    Public Shared Function DozvTipFakturiSirok() As String
        DozvTipFakturiSirok = DozvTipOdTipSirok("F")
    End Function
    Public Shared Function DozvTipNarackiSirok() As String
        DozvTipNarackiSirok = DozvTipOdTipSirok("N")
    End Function

    ''' <summary>
    ''' Builds a comma-separated list of full codes for permitted slots of the given kind. For
    ''' example, if slots 1 and 4 are permitted with "F", the result is "81,84". Indices 0..9 never
    ''' equal SifraUplata, so every code gets the "8" prefix.
    ''' </summary>
    Private Shared Function DozvTipOdTipSirok(ByVal wTip As String) As String
        Dim wStr As String
        Dim wPrvJas As Boolean = True
        Dim I As Integer
        wStr = ""
        For I = 0 To 9
            If bSiteVidoviDok(I).Dozvolen _
            AndAlso bSiteVidoviDok(I).FakturaNaracka = wTip Then
                If wPrvJas Then
                    wPrvJas = False
                Else
                    wStr &= ","
                End If
                wStr &= VistSifDok(I.ToString)
            End If
        Next
        DozvTipOdTipSirok = wStr
    End Function


    ''' <summary>
    ''' Exposes the shared string exactly as stored.
    ''' </summary>
    Public Shared ReadOnly Property DozvTipKakoString() As String
        Get
            DozvTipKakoString = bDozvTipKakoString
        End Get
    End Property

End Class
