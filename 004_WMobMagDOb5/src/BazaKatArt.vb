' Reads article data from SQL Server in four ways: a detailed lookup of one article by barcode or
' code through SP_ArtKod_Detali, a next-entry lookup by code or name, a name-pattern search, and
' the KolkuDrg value for one article. Every method except ZemiKolkuDrg uses the caller's
' connection when one is passed. Otherwise it opens its own with KonektirajSeServer, resets it
' with ResetKonekcijaSQL on failure and releases it with ZatvoriServerSQL at the end, so it never
' closes a connection it does not own. Errors are shown in message boxes and reported through the
' return value. The public name-search overloads of ZemiStr all delegate to one private worker,
' which either fills a DataSet or builds an ArtPolinja array.
Imports WMobMagDOb5.UnvSQL
Imports System.Data.SqlClient

Public Class BazaKatArt

    ''' <summary>
    ''' Name of the DataSet table that the name search fills, so callers reading the result look for
    ''' this table name.
    ''' </summary>
    Public Shared ImeTabelaVoDataSet As String = "sKatart"

#Region " TIPOVI "
    ''' <summary>
    ''' Record for one article. Within this class only Sifra_Art, ImeArt, Cena and Sostojba are ever
    ''' assigned: by DodeliPolinja, and the first two by the next-entry ZemiStr.
    ''' </summary>
    Public Structure ArtPolinja
        Public Sifra_Art, ImeArt, EdMera, Nom As String
        Public Cena, Sostojba, ProcOsn, SodrziEd As Decimal
        Public ImaKomerc As Int32
        Public Tezina As Single
        Public ProcAlk, MalCena, GotCena As Decimal
        Public Sifra_Amb As String
        Public KolkuDrg As Decimal
        Public Rabat_Dali As String
        Public Reden_Broj As Int32
        Public SpecOzn As String
        Public OptZal As String
    End Structure
#End Region

#Region " PREBARUVANJE "
    ''' <summary>
    ''' Returns True only when the stored procedure yields a row; the ByRef outputs are filled from
    ''' that first row and are left untouched when no row comes back. wPadna separates an exception
    ''' (True) from a plain not-found (False), and error text is appended to wPorakaGreska rather
    ''' than replacing it.
    ''' </summary>
    Public Shared Function NajdiArtiklUnv(ByVal cnSpremna As SqlConnection, _
                                          ByVal wSifOe As String, ByVal wNom As String, ByRef wSifArt As String, _
                                          ByVal Sifra_Dob As String, ByRef wImeArt As String, ByRef wPorakaGreska As String, _
                                          ByRef wUces As Decimal, ByRef wDokCena As Decimal, _
                                          ByRef wMagCena As Decimal, ByRef wImaKomerc As Decimal, _
                                          ByRef wProcOsn As Decimal, ByRef Sifra_Tar As String, _
                                          ByRef wEdMera As String, ByRef wPadna As Boolean, _
                                          ByVal OpcDrziKonekcija As Boolean, ByRef wDozvArt As String, _
                                          ByRef wSifra_Dob As String, _
                                          ByRef wBarKodOdBaza As String, _
                                          Optional ByRef wZalihaOdOe As Decimal = 0, _
                                          Optional ByRef wOptZal As Decimal = 1, _
                                          Optional ByVal DaliPecEtik As Boolean = False, _
                                          Optional ByRef BrojTrgKniga As String = "") As Boolean

        Dim cn As SqlClient.SqlConnection
        Dim cmGet As SqlClient.SqlCommand

        NajdiArtiklUnv = False

        wPadna = False
        ' With neither a barcode nor a code there is nothing to look up, so the method returns
        ' before touching the database, and wPadna stays False, so the caller sees not-found
        ' rather than a failure.
        If wNom.Trim = "" AndAlso wSifArt.Trim = "" Then
            NajdiArtiklUnv = False
            Exit Function
        End If

        ' Ownership of the connection is decided here, and the checks on cnSpremna later decide
        ' whether this method resets or closes it.
        If cnSpremna Is Nothing Then
            If KonektirajSeServer(cn, OpcDrziKonekcija) = False Then
                NajdiArtiklUnv = False
                Exit Function
            End If
        Else
            cn = cnSpremna
        End If

        cmGet = New SqlClient.SqlCommand
        Dim rdGet As SqlClient.SqlDataReader
        Try
            With cmGet
                .CommandType = CommandType.StoredProcedure
                .CommandText = "SP_ArtKod_Detali"
                .Connection = cn
                ' Brisenje na parametri
                .Parameters.Clear()

                ' Definiranje na parametri
                .Parameters.Add(New SqlClient.SqlParameter("@Sifra_Oe", wSifOe))
                ' Blank inputs are sent as DBNull so the procedure sees them as absent; Sifra_Dob
                ' is tested without Trim, so a value of spaces is passed through as-is.
                .Parameters.Add(New SqlClient.SqlParameter("@Nom", IIf(wNom.Trim = "", DBNull.Value, wNom)))
                .Parameters.Add(New SqlClient.SqlParameter("@Sifra_Art", IIf(wSifArt.Trim = "", DBNull.Value, wSifArt)))
                .Parameters.Add(New SqlClient.SqlParameter("@Sifra_Dob", IIf(Sifra_Dob = "", DBNull.Value, Sifra_Dob)))
                .Parameters.Add(New SqlClient.SqlParameter("@DanCenaKatDob", DanCenaKatDob))
                .Parameters.Add(New SqlClient.SqlParameter("@DanCenaNabCKatArt", DanCenaNabCKatArt))
                .Parameters.Add(New SqlClient.SqlParameter("@VratiDokCena", VratiDokCena))
                .Parameters.Add(New SqlClient.SqlParameter("@VratiMagCena", VratiMagCena))
                .Parameters.Add(New SqlClient.SqlParameter("@ProvDozvart", ProvDozvArt))
                ' These parameters are added only when the shared settings ask for them, so the
                ' procedure must cope with them being absent.
                If Konv.ObjVoInt(ZalOdDrugaOE) <> 0 Then
                    .Parameters.Add(New SqlClient.SqlParameter("@ZalOdDrugaOe", Konv.ObjVoInt(ZalOdDrugaOE)))
                End If
                If Konv.ObjVoStr(ProvOptZal).Trim = "D" Then
                    .Parameters.Add(New SqlClient.SqlParameter("@ProvOptZal", "D"))
                ElseIf Konv.ObjVoStr(ProvOptZal).Trim = "2" Then
                    .Parameters.Add(New SqlClient.SqlParameter("@ProvOptZal", "2"))
                End If

                ' The trade-book number is requested only when printing labels with the language
                ' set to HR; otherwise the column is normally missing and the Try at BrojTrgKniga
                ' falls back to "".
                If DaliPecEtik = True AndAlso Jazik = Jazici.HR Then
                    .Parameters.Add(New SqlClient.SqlParameter("@DaliBrojTrgKniga", "D"))
                End If

                .Parameters.Add(New SqlClient.SqlParameter("@Greska", SqlDbType.Int))
                .Parameters("@Greska").Direction = ParameterDirection.ReturnValue


                ' Polnenje na rawdata
                rdGet = .ExecuteReader
                If rdGet.Read Then
                    ' Only the first row is read even if the procedure returns several.
                    wSifArt = Convert.ToString(rdGet("sifra_art"))
                    wImeArt = Convert.ToString(rdGet("imeart"))
                    Sifra_Tar = Convert.ToString(rdGet("Sifra_Tar"))
                    wImaKomerc = Konv.ObjVoDec(Konv.ObjVoStr(rdGet("ImaKomerc")))
                    wUces = Konv.ObjVoDec(Konv.ObjVoStr(rdGet("Uces")))
                    ' The column mapping crosses over: wDokCena takes column Nabavna and wMagCena
                    ' takes column DokCena.
                    wDokCena = Konv.ObjVoDec(Konv.ObjVoStr(rdGet("Nabavna")))
                    wMagCena = Konv.ObjVoDec(Konv.ObjVoStr(rdGet("DokCena")))
                    wProcOsn = Konv.ObjVoDec(Konv.ObjVoStr(rdGet("ProcOsn")))
                    wEdMera = Convert.ToString(rdGet("EdMera"))
                    wDozvArt = Konv.ObjVoStr(rdGet("DozvArt"))
                    wSifra_Dob = Konv.ObjVoStr(rdGet("Sifra_Dob"))
                    wBarKodOdBaza = Convert.ToString(rdGet("BarKodOdBaza"))
                    ' These columns depend on the options sent, so a missing column or a value
                    ' that cannot be converted is caught and replaced with 0 or "". A missing
                    ' OptZal gives 0, not the parameter's default of 1.
                    Try
                        wOptZal = Convert.ToDecimal(rdGet("OptZal"))
                    Catch ex As Exception
                        wOptZal = 0
                    End Try

                    Try
                        wZalihaOdOe = Konv.ObjVoDec(Konv.ObjVoStr(rdGet("ZalihaOdOe")))
                    Catch ex As Exception
                        wZalihaOdOe = 0
                    End Try

                    Try
                        BrojTrgKniga = Konv.ObjVoStr(rdGet("Broj_TrgKniga"))
                    Catch ex As Exception
                        BrojTrgKniga = ""
                    End Try

                    ' Optional markup on the purchase price for one chosen supplier, matched
                    ' against the Sifra_Dob argument rather than the supplier the row returned:
                    ' with ProcNabCenaZaDob = 5 and a price of 200, wDokCena becomes 200 * 1.05 =
                    ' 210.
                    If ProcNabCenaZaDob > 0 AndAlso _
                       SifraDobZaProcNabCena = Sifra_Dob Then
                        wDokCena = wDokCena * (1 + ProcNabCenaZaDob / 100)
                    End If

                    NajdiArtiklUnv = True
                End If
                rdGet.Close()
            End With
        Catch ex As Exception
            ' On failure the reader is closed if it was opened, the message is shown, only a
            ' connection this method opened is reset, and wPadna tells the caller this was an
            ' error, not a miss.
            wPorakaGreska += ex.Message
            Try
                If rdGet IsNot Nothing Then
                    rdGet.Close()
                End If
            Catch
            End Try
            MsgBox(ex.Message)
            NajdiArtiklUnv = False
            If cnSpremna Is Nothing Then
                ResetKonekcijaSQL()
            End If
            wPadna = True
        End Try
        ' Runs on both the success and the error paths, and releases only a connection this method
        ' opened itself.
        If cnSpremna Is Nothing Then ZatvoriServerSQL(False, OpcDrziKonekcija)

    End Function

    '================================================================================
    '======================== ZemiStr ===============================================
    '================================================================================
    Public Shared Function ZemiStr(ByVal SifArt As String, ByVal PoIme As Boolean, ByRef ArtSite As ArtPolinja, ByVal cnSpremna As SqlClient.SqlConnection, ByVal OpcDrziKonekcija As Boolean) As Boolean
        ' Finds the article after SifArt: by code through sp_lkpSleden in mode TOCEN with
        ' alphanumeric codes disallowed, or, when PoIme is set, by name through sp_lkpSleden_Ime
        ' in mode SledenEdnakov. Only Sifra_Art and ImeArt of ArtSite are overwritten.
        Dim cn As SqlClient.SqlConnection
        Dim cmInsUpd As SqlClient.SqlCommand

        ZemiStr = False

        cmInsUpd = New SqlClient.SqlCommand
        Dim imeProc As String = "sp_lkpSleden"
        Dim parSifPolje As String = "@Sifra"
        Dim parNacinLkp As String = "TOCEN"
        ' The connection is obtained before the lookup mode is chosen; if it cannot be opened the
        ' method returns False at once.
        If cnSpremna Is Nothing Then
            If KonektirajSeServer(cn, OpcDrziKonekcija) = False Then
                ZemiStr = False
                Exit Function
            End If
        Else
            cn = cnSpremna
        End If

        If PoIme Then
            imeProc = "sp_lkpSleden_Ime"
            parSifPolje = "@Ime"
            parNacinLkp = "SledenEdnakov"
        End If

        Try
            With cmInsUpd
                .CommandType = CommandType.StoredProcedure
                .CommandText = imeProc
                .Connection = cn
                ' Brisenje na parametri
                .Parameters.Clear()

                ' Definiranje na parametri
                .Parameters.Add(New SqlClient.SqlParameter(parSifPolje, SifArt))
                .Parameters.Add(New SqlClient.SqlParameter("@Tabela", "KATART"))
                .Parameters.Add(New SqlClient.SqlParameter("@Nacin", parNacinLkp))
                If PoIme Then
                Else
                    .Parameters.Add(New SqlClient.SqlParameter("@AlfaMoze", "N"))
                End If
                ' Output parameters are fixed-length Char, so the returned values come back
                ' space-padded and are trimmed below; each is preset to "" before execution.
                .Parameters.Add(New SqlClient.SqlParameter("@SlednaSifra", SqlDbType.Char, 6))
                .Parameters("@SlednaSifra").Direction = ParameterDirection.Output
                .Parameters("@SlednaSifra").Value = ""

                .Parameters.Add(New SqlClient.SqlParameter("@SlednoIme", SqlDbType.Char, 70))
                .Parameters("@SlednoIme").Direction = ParameterDirection.Output
                .Parameters("@SlednoIme").Value = ""

                .Parameters.Add(New SqlClient.SqlParameter("@SlednoIme2", SqlDbType.Char, 70))
                .Parameters("@SlednoIme2").Direction = ParameterDirection.Output
                .Parameters("@SlednoIme2").Value = ""

                .Parameters.Add(New SqlClient.SqlParameter("@Greska", SqlDbType.Int))
                .Parameters("@Greska").Direction = ParameterDirection.ReturnValue

                .ExecuteNonQuery()

                ' Dodeluvanje vo promenlivi
                Dim SledSifra As String = Convert.ToString(.Parameters("@SlednaSifra").Value).Trim

                Dim SledIme As String = Convert.ToString(.Parameters("@SlednoIme").Value).Trim
                Dim SledIme2 As String = Konv.ObjVoStr(.Parameters("@SlednoIme2").Value).Trim

                ArtSite.Sifra_Art = SledSifra
                ArtSite.ImeArt = SledIme

            End With
            ' True means the procedure ran without error, even if it returned an empty code, so
            ' callers must check ArtSite.Sifra_Art themselves.
            ZemiStr = True

        Catch ex As Exception
            MessageBox.Show(ex.Message)
            If cnSpremna Is Nothing Then
                ResetKonekcijaSQL()
            End If
        End Try

        If cnSpremna Is Nothing Then ZatvoriServerSQL(False, OpcDrziKonekcija)

    End Function

    ''' <summary>
    ''' Name search into a DataSet. When filling a DataSet the worker's counter is never advanced,
    ''' so this returns -1 even when rows were loaded, and callers must count the rows of table
    ''' sKatart instead.
    ''' </summary>
    Public Shared Function ZemiStr(ByVal ImeArtPoc As String, ByVal OdPocetok As Boolean, ByVal MaxZapisi As Integer, _
                                   ByVal VoDataSet As DataSet, _
                                   ByVal cnSpremna As SqlClient.SqlConnection, ByVal OpcDrziKonekcija As Boolean) As Int32

        ZemiStr = ZemiStr(True, ImeArtPoc, OdPocetok, MaxZapisi, _
                          Nothing, VoDataSet, False, _
                          cnSpremna, OpcDrziKonekcija)

    End Function

    ''' <summary>
    ''' Name search into an array. Returns the index of the last element filled, so 3 matches give 2
    ''' and no match or an error gives -1.
    ''' </summary>
    Public Shared Function ZemiStr(ByVal ImeArtPoc As String, ByVal OdPocetok As Boolean, ByVal MaxZapisi As Integer, _
                                   ByRef ArtSiteNiza() As ArtPolinja, _
                                   ByVal cnSpremna As SqlClient.SqlConnection, ByVal OpcDrziKonekcija As Boolean) As Int32

        ZemiStr = ZemiStr(False, ImeArtPoc, OdPocetok, MaxZapisi, ArtSiteNiza, Nothing, False, cnSpremna, OpcDrziKonekcija)

    End Function

    ''' <summary>
    ''' DataSet variant that also forwards Skrateno to the worker.
    ''' </summary>
    Public Shared Function ZemiStr(ByVal ImeArtPoc As String, ByVal OdPocetok As Boolean, ByVal MaxZapisi As Integer, _
                                   ByVal VoDataSet As DataSet, ByVal Skrateno As Boolean, _
                                   ByVal cnSpremna As SqlClient.SqlConnection, ByVal OpcDrziKonekcija As Boolean) As Int32

        ZemiStr = ZemiStr(True, ImeArtPoc, OdPocetok, MaxZapisi, _
                          Nothing, VoDataSet, Skrateno, cnSpremna, OpcDrziKonekcija)

    End Function

    ''' <summary>
    ''' Shared worker for the name-search overloads. VratiVoDataSet selects between filling
    ''' VoDataSet and building ArtSiteNiza, and the stock figures come from the unit
    ''' BazaKonfigCE.TekOpcii.Sifra_OE_Pak.
    ''' </summary>
    Private Shared Function ZemiStr(ByVal VratiVoDataSet As Boolean, ByVal ImeArtPoc As String, _
                                    ByVal OdPocetok As Boolean, ByVal MaxZapisi As Integer, _
                                    ByRef ArtSiteNiza() As ArtPolinja, _
                                    ByRef VoDataSet As DataSet, ByVal Skrateno As Boolean, _
                                    ByVal cnSpremna As SqlClient.SqlConnection, _
                                    ByVal OpcDrziKonekcija As Boolean) As Int32

        Dim cn As SqlClient.SqlConnection
        Dim cmGet As SqlClient.SqlCommand
        ' brojac holds the last filled array index, not a count, which is why -1 means empty.
        Dim brojac As Int32 = -1
        cmGet = New SqlClient.SqlCommand

        ZemiStr = -1
        If cnSpremna Is Nothing Then
            If KonektirajSeServer(cn, OpcDrziKonekcija) = False Then
                ' A failed connect returns -1, the same value as no rows or an error.
                ZemiStr = -1
                Exit Function
            End If
        Else
            cn = cnSpremna
        End If

        Try
            With cmGet
                .Connection = cn
                .CommandType = CommandType.Text

                Dim iminapoc As String
                ' Prefix or contains match: for the input "mle", OdPocetok gives "mle%" and
                ' otherwise "%mle%".
                If OdPocetok Then
                    iminapoc = ImeArtPoc & "%"
                Else
                    iminapoc = "%" & ImeArtPoc & "%"
                End If

                ' Constant text spliced into the WHERE clause; the user-supplied values reach the
                ' query only as parameters.
                Dim whereNeAktivni As String = " (1 = 1) "

                Dim upCelo As String = Nothing

                ' When AdjNasiBukvi_Z_S_C returns True it supplies an alternative form in upCelo,
                ' which gets the same wildcard treatment and is matched with OR against the
                ' original.
                If UnvBazi.AdjNasiBukvi_Z_S_C(ImeArtPoc, upCelo) Then
                    If OdPocetok Then
                        upCelo = upCelo & "%"
                    Else
                        upCelo = "%" & upCelo & "%"
                    End If

                    ' The LEFT JOIN keeps articles that have no Soart row for the unit, so Cena
                    ' and Sostojba can be NULL, and stock is computed as Vlez minus Izlez. The
                    ' name is returned lowercased as ImeArtMali, which DodeliPolinja expects.
                    .CommandText = "Select K.Sifra_Art, lower(K.ImeArt) as ImeArtMali, S.Cena, S.Vlez - S.Izlez Sostojba From Katart K left outer join Soart S on S.Sifra_oe=@SifraOe and K.Sifra_Art=S.SifrA_Art Where " & whereNeAktivni & " and (ImeArt like @ImePoc or ImeArt like @ImeCelo) order by imeart"
                Else
                    .CommandText = "Select K.Sifra_Art, lower(K.ImeArt) as ImeArtMali, S.Cena, S.Vlez - S.Izlez Sostojba From Katart K left outer join Soart S on S.Sifra_oe=@SifraOe and K.Sifra_Art=S.SifrA_Art Where " & whereNeAktivni & " and (ImeArt like @ImePoc) order by imeart"
                End If
                .Parameters.Clear()
                .Parameters.Add(New SqlClient.SqlParameter("@SifraOe", BazaKonfigCE.TekOpcii.Sifra_OE_Pak))
                .Parameters.Add(New SqlClient.SqlParameter("@ImePoc", iminapoc))
                ' @ImeCelo is always supplied, as "" when there is no alternative form, so both
                ' query texts can share one parameter list.
                .Parameters.Add(New SqlClient.SqlParameter("@ImeCelo", If(upCelo, "")))
            End With

            If VratiVoDataSet Then
                Dim daKlienti As New SqlClient.SqlDataAdapter
                daKlienti.SelectCommand = cmGet
                ' Fill adds rows to the sKatart table of the given DataSet, creating the table if
                ' needed; brojac is left at -1 on this path.
                daKlienti.Fill(VoDataSet, ImeTabelaVoDataSet)
            Else
                Dim rdGet As SqlClient.SqlDataReader
                rdGet = cmGet.ExecuteReader
                brojac = -1
                While rdGet.Read
                    brojac += 1
                    '-----------------------------------------------------------

                    ReDim Preserve ArtSiteNiza(brojac)
                    DodeliPolinja(ArtSiteNiza(brojac), rdGet)
                    '-----------------------------------------------------------
                End While
                rdGet.Close()

            End If ' VratiVoDataSet
        Catch ex As SqlClient.SqlException
            ' Any failure discards the count, so the caller gets -1 even if some array elements
            ' were already filled.
            brojac = -1
            MessageBox.Show(ex.Message)
            If cnSpremna Is Nothing Then
                ResetKonekcijaSQL()
            End If
        Catch ex As Exception
            brojac = -1
            MessageBox.Show(ex.Message)
            If cnSpremna Is Nothing Then
                ResetKonekcijaSQL()
            End If
        End Try

        If cnSpremna Is Nothing Then ZatvoriServerSQL(False, OpcDrziKonekcija)
        ' Set last, so that every path, including the error paths, returns the value of brojac.
        ZemiStr = brojac
    End Function

    ''' <summary>
    ''' Copies the four columns produced by the name-search query into one record. The trailing Trim
    ''' removes padding from the code and the name, and the two amounts go through Konv.TxtVoDec,
    ''' including NULLs from the LEFT JOIN.
    ''' </summary>
    Private Shared Sub DodeliPolinja(ByRef ArtSite As ArtPolinja, ByVal SqlRead As SqlClient.SqlDataReader)

        ArtSite.Sifra_Art = Konv.ObjVoStr(SqlRead("Sifra_Art")).Trim
        ArtSite.ImeArt = Convert.ToString(SqlRead("ImeArtMali")).Trim
        ArtSite.Cena = Konv.TxtVoDec(Konv.ObjVoStr(SqlRead("Cena")))
        ArtSite.Sostojba = Konv.TxtVoDec(Konv.ObjVoStr(SqlRead("Sostojba")))
    End Sub

#End Region

#Region " ZEMANJE NANEGATIVA OD MATIC "
    ''' <summary>
    ''' Always opens and closes its own connection. If sp_PodigniMatic returns several rows the last
    ''' one wins, and if it returns none KolkuDrg keeps its incoming value while the method still
    ''' returns True.
    ''' </summary>
    Public Shared Function ZemiKolkuDrg(ByVal SifArt As String, ByRef KolkuDrg As Decimal) As Boolean
        Dim cn As SqlClient.SqlConnection
        Dim cmGet As SqlClient.SqlCommand
        Dim rdGet As SqlClient.SqlDataReader

        ZemiKolkuDrg = False

        cmGet = New SqlClient.SqlCommand
        Dim imeProc As String = "sp_PodigniMatic"

        ' Opened with OpcDrziKonekcija False, matching the ZatvoriServerSQL(False, False) call at
        ' the end.
        If KonektirajSeServer(cn, False) = False Then
            ZemiKolkuDrg = False
            Exit Function
        End If

        Try
            With cmGet
                .CommandType = CommandType.StoredProcedure
                .CommandText = imeProc
                .Connection = cn
                ' Brisenje na parametri
                .Parameters.Clear()

                ' Definiranje na parametri
                .Parameters.Add(New SqlClient.SqlParameter("@Tabela", "KATART"))
                .Parameters.Add(New SqlClient.SqlParameter("@Sifra", SifArt))

                ' Polnenje na rawdata
                rdGet = .ExecuteReader
            End With

            ' Dodeluvanje vo promenlivi
            With rdGet
                While .Read
                    KolkuDrg = Konv.ObjVoDec(.Item("KolkuDrg"))
                End While
                .Close()
            End With
            ZemiKolkuDrg = True
        Catch ex As Exception
            Try
                ' rdGet is still Nothing if ExecuteReader itself failed; the inner Try absorbs
                ' that case.
                rdGet.Close()
            Catch
            End Try
            MessageBox.Show(ex.Message)
            ResetKonekcijaSQL()
        End Try

        ' Reached after both success and error, so the connection opened above is released either
        ' way.
        ZatvoriServerSQL(False, False)

    End Function

#End Region

End Class
