Imports System.Data.SqlClient
''' <summary>
''' Shared helpers that load a stored order (header plus lines) into value-type structures and save
''' a new order with its lines in one transaction. Every method receives an open SqlConnection from
''' its caller rather than opening one itself.
''' </summary>
Public Class BazaNaracki
    ''' <summary>
    ''' Timeout, in seconds, given to the commands that write inside the save transaction (header,
    ''' lines and document link). The read commands keep the SqlCommand default timeout.
    ''' </summary>
    Public Shared bTimeOut As Integer = 100

    ''' <summary>
    ''' Loads one order by its three-part key: the header first, then the lines. It returns True
    ''' only when both loads succeed. When the connection cannot be made, it returns False at once
    ''' and leaves both ByRef outputs untouched.
    ''' </summary>
    Public Shared Function ProveriNar(ByVal wKlucNaracki As KlucNaracki, ByRef wStavkiNar() As StavkiNar, ByRef wSitePolinjaNar As NarackaPolinja, Optional ByVal OpcDrziKonekcija As Boolean = True) As Boolean
        Dim cnTemp As SqlConnection
        Dim JavPodNaracka As Boolean = False
        ' This check runs outside the Try, so a failed connection skips both the reset and the
        ' closing call below.
        If KonektirajSeServer(cnTemp, OpcDrziKonekcija) = False Then Return False
        Try
            JavPodNaracka = PodigniNaracka(cnTemp, wKlucNaracki, wSitePolinjaNar)
            ' The lines are requested only after the header row was found. A missing header
            ' therefore never produces a lines query or its "Nema stavki" message.
            If JavPodNaracka Then JavPodNaracka = PodigniStaNaracka(cnTemp, wKlucNaracki, wStavkiNar)
            ' Either load reporting False resets the shared connection state before the close call
            ' below.
            If JavPodNaracka = False Then Call ResetKonekcijaSQL()
        Catch objExcep As Exception
            MsgBox(objExcep.Message & objExcep.GetType.ToString)
            Call ResetKonekcijaSQL()
        End Try
        ' Runs on the success, failure and exception paths alike. OpcDrziKonekcija is passed
        ' through so the close helper can decide whether to keep the connection.
        Call ZatvoriServerSQL(False, OpcDrziKonekcija)
        Return JavPodNaracka
    End Function
    ''' <summary>
    ''' Appends the three key parameters with types inferred from the Integer values. It does not
    ''' clear the collection, so both callers clear it first to avoid duplicate names.
    ''' </summary>
    Private Shared Sub ParamKlucNar(ByVal MojCmd As SqlCommand, ByVal wKlucNaracki As KlucNaracki)
        With MojCmd
            .Parameters.Add(New SqlParameter("@Sifra_Oe", wKlucNaracki.Sifra_Oe))
            .Parameters.Add(New SqlParameter("@Sifra_Nar", wKlucNaracki.Sifra_Nar))
            .Parameters.Add(New SqlParameter("@Broj_Nar", wKlucNaracki.Broj_Nar))
        End With
    End Sub
    ''' <summary>
    ''' Reads the first row returned by SP_PodigniNaracki into the ByRef header structure, then
    ''' looks up NacinZatv from TipNarac with a second command. Any extra rows are ignored.
    ''' </summary>
    Private Shared Function PodigniNaracka(ByVal cnTemp As SqlClient.SqlConnection, ByVal wKlucNaracki As KlucNaracki, ByRef wSitePolinjaNar As NarackaPolinja) As Boolean
        Dim JavPodNaracka As Boolean = False
        ' A zero in any key part counts as "no order": it returns False without touching the
        ' database or showing a message.
        If wKlucNaracki.Sifra_Oe = 0 OrElse wKlucNaracki.Sifra_Nar = 0 OrElse wKlucNaracki.Broj_Nar = 0 Then Return False
        Dim MojCmd As New SqlCommand
        Dim MojRead As SqlDataReader
        Try
            With MojCmd
                .CommandType = CommandType.StoredProcedure
                .CommandText = "SP_PodigniNaracki"
                .Connection = cnTemp
                .Parameters.Clear()
                Call ParamKlucNar(MojCmd, wKlucNaracki)
                MojRead = .ExecuteReader
            End With
            With MojRead
                ' Only a row that was actually read sets the result to True. Otherwise the user
                ' sees a message and the structure keeps its incoming values.
                If .Read Then
                    wSitePolinjaNar.NarID = ObjVoInt(MojRead("NarID"))
                    wSitePolinjaNar.Sifra_Oe = ObjVoInt(MojRead("Sifra_OE"))
                    wSitePolinjaNar.Sifra_Nar = ObjVoInt(MojRead("Sifra_Nar"))
                    wSitePolinjaNar.Broj_Nar = ObjVoInt(MojRead("Broj_Nar"))
                    wSitePolinjaNar.Identif_Br = ObjVoStr(MojRead("Identif_Br"))
                    wSitePolinjaNar.Sifra_Kup = ObjVoStr(MojRead("Sifra_Kup"))
                    wSitePolinjaNar.Sifra_Obj = ObjVoStr(MojRead("Sifra_Obj"))
                    wSitePolinjaNar.Datum_Nar = ObjVoDate(MojRead("Datum_Nar"))
                    wSitePolinjaNar.Uces = ObjVoDec(MojRead("Uces"))
                    wSitePolinjaNar.Kasa = ObjVoDec(MojRead("Kasa"))
                    wSitePolinjaNar.Rok = ObjVoInt(MojRead("Rok"))
                    wSitePolinjaNar.Toc200 = ObjVoDec(MojRead("Toc200"))
                    wSitePolinjaNar.Sifra_Pat = ObjVoStr(MojRead("Sifra_Pat"))
                    wSitePolinjaNar.DanDokCena = ObjVoStr(MojRead("DanDokCena"))
                    wSitePolinjaNar.DanMagCena = ObjVoStr(MojRead("DanMagCena"))
                    wSitePolinjaNar.Sifra_Nivo = ObjVoStr(MojRead("Sifra_Nivo"))
                    wSitePolinjaNar.Sifra_Oper = ObjVoStr(MojRead("Sifra_Oper"))
                    wSitePolinjaNar.Datum_Vnes = ObjVoDate(MojRead("Datum_Vnes"))
                    wSitePolinjaNar.Realiziran = ObjVoStr(MojRead("Realiziran"))
                    ' Cleared here because NacinZatv is not a column of the procedure's result;
                    ' the TipNarac query below fills it.
                    wSitePolinjaNar.NacinZatv = ""
                    wSitePolinjaNar.ImeKup = ObjVoStr(MojRead("ImeKup"))
                    wSitePolinjaNar.ImeOrgEd = ObjVoStr(MojRead("ImeOrg"))
                    JavPodNaracka = True
                Else
                    MsgBox("Nema takva naracka")
                End If
                ' The reader must be closed before the next command runs on the same connection,
                ' because SqlClient allows only one open reader per connection unless multiple
                ' active result sets are enabled.
                .Close()
            End With
            ' The query runs whether or not the header row was found, using whatever Sifra_Nar the
            ' structure holds at this point. The value is concatenated as an integer's text.
            Dim MojCmd2 As New SqlCommand("SELECT NacinZatv FROM TipNarac WHERE Sifra_Nar=" & wSitePolinjaNar.Sifra_Nar.ToString, cnTemp)
            wSitePolinjaNar.NacinZatv = ObjVoStr(MojCmd2.ExecuteScalar)

        Catch ex As Exception
            MsgBox("Greska -- " & MojCmd.CommandText & ex.Message)
            Try
                ' Closing is attempted only when the reader was created, and any error from
                ' closing is discarded.
                If Not MojRead Is Nothing Then MojRead.Close()
            Catch ex2 As Exception

            End Try
        End Try
        Return JavPodNaracka
    End Function
    ''' <summary>
    ''' Loads all order lines into a ByRef array that grows as rows arrive and is trimmed to the
    ''' exact row count at the end. An order with no lines yields Nothing and False.
    ''' </summary>
    Private Shared Function PodigniStaNaracka(ByVal cnTemp As SqlClient.SqlConnection, ByVal wKlucNaracki As KlucNaracki, ByRef wStavkiNar() As StavkiNar) As Boolean
        Dim JavPodNaracka As Boolean = False
        Dim MojCmd As New SqlCommand
        Dim MojRead As SqlDataReader
        Dim OdDo As Integer = 100
        ' Indices 0 to 100, so the first 101 rows fit without resizing.
        ReDim wStavkiNar(OdDo) 'prezema 100 stavki
        ' Index of the last filled element; -1 means no row has been read yet.
        Dim wBrojStav As Integer = -1

        Try
            With MojCmd
                .CommandType = CommandType.StoredProcedure
                .CommandText = "SP_PodigniStaNarac_Mob"
                .Connection = cnTemp
                .Parameters.Clear()
                Call ParamKlucNar(MojCmd, wKlucNaracki)
                ' When PrevzBezLokac is "D", a null location is sent; otherwise the packing
                ' organisation unit from TekOpcii is sent. Prices always use that unit, as the
                ' next parameter shows.
                If PrevzBezLokac = "D" Then
                    .Parameters.Add(New SqlParameter("@Lokacija", DBNull.Value))
                Else
                    .Parameters.Add(New SqlParameter("@Lokacija", TekOpcii.Sifra_OE_Pak))
                End If

                .Parameters.Add(New SqlParameter("@Sifra_OE_ZaCeni", TekOpcii.Sifra_OE_Pak))
                MojRead = .ExecuteReader
            End With
            ' Set before the loop so that only an exception (handled below) or an empty result
            ' turns the result back to False.
            JavPodNaracka = True
            With MojRead
                Do While .Read
                    wBrojStav += 1
                    ' Grows in steps of 50. For example, the 102nd row gets index 101, which
                    ' exceeds 100, so the bound becomes 150 and the existing entries are kept.
                    If wBrojStav > OdDo Then
                        OdDo += 50
                        ReDim Preserve wStavkiNar(OdDo)
                    End If
                    wStavkiNar(wBrojStav).Sifra_Art = ObjVoStr(MojRead("Sifra_Art"))
                    wStavkiNar(wBrojStav).ImeArt = ObjVoStr(MojRead("ImeArt"))
                    wStavkiNar(wBrojStav).EdMera = ObjVoStr(MojRead("EdMera"))
                    wStavkiNar(wBrojStav).Kolic = ObjVoDec(MojRead("Kolic"))
                    ' The working fields (Paketi, TempKolic, Lot, KolLot) start at zero or empty
                    ' for every loaded line.
                    wStavkiNar(wBrojStav).Paketi = 0
                    ' The column is read as an Integer and then stored in a Decimal field.
                    wStavkiNar(wBrojStav).ImaKomerc = CType(ObjVoInt(MojRead("ImaKomerc")), Decimal)
                    wStavkiNar(wBrojStav).DokCena = ObjVoDec(MojRead("DokCena"))
                    wStavkiNar(wBrojStav).Uces = ObjVoDec(MojRead("Uces"))
                    wStavkiNar(wBrojStav).POsn = ObjVoDec(MojRead("POsn"))
                    wStavkiNar(wBrojStav).PTar = ObjVoStr(MojRead("PTar"))

                    ' The location always comes from the current options, even when a null
                    ' location was sent to the procedure.
                    wStavkiNar(wBrojStav).Lokacija = TekOpcii.Sifra_OE_Pak
                    ' The stored-procedure columns Cena and DanCena fill MagCena and DanMagCena.
                    wStavkiNar(wBrojStav).MagCena = ObjVoDec(MojRead("Cena"))
                    wStavkiNar(wBrojStav).DanMagCena = ObjVoStr(MojRead("DanCena"))
                    wStavkiNar(wBrojStav).TempKolic = 0
                    wStavkiNar(wBrojStav).Lot = ""
                    wStavkiNar(wBrojStav).KolLot = 0
                Loop
                ' With no rows, the index stays at -1. The array is dropped instead of being left
                ' with 101 empty entries.
                If wBrojStav < 0 Then 'nema stavki
                    wStavkiNar = Nothing
                    MsgBox("Nema stavki")
                    JavPodNaracka = False

                Else
                    ' Trims the array so that UBound equals the row count minus one. For example,
                    ' 37 rows leave a bound of 36.
                    ReDim Preserve wStavkiNar(wBrojStav)
                End If

                .Close()
            End With


        Catch ex As Exception
            ' The command text is part of the message, which shows which procedure failed.
            MsgBox("Greska -- " & MojCmd.CommandText & ex.Message)
            JavPodNaracka = False
            Try
                If Not MojRead Is Nothing Then MojRead.Close()
            Catch ex2 As Exception

            End Try
        End Try
        Return JavPodNaracka
    End Function
    ''' <summary>
    ''' Saves a new order built from a table of line items. It reads the order type, the next number
    ''' and the prepared lines outside the transaction. It then writes the header, the lines and an
    ''' optional document link inside one transaction, which is committed only if every write
    ''' succeeded. Helper error texts collect in PorakaPrvaRacka and are shown at the end.
    ''' </summary>
    Public Shared Function ZacuvajNaracka(ByVal wTipNar As Integer, ByVal wPakLista As PakListaPolinja, ByVal tblStavkiFakt As DataTable _
                                        , ByVal wNarac As NarackaPolinja _
                                        , ByVal BrKopiiFak As String _
                                        , ByVal Sifra_Prev As String _
                                        , ByVal SakamVoSifDok As String _
                                        , Optional ByVal OpcDrziKonekcija As Boolean = True _
                                        , Optional ByVal wOpisDok As String = Nothing, Optional ByVal ImaDok As Boolean = False, Optional ByVal DokrID_Za_Narac As Integer = Nothing) As Boolean
        Dim cnTemp As SqlConnection
        Dim sTran As SqlTransaction
        Dim wSpecFormaPec, Sifra_Prim, Sprema As String
        Dim wNarID As Integer
        Dim wStavr() As BazaDokr.ZaStavr
        Dim ZaokrSpIznos, VaksRabat, ZaokrCena As Decimal
        Dim MojCmd As New SqlCommand()
        ' Replaced below by the server's date once the connection is open.
        Dim DatSoVreme As DateTime = Date.Now
        Dim JavZapisDok As Boolean = False
        Dim NarVlIzl As String = "I"
        Dim PorakaPrvaRacka As String = ""
        Dim NarunBroj As String
        Dim wPDanok1, wPDanok2, wNDanok1, wNDanok2, wMarza As Decimal
        ' These changes affect only this method's copy, because NarackaPolinja is a structure
        ' passed ByVal. DanDokCena "N" is what DodajNar later sends as @Dandokcena.
        wNarac.DanMagCena = "D"
        wNarac.DanDokCena = "N"


        If KonektirajSeServer(cnTemp, OpcDrziKonekcija) = False Then Return False
        ZaokrSpIznos = 0
        VaksRabat = 0
        ZaokrCena = 0
        wNDanok1 = 0
        wNDanok2 = 0
        wPDanok1 = 0
        wPDanok2 = 0
        wMarza = 0
        Try
            DatSoVreme = NajdiDenesOdServer(cnTemp)
            ' Fills NarVlIzl with "V" or "I" and appends any error text to PorakaPrvaRacka.
            JavZapisDok = NajdiTipNar(cnTemp, wTipNar, PorakaPrvaRacka, NarVlIzl)

            ' Returning from inside the Try skips the closing call and the message display at the
            ' end of the method.
            If JavZapisDok = False Then
                Call ResetKonekcijaSQL()
                Return False
            End If
            'NajdiNarBrNar
            JavZapisDok = NajdiNarBrNar(cnTemp, wTipNar, NarunBroj, PorakaPrvaRacka)
            If JavZapisDok = False Then
                Call ResetKonekcijaSQL()
                Return False
            End If
            ' Converts the line-item table into the wStavr array. The same call fills the ByRef
            ' totals, taxes, margin and Sprema that are passed on to DodajNar.
            JavZapisDok = BazaDokr.NapraviStavkiZaStavr(wStavr, tblStavkiFakt, cnTemp, ZaokrSpIznos, VaksRabat, ZaokrCena _
                                            , wPDanok1, wPDanok2, wPakLista.Datum, Sprema, wMarza, wNDanok1, wNDanok2, 1)
            ' This failure returns without resetting the connection and, as above, skips the
            ' closing call and the final message.
            If JavZapisDok = False Then
                Return False
            End If
            Dim SifProverista, wDat As String
            Dim FinDok As Integer

            wDat = ""
            wSpecFormaPec = ""
            Sifra_Prim = ""
            ' The packing organisation unit from the options becomes the organisation part of the
            ' new order's key.
            SifProverista = TekOpcii.Sifra_OE_Pak  'FakturirajVo
            ' The transaction starts only after all the reads, so the type and number lookups run
            ' outside it.
            sTran = cnTemp.BeginTransaction
            ' Arguments bind by position, not by name. For example, ZaokrSpIznos arrives as
            ' DodajNar's Toc200 and is sent as @Toc200, and FinDok arrives as wTipNal. On success,
            ' wNarID and NarunBroj hold the server's values.
            JavZapisDok = DodajNar(SifProverista, wTipNar, NarunBroj, wNarID, cnTemp, sTran, MojCmd, wPakLista, FinDok, ZaokrSpIznos, VaksRabat, ZaokrCena _
                                              , wNarac, PorakaPrvaRacka, wPDanok1, wPDanok2, BrKopiiFak, wSpecFormaPec, Sifra_Prim, NarVlIzl, Sprema, Sifra_Prev, DatSoVreme, wMarza, wNDanok1, wNDanok2, wOpisDok)
            If JavZapisDok = True Then
                JavZapisDok = True
                ' Lines are written only when SakamVoSifDok is blank. Otherwise only the header is
                ' saved and committed.
                If SakamVoSifDok.Trim = "" Then JavZapisDok = DodajStaNarac(SifProverista, wTipNar, NarunBroj, wNarID, cnTemp, sTran, MojCmd _
                                          , wStavr, PorakaPrvaRacka, Sifra_Prim, NarVlIzl, Sprema)
                ' The link to an existing document is made only when ImaDok is set and everything
                ' before it succeeded. A failed link makes JavZapisDok False and rolls back the
                ' whole order.
                If ImaDok = True AndAlso JavZapisDok = True Then JavZapisDok = MarkirajDokNarVrski(cnTemp, sTran, DokrID_Za_Narac, wNarID)
            End If

            If JavZapisDok = True Then
                sTran.Commit()
                ' Shows the saved key as organisation-type/number. For example, unit "3", type 7
                ' and number "15" display as "3-7/15".
                Msg.Kazi("Naracka : ", SifProverista & "-" & wTipNar & "/" & NarunBroj, True)
            Else
                Try
                    ' A rollback error is discarded, and the connection is then reset.
                    sTran.Rollback()
                Catch ex2 As Exception
                End Try
                Call ResetKonekcijaSQL()
            End If
        Catch ex As Exception
            Try
                ' Rolls back only if the transaction was started. The MsgBox is inside the same
                ' Try, so a failing rollback also suppresses that message.
                If Not sTran Is Nothing Then sTran.Rollback()
                MsgBox(ex.Message & ex.GetType.ToString)
            Catch ex2 As Exception

            End Try
            Call ResetKonekcijaSQL()
        End Try
        Call ZatvoriServerSQL(False, OpcDrziKonekcija)
        ' Shows the collected error texts after the connection has been closed, including on the
        ' success path.
        If PorakaPrvaRacka <> "" Then MessageBox.Show(PorakaPrvaRacka)
        Return JavZapisDok
    End Function
    ''' <summary>
    ''' Runs sp_MarkirajDokNarVrski inside the caller's transaction to link a document ID with the
    ''' new order ID. Any exception becomes False without a message, and the caller then rolls back.
    ''' </summary>
    Private Shared Function MarkirajDokNarVrski(ByVal cnTemp As SqlConnection, ByVal sqlTrans As SqlTransaction, ByVal DokrId As Integer, ByVal NarID As Integer) As Boolean
        Dim MojCmd As New SqlCommand
        Dim JavZapisDok As Boolean = False
        Try
            With MojCmd
                .CommandType = CommandType.StoredProcedure
                .CommandText = "sp_MarkirajDokNarVrski"
                .Connection = cnTemp
                .Transaction = sqlTrans
                .CommandTimeout = bTimeOut
                .Parameters.Clear()
                .Parameters.Add(New SqlParameter("@DokrID", DokrId))
                .Parameters.Add(New SqlParameter("@NarID", NarID))
                .ExecuteNonQuery()
                JavZapisDok = True
            End With
        Catch ex As Exception
            JavZapisDok = False
        End Try
        Return JavZapisDok
    End Function

    ''' <summary>
    ''' Reads the direction flag of an order type from TipNarac. It returns False both on an error,
    ''' which appends text to wPorakaGreska, and on a missing type, which adds no text.
    ''' </summary>
    Private Shared Function NajdiTipNar(ByVal cnTemp As SqlClient.SqlConnection, ByVal wTipNarVnes As Integer, ByRef wPorakaGreska As String, ByRef VlIzl As String) As Boolean
        Dim MojCmd As New SqlCommand
        Dim MojRead As SqlDataReader
        Dim JavZapisDok As Boolean = False
        Try
            With MojCmd
                .CommandType = CommandType.Text
                .CommandText = "Select VlIzl, DaliDev FROM TipNarac WHERE Sifra_Nar= " & wTipNarVnes.ToString
                .Connection = cnTemp
                MojRead = .ExecuteReader
                If MojRead.Read Then
                    VlIzl = ObjVoStr(MojRead("VlIzl"))
                    ' Normalises the flag: any value other than an exact "V", including empty or
                    ' lowercase "v", becomes "I".
                    If VlIzl <> "V" Then VlIzl = "I"
                    JavZapisDok = True
                Else
                    JavZapisDok = False
                End If
                MojRead.Close()
            End With
        Catch ex As Exception
            wPorakaGreska &= "Greska -- Najdi tip naracki" + ex.Message

            Try
                If Not MojRead Is Nothing Then MojRead.Close()
            Catch ex2 As Exception
            End Try
            JavZapisDok = False
        End Try
        Return JavZapisDok
    End Function
    ''' <summary>
    ''' Computes the next order number for the current organisation unit and order type. For
    ''' example, a stored Broj_Nar of 41 gives "42", and no BrNar row gives "1". Only the first row
    ''' is used.
    ''' </summary>
    Private Shared Function NajdiNarBrNar(ByVal cnTemp As SqlClient.SqlConnection, ByVal wTipNar As Integer, ByRef wBrojNar As String, ByRef wPorakaGreska As String) As Boolean
        Dim MojCmd As New SqlCommand
        Dim MojRead As SqlDataReader
        Dim JavZapisDok As Boolean = False
        Try
            With MojCmd
                .CommandType = CommandType.Text
                ' The organisation unit goes in as a parameter, while the type code is
                ' concatenated as integer text.
                .CommandText = "Select Broj_Nar from BrNar where Sifra_Oe = @Sifra_Oe and Sifra_Nar = " & wTipNar.ToString
                .Connection = cnTemp
                .Parameters.Clear()
                .Parameters.Add(New SqlParameter("@Sifra_Oe", TekOpcii.Sifra_OE_Pak))
                MojRead = .ExecuteReader
                If MojRead.Read Then wBrojNar = (ObjVoInt(MojRead("Broj_Nar")) + 1).ToString Else wBrojNar = "1"
                JavZapisDok = True
                MojRead.Close()
            End With
        Catch ex As Exception
            wPorakaGreska &= "Greska -- NajdiNarBrDok " & ex.Message

            Try
                If Not MojRead Is Nothing Then MojRead.Close()
            Catch ex2 As Exception

            End Try
            JavZapisDok = False
        End Try
        Return JavZapisDok
    End Function
    ''' <summary>
    ''' Inserts the order header through sp_ZacuvajNaracki inside the caller's transaction. The
    ''' server fills NarID and may replace the order number through the output parameters.
    ''' </summary>
    Private Shared Function DodajNar(ByVal Sifra_OE As String, ByVal Sifra_Dok As Integer, ByRef wBrojDok As String, ByRef wNarID As Integer, ByVal cnTemp As SqlClient.SqlConnection, ByVal sqlTrans As SqlTransaction _
                           , ByVal MojCmd As SqlCommand, ByVal wPakLista As PakListaPolinja, ByVal wTipNal As Integer, ByVal Toc200 As Decimal _
                           , ByVal MagVr As Decimal, ByVal MagVrDan As Decimal, ByVal wNarac As NarackaPolinja, ByRef wPorakaGreska As String _
                           , ByVal wDanok1 As Decimal, ByVal wDanok2 As Decimal, ByVal BrKopii As String _
                           , ByVal wSpecFormaPec As String, ByVal Sifra_Prim As String, ByVal VlIzl As String, ByVal Sifra_Za As String, ByVal Sifra_Prev As String _
                           , ByVal DatSoVreme As DateTime, ByVal wPDanok1 As Decimal, ByVal wPDanok2 As Decimal, ByVal wMarza As Decimal, ByVal wOpisDok As String) As Boolean

        Dim DodNar As Boolean = False
        Dim Greska As Integer
        Dim BrojDok As String
        Dim Opis As String
        Dim MagBroj As Integer
        Dim TocKurs, TempVredNar As Decimal
        TempVredNar = 0
        TocKurs = 1
        MagBroj = 1000
        BrojDok = ""
        Opis = "pak.l. " & wPakLista.Broj_Pak
        Dim Identif_Br As String = ObjVoStr(wNarac.Identif_Br)
        Dim Sifra_Kup As String = ObjVoStr(wNarac.Sifra_Kup)
        Dim Sifra_Obj As String = ObjVoStr(wNarac.Sifra_Obj)
        Dim Sifra_Pat As String = ObjVoStr(wNarac.Sifra_Pat)
        Dim Sifra_Nivo As String = ObjVoStr(wNarac.Sifra_Nivo)
        Dim Uces As Decimal = ObjVoDec(wNarac.Uces)
        Dim Kasa As Decimal = ObjVoDec(wNarac.Kasa)
        Dim Rok As Integer = ObjVoInt(wNarac.Rok)
        Dim Sifra_OeGaNari As Integer = wNarac.Sifra_Oe
        Dim Sifra_Nar As Integer = wNarac.Sifra_Nar
        Dim Broj_Nar As Integer = wNarac.Broj_Nar
        Dim Sifra_Oper As String = ObjVoStr(wNarac.Sifra_Oper)
        ' The customer code written to the order is TekKomint; the customer code read from wNarac
        ' above is overwritten here.
        Sifra_Kup = TekKomint
        Try
            With MojCmd
                .CommandType = CommandType.StoredProcedure
                .CommandText = "sp_ZacuvajNaracki"
                .Connection = cnTemp
                .CommandTimeout = bTimeOut
                .Transaction = sqlTrans
                .Parameters.Clear()
                ' wBrojDok must hold digits that fit an Int32, and Sifra_OE must fit an Int16.
                ' Otherwise ParamKluc throws before the procedure runs, and the Catch below
                ' reports it.
                Call ParamKluc(Sifra_OE, Sifra_Dok.ToString, wBrojDok, MojCmd)
                ' @identif_br receives the document description passed by the caller, not the
                ' Identif_Br of the loaded order.
                .Parameters.Add(New SqlParameter("@identif_br", wOpisDok))
                ' An empty string is sent as a database null. This applies to the customer, object
                ' and salesperson codes.
                .Parameters.Add(New SqlParameter("@Sifra_Kup", IIf(Sifra_Kup = "", DBNull.Value, Sifra_Kup)))
                .Parameters.Add(New SqlParameter("@Sifra_obj", IIf(Sifra_Obj = "", DBNull.Value, Sifra_Obj)))
                .Parameters.Add(New SqlParameter("@Datum_Nar", VoSqlDat(DatSoVreme)))
                .Parameters.Add(New SqlParameter("@Uces", Uces))
                .Parameters.Add(New SqlParameter("@rok", Rok))
                .Parameters.Add(New SqlParameter("@Sifra_Pat", IIf(Sifra_Pat = "", DBNull.Value, Sifra_Pat)))
                .Parameters.Add(New SqlParameter("@Kurs", TocKurs))
                .Parameters.Add(New SqlParameter("@KojaVal", DBNull.Value))
                .Parameters.Add(New SqlParameter("@Toc200", Toc200))
                .Parameters.Add(New SqlParameter("@Dandokcena", wNarac.DanDokCena))
                .Parameters.Add(New SqlParameter("@DanMagCena", "D"))
                .Parameters.Add(New SqlParameter("@CenaIznos", ""))
                .Parameters.Add(New SqlParameter("@tekstposle", DBNull.Value))
                ' The @Stat_Dok_Nar parameter exists in the call only when StatDokFors is "D".
                If StatDokFors = "D" Then
                    .Parameters.Add(New SqlParameter("@Stat_Dok_Nar", "N"))   'ova pokasa dali ima naracki za ovaa fakt
                End If
                .Parameters.Add(New SqlParameter("@NarID", SqlDbType.Int))
                .Parameters("@NarID").Direction = ParameterDirection.Output
                ' @Broj_Nar was added by ParamKluc as an input. Making it InputOutput lets the
                ' procedure return the number it actually used.
                .Parameters("@Broj_Nar").Direction = ParameterDirection.InputOutput
                .Parameters.Add(New SqlParameter("@Greska", SqlDbType.Int))
                ' The procedure's return code lands in @Greska. It is read after both normal
                ' completion and an exception.
                .Parameters("@Greska").Direction = ParameterDirection.ReturnValue
                .ExecuteNonQuery()
                Greska = Convert.ToInt32(.Parameters("@Greska").Value)
                wNarID = Convert.ToInt32(.Parameters("@NarID").Value)
                wBrojDok = Convert.ToString(.Parameters("@Broj_Nar").Value)
            End With
            DodNar = True
        Catch objError As Exception
            Try
                ' Greska stays 0 if the return value cannot be read, which leads to the error
                ' branch below.
                Greska = Convert.ToInt32(MojCmd.Parameters("@Greska").Value)
            Catch ex2 As Exception
            End Try
            ' Return code 55500 counts as success even though the call raised an exception. The
            ' order ID and number are taken from the output parameters as in the normal path.
            If Greska = 55500 Then
                wNarID = Convert.ToInt32(MojCmd.Parameters("@NarID").Value)
                wBrojDok = Convert.ToString(MojCmd.Parameters("@Broj_Nar").Value)
                DodNar = True
            Else
                wPorakaGreska &= "Greska -- Zacuvaj NARACKA " & objError.Message
                DodNar = False
            End If
        End Try
        Return DodNar
    End Function
    ''' <summary>
    ''' Adds the key parameters for the save procedures. The unit is converted to Int16, the order
    ''' type is sent as text, and the number is converted to Int32. A non-numeric or out-of-range
    ''' value throws from Convert.
    ''' </summary>
    Private Shared Sub ParamKluc(ByVal Sifra_OE As String, ByVal Sifra_Nar As String, ByVal wBroj_Nar As String, ByVal MojCmd As SqlClient.SqlCommand)
        With MojCmd
            .Parameters.Add(New SqlParameter("@Sifra_oe", Convert.ToInt16(Sifra_OE)))
            .Parameters.Add(New SqlParameter("@Sifra_nar", Sifra_Nar))
            .Parameters.Add(New SqlParameter("@Broj_Nar", Convert.ToInt32(wBroj_Nar)))
        End With
    End Sub
    Private Shared Function DodajStaNarac(ByVal Sifra_OE As String, ByVal Sifra_Dok As Integer, ByVal wBrojDok As String, ByVal wNarID As Integer _
                                            , ByVal cnTemp As SqlClient.SqlConnection, ByVal sqlTrans As SqlTransaction _
                                            , ByVal MojCmd As SqlCommand _
                                            , ByVal wStavki() As BazaDokr.ZaStavr _
                                            , ByRef wPorakaGreska As String _
                                            , ByVal Sifra_Prim As String, ByVal VlIzl As String, ByVal Sifra_Za As String) As Boolean
        Dim Brojac As Integer
        Dim wVTarNulDDV As Decimal
        wVTarNulDDV = 0
        Try
            ' An array of Nothing makes UBound throw an exception that is not a SqlException. That
            ' exception escapes to ZacuvajNaracka's outer Catch, which rolls back.
            For Brojac = 0 To UBound(wStavki)
                With MojCmd
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "sp_ZacuvajStaNaracki"
                    .Connection = cnTemp
                    .Transaction = sqlTrans
                    .CommandTimeout = bTimeOut
                    .Parameters.Clear()
                    Call ParamKluc(Sifra_OE, Sifra_Dok.ToString, wBrojDok, MojCmd)
                    ' Every line carries both the header key and @NarID, which links it to the
                    ' header inserted just before.
                    .Parameters.Add(New SqlParameter("@RBr", Brojac + 1))
                    .Parameters.Add(New SqlParameter("@Sifra_art", wStavki(Brojac).Sifra_Art))
                    .Parameters.Add(New SqlParameter("@Kolic", wStavki(Brojac).Kolicina))
                    .Parameters.Add(New SqlParameter("@DokCena", wStavki(Brojac).DokCena))
                    .Parameters.Add(New SqlParameter("@MagCena", wStavki(Brojac).MagCena))
                    .Parameters.Add(New SqlParameter("@POsn", wStavki(Brojac).POsn))
                    .Parameters.Add(New SqlParameter("@PTar", wStavki(Brojac).PTar))
                    .Parameters.Add(New SqlParameter("@Uces", wStavki(Brojac).Uces))
                    .Parameters.Add(New SqlParameter("@DanDokCena", wStavki(Brojac).DanDokCena))
                    .Parameters.Add(New SqlParameter("@DanMagCena", "D"))
                    .Parameters.Add(New SqlParameter("@CenaIznos", "N"))
                    .Parameters.Add(New SqlParameter("@ImeMat", ""))
                    .Parameters.Add(New SqlParameter("@EdMera", ""))
                    .Parameters.Add(New SqlParameter("@NarID", wNarID))
                    .ExecuteNonQuery()
                End With
            Next
        Catch objError As SqlException
            wPorakaGreska &= "Greska -- Zacuvaj STANARAC " & objError.Message
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Three-part order key of organisation unit, order type and number. A zero in any part makes
    ''' PodigniNaracka treat the order as absent.
    ''' </summary>
    Public Structure KlucNaracki
        Public Sifra_Oe As Integer
        Public Sifra_Nar As Integer
        Public Broj_Nar As Integer
    End Structure
    ''' <summary>
    ''' Header fields of an order as loaded by PodigniNaracka. NacinZatv comes from TipNarac, and
    ''' ImeOrgEd comes from the ImeOrg column.
    ''' </summary>
    Public Structure NarackaPolinja
        Public NarID As Integer
        Public Sifra_Oe As Integer
        Public Sifra_Nar As Integer
        Public Broj_Nar As Integer
        Public Identif_Br As String
        Public Sifra_Kup As String
        Public Sifra_Obj As String
        Public Datum_Nar As DateTime
        Public Uces As Decimal
        Public Kasa As Decimal
        Public Rok As Integer
        Public Toc200 As Decimal
        Public Sifra_Pat As String
        Public DanDokCena As String
        Public DanMagCena As String
        Public Sifra_Nivo As String
        Public Sifra_Oper As String
        Public Datum_Vnes As DateTime
        Public Realiziran As String
        Public NacinZatv As String
        Public ImeKup As String
        Public ImeOrgEd As String
    End Structure
    ''' <summary>
    ''' One order line as loaded by PodigniStaNaracka. That loader never assigns Br, BarKod or
    ''' AltKolic, so they keep the defaults set by ReDim.
    ''' </summary>
    Public Structure StavkiNar
        Public Br As Int16
        Public Sifra_Art As String
        Public Kolic As Decimal
        Public Paketi As Decimal
        Public ImeArt As String
        Public EdMera As String
        Public ImaKomerc As Decimal
        Public Lokacija As String
        Public DokCena As Decimal
        Public MagCena As Decimal
        Public DanMagCena As String
        Public Uces As Decimal
        Public POsn As Decimal
        Public PTar As String
        Public TempKolic As Decimal
        Public Lot As String
        Public KolLot As Decimal
        Public BarKod As String
        Public AltKolic As Decimal
    End Structure
End Class
