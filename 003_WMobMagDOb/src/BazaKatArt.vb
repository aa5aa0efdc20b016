' Looks up one article in the database through stored procedures and hands its name, tariff code,
' unit, prices and percentages back through ByRef arguments, returning True only when the
' procedure yields a row. All three shared functions use the same connection pattern: a connection
' supplied by the caller is used and left open, while a missing one is opened here with
' KonektirajSeServer and closed again with ZatvoriServerSQL before returning. On any exception
' each function adds text to wPorakaGreska, shows a message box, resets a self-opened connection
' and sets wPadna. A False result with wPadna still False therefore means blank input, a failed
' connect or no matching row.
Imports System.Data.SqlClient
Public Class BazaKatArt

    ''' <summary>
    ''' Finds an article by its Nom value within organisational unit wSifOe; only the first row the
    ''' procedure returns is read.
    ''' </summary>
    Public Shared Function NajdiArtiklPoNom_QWE(ByVal cnSpremna As SqlClient.SqlConnection, _
                               ByVal wSifOe As String, _
                               ByVal wNom As String, _
                               ByRef wSifArt As String, _
                               ByRef wImeArt As String, _
                               ByRef wPorakaGreska As String, _
                               ByRef wUces As Decimal, _
                               ByRef wDokCena As Decimal, _
                               ByRef wMagCena As Decimal, _
                               ByRef wImaKomerc As Decimal, _
                               ByRef wProcOsn As Decimal, _
                               ByRef Sifra_Tar As String, _
                               ByRef wEdMera As String, _
                               ByRef wPadna As Boolean, _
                               ByVal OpcDrziKonekcija As Boolean) As Boolean

        Dim cnNovaSql As SqlClient.SqlConnection
        Dim dr As SqlClient.SqlDataReader
        Dim cmdSqlComm As SqlClient.SqlCommand
        Dim opced As Boolean = False

        ' Cleared first so that the early exits below report "not found" rather than "failed".
        wPadna = False

        ' A blank or all-space Nom returns False without touching the database, so the outputs
        ' keep whatever the caller passed in.
        If wNom.Trim = "" Then
            NajdiArtiklPoNom_QWE = False
            Exit Function
        End If

        ' Connection ownership decides the cleanup: only a connection opened here is later reset
        ' or closed, with OpcDrziKonekcija passed through to both calls.
        If cnSpremna Is Nothing Then
            If KonektirajSeServer(cnNovaSql, OpcDrziKonekcija) = False Then
                NajdiArtiklPoNom_QWE = False
                Exit Function
            End If
        Else
            cnNovaSql = cnSpremna
        End If

        cmdSqlComm = New SqlClient.SqlCommand

        Try

            With cmdSqlComm
                .CommandType = CommandType.StoredProcedure
                .CommandText = "SP_ArtKod_Detali"
                .Connection = cnNovaSql
                .Parameters.Clear()
                .Parameters.Add(New SqlClient.SqlParameter("@Sifra_Oe", wSifOe))
                .Parameters.Add(New SqlClient.SqlParameter("@Nom", wNom))
                ' The procedure's return value is bound to @Greska, but the outputs are taken only
                ' from the result row.
                .Parameters.Add(New SqlClient.SqlParameter("@Greska", SqlDbType.Int))
                .Parameters.Item("@Greska").Direction = ParameterDirection.ReturnValue

                dr = .ExecuteReader
                If dr.Read Then
                    ' The output fields are assigned only when a row exists; with no row they keep
                    ' the caller's values and the function returns False.
                    wSifArt = Convert.ToString(dr.Item("sifra_art"))
                    wImeArt = Convert.ToString(dr.Item("imeart"))
                    Sifra_Tar = Convert.ToString(dr.Item("Sifra_Tar"))

                    wImaKomerc = ObjVoDec(ObjVoStr(dr.Item("ImaKomerc")))
                    ' This lookup always reports zero for wUces; only NajdiArtiklUnv reads an Uces
                    ' column.
                    wUces = 0
                    ' wDokCena is filled from the Nabavna column and wMagCena from the DokCena
                    ' column, so callers get the purchase figure in wDokCena.
                    wDokCena = ObjVoDec(ObjVoStr(dr.Item("Nabavna")))
                    wMagCena = ObjVoDec(ObjVoStr(dr.Item("DokCena")))
                    wProcOsn = ObjVoDec(ObjVoStr(dr.Item("ProcOsn")))

                    wEdMera = Convert.ToString(dr.Item("EdMera"))

                    opced = True
                End If
                ' The reader is closed before leaving the With block so a caller's shared
                ' connection can run its next command.
                dr.Close()
            End With

        Catch ex As Exception
            Dim PorakaGreskaCeli As String
            PorakaGreskaCeli = "Greska -- NajdiArtiklPoNom " + ex.Message
            ' The message is appended, not assigned, so text already in the caller's wPorakaGreska
            ' is kept.
            wPorakaGreska = wPorakaGreska + PorakaGreskaCeli
            MsgBox(PorakaGreskaCeli)
            ' Closing the reader in the error path is wrapped separately so a second failure
            ' cannot escape the handler.
            Try
                If dr IsNot Nothing Then dr.Close()
            Catch exsq As Exception
            End Try
            opced = False
            ' A connection opened by this function is reset after a failure; a caller's connection
            ' is left for the caller to handle.
            If cnSpremna Is Nothing Then ResetKonekcijaSQL()
            wPadna = True
        End Try

        ' Runs on success, not-found and error alike, closing only a connection this function
        ' opened.
        If cnSpremna Is Nothing Then ZatvoriServerSQL(False, OpcDrziKonekcija)
        NajdiArtiklPoNom_QWE = opced
    End Function

    ''' <summary>
    ''' Same lookup as NajdiArtiklPoNom_QWE but keyed by article code, so wSifArt is input only and
    ''' is not returned.
    ''' </summary>
    Public Shared Function NajdiArtiklPoSifra_QWE(ByVal cnSpremna As SqlClient.SqlConnection, _
                             ByVal wSifOe As String, _
                             ByVal wSifArt As String, _
                             ByRef wImeArt As String, _
                             ByRef wPorakaGreska As String, _
                             ByRef wUces As Decimal, _
                             ByRef wDokCena As Decimal, _
                             ByRef wMagCena As Decimal, _
                             ByRef wImaKomerc As Decimal, _
                             ByRef wProcOsn As Decimal, _
                             ByRef Sifra_Tar As String, _
                             ByRef wEdMera As String, _
                             ByRef wPadna As Boolean, _
                             ByVal OpcDrziKonekcija As Boolean) As Boolean

        Dim cnNovaSql As SqlClient.SqlConnection
        Dim dr As SqlClient.SqlDataReader
        Dim cmdSqlComm As SqlClient.SqlCommand
        Dim opced As Boolean = False

        wPadna = False

        ' A blank article code returns False before any connection is made.
        If wSifArt.Trim = "" Then
            NajdiArtiklPoSifra_QWE = False
            Exit Function
        End If

        If cnSpremna Is Nothing Then
            If KonektirajSeServer(cnNovaSql, OpcDrziKonekcija) = False Then
                NajdiArtiklPoSifra_QWE = False
                Exit Function
            End If
        Else
            cnNovaSql = cnSpremna
        End If

        cmdSqlComm = New SqlClient.SqlCommand

        Try
            With cmdSqlComm
                .CommandType = CommandType.StoredProcedure
                ' A different procedure from the Nom lookup, taking @Sifra_Art instead of @Nom.
                .CommandText = "SP_ArtKod_Detali_PoSif"
                .Connection = cnNovaSql
                .Parameters.Clear()
                .Parameters.Add(New SqlClient.SqlParameter("@Sifra_Oe", wSifOe))
                .Parameters.Add(New SqlClient.SqlParameter("@Sifra_Art", wSifArt))
                .Parameters.Add(New SqlClient.SqlParameter("@Greska", SqlDbType.Int))
                .Parameters.Item("@Greska").Direction = ParameterDirection.ReturnValue

                dr = .ExecuteReader
                If dr.Read Then
                    wImeArt = Convert.ToString(dr.Item("imeart"))
                    Sifra_Tar = Convert.ToString(dr.Item("Sifra_Tar"))

                    wImaKomerc = ObjVoDec(ObjVoStr(dr.Item("ImaKomerc")))
                    wUces = 0
                    wDokCena = ObjVoDec(ObjVoStr(dr.Item("Nabavna")))
                    ' As in the Nom lookup, the DokCena column goes to wMagCena while Nabavna goes
                    ' to wDokCena.
                    wMagCena = ObjVoDec(ObjVoStr(dr.Item("DokCena")))
                    wProcOsn = ObjVoDec(ObjVoStr(dr.Item("ProcOsn")))

                    wEdMera = Convert.ToString(dr.Item("EdMera"))

                    opced = True
                End If
                dr.Close()
            End With

        Catch ex As Exception
            Dim PorakaGreskaCeli As String
            PorakaGreskaCeli = "Greska -- NajdiArtiklPoSifra " + ex.Message
            wPorakaGreska = wPorakaGreska + PorakaGreskaCeli
            MsgBox(PorakaGreskaCeli)
            Try
                If dr IsNot Nothing Then dr.Close()
            Catch exsq As Exception
            End Try
            opced = False
            If cnSpremna Is Nothing Then ResetKonekcijaSQL()
            wPadna = True
        End Try

        ' Cleanup mirrors the Nom lookup: only a self-opened connection is closed here.
        If cnSpremna Is Nothing Then ZatvoriServerSQL(False, OpcDrziKonekcija)
        NajdiArtiklPoSifra_QWE = opced
    End Function

#Region " UnivBaza "
    ''' <summary>
    ''' General lookup that accepts either a Nom or an article code, optionally narrowed by
    ''' supplier, and also returns Uces, DozvArt and the supplier code found.
    ''' </summary>
    Public Shared Function NajdiArtiklUnv(ByVal cnSpremna As SqlClient.SqlConnection, _
                           ByVal wSifOe As String, _
                           ByVal wNom As String, _
                           ByRef wSifArt As String, _
                           ByVal Sifra_Dob As String, _
                           ByRef wImeArt As String, _
                           ByRef wPorakaGreska As String, _
                           ByRef wUces As Decimal, _
                           ByRef wDokCena As Decimal, _
                           ByRef wMagCena As Decimal, _
                           ByRef wImaKomerc As Decimal, _
                           ByRef wProcOsn As Decimal, _
                           ByRef Sifra_Tar As String, _
                           ByRef wEdMera As String, _
                           ByRef wPadna As Boolean, _
                           ByVal OpcDrziKonekcija As Boolean, _
                           ByRef wDozvArt As String, _
                           ByRef wSifra_Dob As String) As Boolean

        Dim cnNovaSql As SqlClient.SqlConnection
        Dim dr As SqlClient.SqlDataReader
        Dim cmdSqlComm As SqlClient.SqlCommand
        Dim opced As Boolean = False

        wPadna = False

        ' Input is rejected only when both keys are blank; one filled key is enough.
        If wNom.Trim = "" AndAlso wSifArt.Trim = "" Then
            NajdiArtiklUnv = False
            Exit Function
        End If

        If cnSpremna Is Nothing Then
            If KonektirajSeServer(cnNovaSql, OpcDrziKonekcija) = False Then
                NajdiArtiklUnv = False
                Exit Function
            End If
        Else
            cnNovaSql = cnSpremna
        End If

        cmdSqlComm = New SqlClient.SqlCommand

        Try
            With cmdSqlComm
                .CommandType = CommandType.StoredProcedure
                .CommandText = "SP_ArtKod_Detali"
                .Connection = cnNovaSql
                .Parameters.Clear()
                .Parameters.Add(New SqlClient.SqlParameter("@Sifra_Oe", wSifOe))
                ' Blank keys are sent as SQL NULL so the procedure can match on the other one; for
                ' example, with wNom = "  " and wSifArt = "A1", @Nom is NULL and @Sifra_Art is
                ' "A1".
                .Parameters.Add(New SqlClient.SqlParameter("@Nom", IIf(wNom.Trim = "", System.DBNull.Value, wNom)))
                .Parameters.Add(New SqlClient.SqlParameter("@Sifra_Art", IIf(wSifArt.Trim = "", System.DBNull.Value, wSifArt)))
                ' Sifra_Dob is compared without trimming, so a value of spaces is sent as given;
                ' in Visual Basic, Nothing also equals "", so it becomes NULL as well.
                .Parameters.Add(New SqlClient.SqlParameter("@Sifra_Dob", IIf(Sifra_Dob = "", System.DBNull.Value, Sifra_Dob)))

                ' These four pricing switches and ProvDozvArt are not arguments of this method, so
                ' whatever values they hold at call time are passed to the procedure.
                .Parameters.Add(New SqlClient.SqlParameter("@DanCenaKatDob", DanCenaKatDob))
                .Parameters.Add(New SqlClient.SqlParameter("@DanCenaNabCKatArt", DanCenaNabCKatArt))
                .Parameters.Add(New SqlClient.SqlParameter("@VratiDokCena", VratiDokCena))
                .Parameters.Add(New SqlClient.SqlParameter("@VratiMagCena", VratiMagCena))

                .Parameters.Add(New SqlClient.SqlParameter("@ProvDozvart", ProvDozvArt))

                .Parameters.Add(New SqlClient.SqlParameter("@Greska", SqlDbType.Int))
                .Parameters.Item("@Greska").Direction = ParameterDirection.ReturnValue

                dr = .ExecuteReader
                If dr.Read Then
                    ' wSifArt is overwritten with the code from the row, so a lookup by Nom also
                    ' returns the matching article code to the caller.
                    wSifArt = Convert.ToString(dr.Item("sifra_art"))
                    wImeArt = Convert.ToString(dr.Item("imeart"))
                    Sifra_Tar = Convert.ToString(dr.Item("Sifra_Tar"))

                    wImaKomerc = ObjVoDec(ObjVoStr(dr.Item("ImaKomerc")))
                    ' Unlike the two functions above, Uces comes from the row rather than being
                    ' set to zero.
                    wUces = ObjVoDec(ObjVoStr(dr.Item("Uces")))
                    wDokCena = ObjVoDec(ObjVoStr(dr.Item("Nabavna")))
                    wMagCena = ObjVoDec(ObjVoStr(dr.Item("DokCena")))
                    wProcOsn = ObjVoDec(ObjVoStr(dr.Item("ProcOsn")))

                    wEdMera = Convert.ToString(dr.Item("EdMera"))
                    ' DozvArt and Sifra_Dob are converted with ObjVoStr, while the name, tariff
                    ' and unit use Convert.ToString.
                    wDozvArt = ObjVoStr(dr.Item("DozvArt"))
                    wSifra_Dob = ObjVoStr(dr.Item("Sifra_Dob"))
                    opced = True
                End If
                dr.Close()
            End With

        Catch ex As Exception
            Dim PorakaGreskaCeli As String
            ' Here the raw exception text, without a function-name prefix, is appended to
            ' wPorakaGreska; the inner exception's message is added only to the message box.
            PorakaGreskaCeli = ex.Message
            wPorakaGreska = wPorakaGreska + PorakaGreskaCeli
            Dim PorakaVnatresna As String = ""
            If ex.InnerException IsNot Nothing Then PorakaVnatresna = ex.InnerException.Message
            MsgBox(PorakaGreskaCeli + "---" + vbNewLine + PorakaVnatresna, MsgBoxStyle.Critical, "Greska -- NajdiArtikl")
            Try
                If dr IsNot Nothing Then dr.Close()
            Catch exsq As Exception
            End Try
            opced = False
            If cnSpremna Is Nothing Then ResetKonekcijaSQL()
            wPadna = True
        End Try

        ' As in the other lookups, only a connection opened by this call is closed, whatever the
        ' outcome.
        If cnSpremna Is Nothing Then ZatvoriServerSQL(False, OpcDrziKonekcija)
        NajdiArtiklUnv = opced
    End Function
#End Region

End Class
