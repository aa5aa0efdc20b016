Imports System.Data.SqlClient
Public Class BazaDokr
    ''' <summary>
    ''' Timeout for the sp_ZacuvajDokr and sp_ZacuvajStavr commands, in seconds as
    ''' SqlCommand.CommandTimeout counts it. It is a shared public field, so a change made anywhere
    ''' applies to every later save in the process.
    ''' </summary>
    Public Shared bTimeOut As Integer = 100
    Private Structure ZaMagStavr
        Public Sifra_Art As String
        Public SpecOsn As String
        Public Kolicina As Decimal
        Public Lot As String
        Public Paketi As Decimal
        Public ImaKomerc As Integer
    End Structure
    ''' <summary>
    ''' One document line as NapraviStavkiZaStavr builds it and DodajStavr writes it. NabCena is
    ''' DokCena less the Uces percentage. POsn is the tax percentage that drives the header totals.
    ''' DanDokCena "D" means DokCena already includes tax. NapraviStavkiZaStavr never fills Paketi,
    ''' UcesOsn, UcesDod or UcesKol, so for lines built there they keep the structure's default of
    ''' zero.
    ''' </summary>
    Public Structure ZaStavr
        Public Sifra_Art As String
        Public Kolicina As Decimal
        Public Paketi As Decimal
        Public ImaKomerc As Decimal
        Public DokCena As Decimal
        Public DanDokCena As String
        Public MagCena As Decimal
        Public NabCena As Decimal
        Public Uces As Decimal
        Public POsn As Decimal
        Public PTar As String
        Public UcesOsn As Decimal
        Public UcesDod As Decimal
        Public UcesKol As Decimal
    End Structure

    ''' <summary>
    ''' Saves a document header, and normally its lines, inside one SQL transaction. It connects
    ''' first, takes the server's date, resolves the document type and next number, and builds the
    ''' lines and totals. It then calls DodajDokr and DodajStavr. When the type's Sifra_Za is "3",
    ''' it saves a second, mirrored header and lines for the order's unit. It commits only if every
    ''' step reported success. Otherwise it rolls back and resets the connection. It returns the
    ''' outcome and shows any collected error text after closing the connection.
    ''' </summary>
    Public Shared Function ZacuvajMaterijalno(ByVal wPakLista As BazaPakListaCE.PakListaPolinja, ByVal tblStavkiFakt As DataTable, ByVal wNarac As BazaNaracki.NarackaPolinja, ByVal BrKopiiFak As String, ByVal Sifra_Prev As String, ByVal SakamVoSifDok As String, ByVal OpcDrziKonekcija As Boolean, ByVal wOpisDok As String) As Boolean
        Dim cnTemp As SqlConnection
        Dim sqlTrans As SqlTransaction

        Dim Denes As Date = Date.Now
        Dim bSuccess As Boolean = False
        Dim VlIzl As String
        Dim Toc200 As Decimal, MagVr As Decimal, MagVrDan As Decimal
        Dim wDanok1 As Decimal, wDanok2 As Decimal, wPDanok1 As Decimal, wPDanok2 As Decimal, wMarza As Decimal
        Dim TekStavr() As ZaStavr
        Dim wSifraZa As String
        Dim WDokrID As Integer
        Dim wPorakaGreska As String = "", wBrojDok As String
        Dim wNacinZatv As String

        Dim wTipNal As Integer = 0, wTipDok As Integer

        ' "I" is only the starting value. NajdiTipDok overwrites VlIzl from the TipDok row.
        VlIzl = "I" : wPorakaGreska = ""
        Denes = Date.Now

        '29.03.05
        wNarac.DanMagCena = "D" : wNarac.DanDokCena = "N"
        '26.05.2020
        If Not UnvSQL.KonektirajSeServer(cnTemp, OpcDrziKonekcija) Then Return False

        Dim wDev As String
        Dim KontoDokr As String

        ' The totals must start at zero because NapraviStavkiZaStavr adds into them through ByRef.
        ' When SakamVoSifDok is given, no lines are built and the header is saved with these
        ' zeros. The order's DanDokCena, forced to "N" just above, is what DodajDokr later sends
        ' as @Dandokcena.
        Toc200 = 0 : MagVr = 0 : MagVrDan = 0
        wDanok1 = 0 : wDanok2 = 0 : wPDanok1 = 0 : wPDanok2 = 0 : wMarza = 0

        ' Denes is replaced by the server's date, which DodajDokr stores as @DodadenNa. The
        ' lookups below run on the open connection before any transaction exists.
        Try
            '26.05.2020
            Denes = RutPotvrdiDok.NajdiDenesOdServer(cnTemp)

            ' An explicit SakamVoSifDok picks the document type. Otherwise the configured default
            ' is used. If that default is zero, NajdiTipDok derives the type from the order type.
            If SakamVoSifDok.Trim <> "" Then
                wTipDok = Konv.TxtVoInt(SakamVoSifDok)
            Else
                wTipDok = BazaKonfigCE.TekOpcii.Sifra_Dok_Vo_Dokr
            End If

            ' NajdiTipDok fills the type's attributes (Sifra_Za, VlIzl, account, Sifra_Nal, Dev)
            ' and may replace wTipDok. On failure this returns at once, skipping the closing step
            ' and the message display at the end of the method.
            If Not NajdiTipDok(cnTemp, wNarac.Sifra_Nar, wTipDok, wNacinZatv, wPorakaGreska, wSifraZa, VlIzl, KontoDokr, wTipNal, wDev) Then
                UnvSQL.ResetKonekcijaSQL()
                Return False
            End If

            ' The number is only a proposal taken from the BrDok counter. DodajDokr sends it to
            ' the procedure as an InputOutput parameter and copies back whatever number the
            ' procedure returns.
            If Not NajdiNarBrDok(cnTemp, wTipDok, wBrojDok, wPorakaGreska) Then
                UnvSQL.ResetKonekcijaSQL()
                Return False
            End If

            '28.01.2005
            '04.03.10
            If SakamVoSifDok.Trim = "" Then
                ' Lines and totals are built only when no explicit document type was requested.
                ' That matches the conditions under which DodajStavr is called below. The
                ' packing-list date is passed in the date slot.
                If Not NapraviStavkiZaStavr(TekStavr, tblStavkiFakt, cnTemp, Toc200, MagVr, MagVrDan, wDanok1, wDanok2, wPakLista.Datum, wSifraZa, wPDanok1, wPDanok2, wMarza) Then
                    UnvSQL.ResetKonekcijaSQL()
                    Return False
                End If
            End If

            '23.12.2004
            Dim wRegBr As String = "", wSerBrOpr As String = ""

            ' The first header is saved under the packing unit taken from the configuration.
            Dim SifOE As String = BazaKonfigCE.TekOpcii.Sifra_OE_Pak
            ' The transaction starts only after all reads are done. Both headers and all lines
            ' share it, so any failure in the mirrored pair undoes the whole save.
            sqlTrans = cnTemp.BeginTransaction
            ' A single command object is reused for every stored-procedure call. Each call clears
            ' its parameters before adding new ones.
            Dim sqlComm As New SqlCommand
            ' wRegBr and wSerBrOpr are empty here, so DodajDokr sends a null form code and a null
            ' Sifra_Prim. On success WDokrID and wBrojDok hold the values returned by the
            ' procedure.
            If DodajDokr(SifOE, wTipDok, wBrojDok, WDokrID, cnTemp, sqlTrans, sqlComm, wPakLista, wTipNal, Toc200, MagVr, MagVrDan, wNarac, wPorakaGreska, wDanok1, wDanok2, BrKopiiFak, wRegBr, wSerBrOpr, VlIzl, wSifraZa, Sifra_Prev, Denes, wPDanok1, wPDanok2, wMarza, KontoDokr, wOpisDok) Then
                bSuccess = True
                '29.01.2005
                If SakamVoSifDok.Trim = "" Then
                    ' This overwrites bSuccess with the lines' result. If only the header was
                    ' requested, the header result stands.
                    bSuccess = DodajStavr(SifOE, wTipDok, wBrojDok, WDokrID, cnTemp, sqlTrans, sqlComm, TekStavr, wPakLista, wPorakaGreska, wSerBrOpr, VlIzl, wSifraZa)
                End If
            End If

            '06.02.2005 pravime soodv.nalog
            If bSuccess Then
                ' Sifra_Za "3" adds a mirrored document. It is saved under the order's unit, with
                ' the packing unit as Sifra_Prim, direction "V" and the same type and returned
                ' number. That makes ImaDodatna "P" instead of "D", and the second call replaces
                ' WDokrID.
                If wSifraZa = "3" Then

                    SifOE = wNarac.Sifra_Oe.ToString
                    wSerBrOpr = BazaKonfigCE.TekOpcii.Sifra_OE_Pak
                    VlIzl = "V"
                    ' If this second header saves but no lines were requested, bSuccess stays True
                    ' from the first pair.
                    If DodajDokr(SifOE, wTipDok, wBrojDok, WDokrID, cnTemp, sqlTrans, sqlComm, wPakLista, wTipNal, Toc200, MagVr, MagVrDan, wNarac, wPorakaGreska, wDanok1, wDanok2, BrKopiiFak, wRegBr, wSerBrOpr, VlIzl, wSifraZa, Sifra_Prev, Denes, wPDanok1, wPDanok2, wMarza, KontoDokr, wOpisDok) Then
                        If SakamVoSifDok.Trim = "" Then
                            bSuccess = DodajStavr(SifOE, wTipDok, wBrojDok, WDokrID, cnTemp, sqlTrans, sqlComm, TekStavr, wPakLista, wPorakaGreska, wSerBrOpr, VlIzl, wSifraZa)
                        End If
                    Else
                        bSuccess = False
                    End If
                End If
            End If

            ' Commit happens only when every header and line call reported success.
            If bSuccess Then
                sqlTrans.Commit()
            Else
                ' A failing rollback is swallowed so that the connection reset still runs.
                Try : sqlTrans.Rollback() : Catch : End Try
                UnvSQL.ResetKonekcijaSQL()
            End If

        Catch ex As Exception
            ' sqlTrans is still Nothing if the exception came before BeginTransaction. In that
            ' case nothing is rolled back.
            bSuccess = False
            Try
                If sqlTrans IsNot Nothing Then sqlTrans.Rollback()
                ' The message sits in the same Try as the rollback, so a rollback that throws also
                ' suppresses this message.
                MsgBox(ex.Message & ex.GetType.ToString)
            Catch ex2 As Exception

            End Try

            UnvSQL.ResetKonekcijaSQL()
        End Try

        '26.05.2020
        UnvSQL.ZatvoriServerSQL(False, OpcDrziKonekcija)

        ' Error text appended by the helpers is shown once, after the connection has been closed.
        If wPorakaGreska <> "" Then MessageBox.Show(wPorakaGreska)

        Return bSuccess

    End Function
    ''' <summary>
    ''' Turns the grid rows into ZaStavr lines and accumulates the header totals. Toc200 is the
    ''' document value with tax, MagVr the stock value without tax and MagVrDan with tax. Danok1 and
    ''' Danok2 are document tax split by rate, PDanok1 and PDanok2 stock tax split the same way. The
    ''' margin is MagVr minus the tax-free Toc200. Toc200 is then rounded to 2 decimals and MagVr to
    ''' 4. Rabat stays 0, so its factors equal 1.
    ''' </summary>
    Public Shared Function NapraviStavkiZaStavr(ByRef TekStavr() As ZaStavr, ByVal tblstavkiFakt As DataTable, ByVal cnCen As SqlConnection, ByRef Toc200 As Decimal, ByRef MagVr As Decimal, ByRef MagVrDan As Decimal, ByRef wDanok1 As Decimal, ByRef wDanok2 As Decimal, ByVal Denes As Date, ByVal Sifra_Za As String, ByRef wPDanok1 As Decimal, ByRef wPDanok2 As Decimal, ByRef wMarza As Decimal) As Boolean
        Dim wPorakaGreska As String = ""
        Dim Hello As Integer, UBnd As Integer
        Dim UB As Integer = -1
        Dim ImaGreska As Boolean = False
        Dim ProcDanMoz As Decimal = 0
        Dim Rabat As Decimal = 0
        Try
            UB = -1
            ' The array gets Rows.Count+1 slots here and is trimmed to the kept rows after the
            ' loop.
            ReDim TekStavr(tblstavkiFakt.Rows.Count)
            For Hello = 0 To tblstavkiFakt.Rows.Count - 1
                ' Rows with a blank article code are skipped, and UB counts only the kept rows. If
                ' no row is kept, UB stays -1 and the array is cut to zero length, leaving every
                ' total at zero.
                If Konv.ObjVoStr(tblstavkiFakt.Rows(Hello)("Sifra_Art")).Trim <> "" Then
                    UB += 1
                    UBnd = UB
                    TekStavr(UBnd).Sifra_Art = Konv.ObjVoStr(tblstavkiFakt.Rows(Hello)("Sifra_Art"))
                    TekStavr(UBnd).Kolicina = Konv.ObjVoDec(tblstavkiFakt.Rows(Hello)("Kolic"))
                    TekStavr(UBnd).ImaKomerc = Konv.ObjVoDec(tblstavkiFakt.Rows(Hello)("ImaKomerc"))
                    TekStavr(UBnd).PTar = Konv.ObjVoStr(tblstavkiFakt.Rows(Hello)("Sifra_Tar"))
                    ' The columns Kolic, ImaKomerc, Sifra_Tar, DokCena, MagCena, Uces and ProcOsn
                    ' must exist. A missing column throws, and the Catch turns that into False.
                    TekStavr(UBnd).DokCena = Konv.ObjVoDec(Konv.ObjVoStr(tblstavkiFakt.Rows(Hello)("DokCena")))
                    '20.09.2004
                    TekStavr(UBnd).MagCena = Konv.ObjVoDec(Konv.ObjVoStr(tblstavkiFakt.Rows(Hello)("MagCena")))
                    TekStavr(UBnd).Uces = Konv.ObjVoDec(Konv.ObjVoStr(tblstavkiFakt.Rows(Hello)("Uces")))
                    TekStavr(UBnd).POsn = Konv.ObjVoDec(Konv.ObjVoStr(tblstavkiFakt.Rows(Hello)("ProcOsn")))
                    ' For example, DokCena 100 with Uces 10 gives NabCena 100 × 0.9 = 90.
                    TekStavr(UBnd).NabCena = TekStavr(UBnd).DokCena * (1 - (TekStavr(UBnd).Uces / 100))
                    ' Every line built here is marked "N", so the "D" branches in the totals loop
                    ' below apply only to lines marked otherwise.
                    TekStavr(UBnd).DanDokCena = "N"
                End If
            Next
            ReDim Preserve TekStavr(UB)

            ' Worked line: Kolicina 2, DokCena 100, Uces 10, POsn 18, MagCena 118. Toc200 gains
            ' 2×100×0.9×1.18 = 212.4. MagVr gains 236/1.18 = 200 and MagVrDan gains 236. wDanok1
            ' gains 180×18/100 = 32.4 and wPDanok1 gains 200×18/100 = 36. The margin is then 200 −
            ' (212.4 − 32.4) = 20.
            For Hello = 0 To UBound(TekStavr)
                UBnd = Hello
                If TekStavr(Hello).DanDokCena = "D" Then
                    ' A tax-inclusive document price is added as it stands. A tax-exclusive one is
                    ' grossed up by POsn.
                    Toc200 += (TekStavr(UBnd).Kolicina * TekStavr(UBnd).DokCena) * (1 - (TekStavr(UBnd).Uces / 100))
                Else
                    Toc200 += (((TekStavr(UBnd).Kolicina * TekStavr(UBnd).DokCena) * (1 - (TekStavr(UBnd).Uces / 100))) * (1 + (TekStavr(Hello).POsn / 100)))
                End If
                ' MagCena is treated as tax-inclusive, so the stock value without tax divides it
                ' back out.
                MagVr += (TekStavr(UBnd).Kolicina * TekStavr(UBnd).MagCena) / (1 + (TekStavr(UBnd).POsn / 100))
                MagVrDan += (TekStavr(UBnd).Kolicina * TekStavr(UBnd).MagCena) 'e so d.k
                ' Rates of 15 and above (15 included) go to the first tax bucket. Lower rates,
                ' including 0, go to the second.
                If TekStavr(Hello).POsn >= 15 Then
                    If TekStavr(Hello).DanDokCena = "D" Then
                        ' Tax inside an inclusive price is value / (1 + p/100) × p/100. For
                        ' example, 118 at 18 gives 18.
                        wDanok1 += ((((((TekStavr(UBnd).Kolicina * TekStavr(UBnd).DokCena) * (1 - (TekStavr(UBnd).Uces / 100))) * (1 - (Rabat / 100))) / (1 + (TekStavr(UBnd).POsn / 100))) * TekStavr(UBnd).POsn) / 100)
                    Else
                        ' Tax on an exclusive price is simply value × p/100.
                        wDanok1 += (((((TekStavr(UBnd).Kolicina * TekStavr(UBnd).DokCena) * (1 - (TekStavr(UBnd).Uces / 100))) * (1 - (Rabat / 100))) * TekStavr(UBnd).POsn) / 100)
                    End If
                    ' Stock tax always extracts the rate from MagCena, whatever the line's
                    ' DanDokCena flag.
                    wPDanok1 += (((((TekStavr(UBnd).Kolicina * TekStavr(UBnd).MagCena) / (1 + (TekStavr(UBnd).POsn / 100))) * TekStavr(UBnd).POsn) / 100))
                Else
                    If TekStavr(Hello).DanDokCena = "D" Then
                        wDanok2 += ((((((TekStavr(UBnd).Kolicina * TekStavr(UBnd).DokCena) * (1 - (TekStavr(UBnd).Uces / 100))) * (1 - (Rabat / 100))) / (1 + (TekStavr(UBnd).POsn / 100))) * TekStavr(UBnd).POsn) / 100)
                    Else
                        wDanok2 += (((((TekStavr(UBnd).Kolicina * TekStavr(UBnd).DokCena) * (1 - (TekStavr(UBnd).Uces / 100))) * (1 - (Rabat / 100))) * TekStavr(UBnd).POsn) / 100)
                    End If
                    wPDanok2 += (((((TekStavr(UBnd).Kolicina * TekStavr(UBnd).MagCena) / (1 + (TekStavr(UBnd).POsn / 100))) * TekStavr(UBnd).POsn) / 100))
                End If
            Next

            '20.09.2004
            wMarza = MagVr - (Toc200 - wDanok1 - wDanok2)
            '27.09.2004
            Toc200 = System.Math.Round(Toc200 * (1 - (Rabat / 100)), 2)

            '24.04.08 od 2 na 4
            MagVr = System.Math.Round(MagVr, 4)

        Catch ex As Exception
            ' The ByRef totals may already be partly accumulated when an error lands here.
            MessageBox.Show("Greska vo priprema na stavki na dok. " & ex.Message)
            Return False
        End Try

        Return True

    End Function
    ''' <summary>
    ''' Proposes the next document number from the BrDok counter row for the packing unit and type.
    ''' A stored 41 gives "42", and a missing row gives "1". It does not update the counter.
    ''' </summary>
    Private Shared Function NajdiNarBrDok(ByVal cnTemp As SqlClient.SqlConnection, ByVal wTipDok As Integer, ByRef wBrojDok As String, ByRef wPorakaGreska As String) As Boolean
        Dim sqlNadBr As New SqlClient.SqlCommand
        Dim dr As SqlClient.SqlDataReader
        Dim bSuccess As Boolean = False

        Try
            With sqlNadBr
                .CommandType = CommandType.Text
                .CommandText = "Select Broj_Dok from BrDok where Sifra_Oe = @Sifra_Oe and Sifra_Dok = " & wTipDok.ToString
                .Connection = cnTemp
                .Parameters.Clear()
                .Parameters.Add(New SqlParameter("@Sifra_Oe", BazaKonfigCE.TekOpcii.Sifra_OE_Pak))
                dr = .ExecuteReader

                If dr.Read Then
                    wBrojDok = (Konv.ObjVoInt(dr("Broj_dok")) + 1).ToString
                Else
                    wBrojDok = "1"
                End If
                bSuccess = True
                ' The reader must be closed before returning because the same connection runs the
                ' next command.
                dr.Close()
            End With
        Catch ex As Exception
            ' The error text is appended, so earlier messages in wPorakaGreska are kept.
            wPorakaGreska = wPorakaGreska & "Greska -- NajdiNarBrDok " & ex.Message
            Try : If Not dr Is Nothing Then dr.Close()
            Catch ex2 As Exception : End Try
            bSuccess = False
        End Try

        Return bSuccess

    End Function
    ''' <summary>
    ''' Reads the Sifra_Nal of a document type as a single scalar value. Errors are appended to the
    ''' message text and reported as False.
    ''' </summary>
    Private Shared Function NajdiTipNal(ByVal cnTemp As SqlClient.SqlConnection, ByRef wTipNal As Integer, ByVal wTipDok As Integer, ByRef wPorakaGreska As String) As Boolean
        Dim sqlcmd As SqlCommand

        Try

            sqlcmd = New SqlCommand("SELECT Sifra_Nal FROM TipDok WHERE Sifra_Dok=" & wTipDok.ToString, cnTemp)

            wTipNal = Konv.ObjVoInt(sqlcmd.ExecuteScalar)

        Catch ex As Exception
            wPorakaGreska = wPorakaGreska & "Greska -- Najdi Tip Nalog " & ex.Message
            Return False
        End Try

        Return True

    End Function
    ''' <summary>
    ''' Resolves the document type and its attributes. A positive wTipDok reads TipDok directly.
    ''' Otherwise it goes through TipNarac by order type. The LEFT OUTER JOIN still returns the
    ''' order-type row when no TipDok matches, with the type's columns null.
    ''' </summary>
    Private Shared Function NajdiTipDok(ByVal cnTemp As SqlClient.SqlConnection, ByVal wTipNarac As Integer, ByRef wTipDok As Integer, ByRef wNacinZatv As String, ByRef wPorakaGreska As String, ByRef wSifraZa As String, ByRef VlIzl As String, ByRef wKonto As String, ByRef wTipNal As Integer, ByRef wDev As String) As Boolean
        Dim sqlcmd As SqlClient.SqlCommand
        Dim dr As SqlClient.SqlDataReader
        Dim bSuccess As Boolean = False
        Dim sKonto As String

        sqlcmd = New SqlClient.SqlCommand

        Try
            With sqlcmd
                .CommandType = CommandType.Text
                If wTipDok > 0 Then
                    .CommandText = "Select Sifra_Za, Vl_Izl, KoeKto, Sifra_Nal, Dev FROM TipDok WHERE Sifra_Dok= " & wTipDok.ToString
                Else
                    .CommandText = "Select N.OdiVo_Sifra_Dok, N.NacinZatv, D.Sifra_Za, D.Vl_Izl, D.KoeKto, D.Sifra_Nal, D.Dev FROM TipNarac N LEFT OUTER JOIN TipDok D ON N.OdiVo_Sifra_Dok=D.Sifra_Dok Where N.Sifra_Nar= " & wTipNarac.ToString
                End If
                .Connection = cnTemp
                dr = .ExecuteReader
                If dr.Read Then
                    ' The type and closing method are taken from the order type only when the
                    ' incoming wTipDok was exactly zero.
                    If wTipDok = 0 Then
                        wTipDok = Konv.ObjVoInt(dr("OdiVo_Sifra_Dok"))
                        wNacinZatv = Konv.ObjVoStr(dr("NacinZatv"))
                    End If
                    wSifraZa = Konv.ObjVoStr(dr("Sifra_Za")).Trim
                    VlIzl = Konv.ObjVoStr(dr("Vl_Izl"))
                    sKonto = Konv.ObjVoStr(dr("KoeKto"))
                    ' Only the first space-separated account code of KoeKto is kept.
                    wKonto = PrvoKonto(sKonto)

                    ' Any direction other than "V", including empty, is normalised to "I".
                    If VlIzl <> "V" Then VlIzl = "I"
                    wTipNal = Konv.ObjVoInt(dr("Sifra_Nal"))

                    wDev = Konv.ObjVoStr(dr("Dev"))
                    bSuccess = True
                Else
                    ' A missing row gives False without adding any message text.
                    bSuccess = False
                End If
                dr.Close()
            End With
        Catch ex As Exception
            wPorakaGreska = wPorakaGreska & "Greska -- Najdi tip dok.od naracki" & ex.Message
            Try : If Not dr Is Nothing Then dr.Close()
            Catch ex2 As Exception : End Try
            bSuccess = False
        End Try

        Return bSuccess

    End Function
    ''' <summary>
    ''' Finds the header already saved for an order by order type, number and unit, and returns its
    ''' DokrID and direction from the first row read. When no row exists, the message text is
    ''' replaced rather than appended.
    ''' </summary>
    Private Shared Function NajdiDokrID(ByVal cnTemp As SqlClient.SqlConnection, ByVal wNarac As BazaNaracki.NarackaPolinja, ByRef wDokrID As Integer, ByRef wPorakaGreska As String, ByRef VlIzl As String) As Boolean
        Dim sqlcmd As SqlClient.SqlCommand
        Dim dr As SqlClient.SqlDataReader
        Dim bSuccess As Boolean = False

        sqlcmd = New SqlClient.SqlCommand

        Try
            With sqlcmd
                .CommandType = CommandType.Text
                .CommandText = "Select DokrID, VlIzl FROM Dokr Where Sifra_Nar= " & wNarac.Sifra_Nar & " AND Broj_Nar=" & wNarac.Broj_Nar & " AND Sifra_OeNar=" & wNarac.Sifra_Oe
                .Connection = cnTemp
                dr = .ExecuteReader
                If dr.Read Then
                    wDokrID = Konv.ObjVoInt(dr("DokrID"))
                    VlIzl = Konv.ObjVoStr(dr("VlIzl"))
                    bSuccess = True
                Else
                    wPorakaGreska = "NE POSTI dok. napraven po ovaa narackaZATOA NE MOZE SE VNESE DOKUMENTOT"
                    bSuccess = False
                End If
                dr.Close()
            End With
        Catch ex As Exception
            wPorakaGreska = wPorakaGreska & "Greska -- Najdi tip dok.od naracki" & ex.Message
            Try : If Not dr Is Nothing Then dr.Close()
            Catch ex2 As Exception : End Try
            bSuccess = False
        End Try

        Return bSuccess

    End Function
    ''' <summary>
    ''' Returns the first token of a space-separated account list. "1200 1210" gives "1200", " 1200
    ''' " gives "1200", and blank input gives "".
    ''' </summary>
    Public Shared Function PrvoKonto(ByVal wKoeKto As String) As String
        If wKoeKto.Trim = "" Then Return ""

        wKoeKto = wKoeKto.Trim
        Dim Start As Integer = wKoeKto.IndexOf(" ")
        ' After trimming, a space can never be at index 0, so any space found gives a non-empty
        ' prefix.
        If Start > 0 Then
            Return wKoeKto.Substring(0, Start)
        ElseIf wKoeKto.Length > 0 Then
            Return wKoeKto
        Else
            Return ""
        End If

    End Function
    Private Shared Function DodajDokr(ByVal Sifra_OE As String, ByVal Sifra_Dok As Integer, ByRef wBrojDok As String, ByRef wDokrID As Integer, ByVal cnTemp As SqlClient.SqlConnection, ByVal sqlTrans As SqlTransaction, ByVal MojCmd As SqlCommand, ByVal wPakLista As BazaPakListaCE.PakListaPolinja, ByVal wTipNal As Integer, _
  ByVal Toc200 As Decimal, ByVal MagVr As Decimal, ByVal MagVrDan As Decimal, ByVal wNarac As BazaNaracki.NarackaPolinja, ByRef wPorakaGreska As String, ByVal wDanok1 As Decimal, ByVal wDanok2 As Decimal, ByVal BrKopii As String, ByVal wSpecFormaPec As String, ByVal Sifra_Prim As String, ByVal VlIzl As String, _
    ByVal Sifra_Za As String, ByVal Sifra_Prev As String, ByVal DatSoVreme As Date, ByVal wPDanok1 As Decimal, ByVal wPDanok2 As Decimal, ByVal wMarza As Decimal, ByVal Konto As String, ByVal wOpisDok As String) As Boolean

        Dim wPec As Integer
        Dim ImaDodatna As String
        Dim bSuccess As Boolean = False

        Dim Cena As Decimal, Kasa As Decimal, KasaPoDDV As Decimal = 0
        Cena = 1.0
        wPec = 1000 : ImaDodatna = ""

        ' The dispatch text is "pak.l. " followed by the packing-list number.
        Dim BrIspratnica As String = "pak.l. " & wPakLista.Broj_Pak
        Dim Identif_br As String = Konv.ObjVoStr(wNarac.Identif_Br)

        Dim Sifra_Kup As String = Konv.ObjVoStr(wNarac.Sifra_Kup)
        Dim Sifra_Obj As String = Konv.ObjVoStr(wNarac.Sifra_Obj)
        Dim Sifra_Pat As String = Konv.ObjVoStr(wNarac.Sifra_Pat)
        '05.11.2010
        Dim wSifraNivo As String = Konv.ObjVoStr(wNarac.Sifra_Nivo)
        Dim Uces As Decimal = Konv.ObjVoDec(wNarac.Uces)

        Kasa = Konv.ObjVoDec(wNarac.Kasa)
        Dim Rok As Integer = Konv.ObjVoInt(wNarac.Rok)
        Dim SifraOE As Integer = wNarac.Sifra_Oe
        Dim sNarBr As Integer = wNarac.Sifra_Nar
        Dim NarBr As Integer = wNarac.Broj_Nar
        Dim wSifraOper As String = Konv.ObjVoStr(wNarac.Sifra_Oper)
        ' For mirrored types (Sifra_Za "3") ImaDodatna marks the outgoing side "D" and the
        ' incoming side "P". For other types it stays empty, and ParamKluc sends null.
        If Sifra_Za = "3" Then
            If VlIzl = "I" Then
                ImaDodatna = "D"
            Else
                ImaDodatna = "P"
            End If
        End If

        Dim PorBr As Integer
        Try
            With MojCmd
                .CommandType = CommandType.StoredProcedure
                .CommandText = "sp_ZacuvajDokr"
                .Connection = cnTemp
                .CommandTimeout = bTimeOut
                .Transaction = sqlTrans
                .Parameters.Clear()
                ' ParamKluc adds the key parameters, including @Broj_Dok, which is switched to
                ' InputOutput further down.
                ParamKluc(Sifra_OE, wBrojDok, MojCmd, wPakLista, Sifra_Dok, Sifra_Prim, ImaDodatna)

                .Parameters.Add(New SqlParameter("@VlIzl", VlIzl))
                .Parameters.Add(New SqlParameter("@Sifra_Za", Sifra_Za))
                .Parameters.Add(New SqlParameter("@Sifra_nal", wTipNal))
                .Parameters.Add(New SqlParameter("@Broj_nal", DBNull.Value))
                .Parameters.Add(New SqlParameter("@identif_br", wOpisDok))
                .Parameters.Add(New SqlParameter("@Ispratnica", BrIspratnica))
                .Parameters.Add(New SqlParameter("@Opis", DBNull.Value))
                ' Empty codes become database nulls rather than empty strings.
                .Parameters.Add(New SqlParameter("@Sifra_Kup", IIf(Sifra_Kup = "", DBNull.Value, Sifra_Kup)))
                .Parameters.Add(New SqlParameter("@Sifra_obj", IIf(Sifra_Obj = "", DBNull.Value, Sifra_Obj)))
                .Parameters.Add(New SqlParameter("@Sifra_mest", DBNull.Value))
                .Parameters.Add(New SqlParameter("@Datum_dok", wPakLista.Datum))

                .Parameters.Add(New SqlParameter("@Uces", Uces))
                .Parameters.Add(New SqlParameter("@Kasa", Kasa))
                .Parameters.Add(New SqlParameter("@KasaPoDDV", KasaPoDDV))
                .Parameters.Add(New SqlParameter("@rok", Rok))
                .Parameters.Add(New SqlParameter("@Sifra_Pat", IIf(Sifra_Pat = "", DBNull.Value, Sifra_Pat)))
                .Parameters.Add(New SqlParameter("@SerBr", DBNull.Value))
                .Parameters.Add(New SqlParameter("@KojaSmetka", DBNull.Value))
                .Parameters.Add(New SqlParameter("@kto", (IIf(Konto = "", DBNull.Value, Konto))))
                .Parameters.Add(New SqlParameter("@Kurs", Cena))

                .Parameters.Add(New SqlParameter("@KojaVal", DBNull.Value))
                .Parameters.Add(New SqlParameter("@Toc200", Toc200))
                .Parameters.Add(New SqlParameter("@Marza", wMarza))
                .Parameters.Add(New SqlParameter("@Magvr", MagVr))
                .Parameters.Add(New SqlParameter("@Magvrdan", MagVrDan))
                '17.12.04 od 0 na wDanok1
                .Parameters.Add(New SqlParameter("@Danok1", wDanok1))
                '17.12.04 od 0 na wDanok2
                .Parameters.Add(New SqlParameter("@Danok2", wDanok2))
                .Parameters.Add(New SqlParameter("@Pdanok1", wPDanok1))
                .Parameters.Add(New SqlParameter("@Pdanok2", wPDanok2))
                .Parameters.Add(New SqlParameter("@PTrosok", KasaPoDDV))
                .Parameters.Add(New SqlParameter("@Dandokcena", wNarac.DanDokCena))
                .Parameters.Add(New SqlParameter("@DanMagCena", "D"))
                .Parameters.Add(New SqlParameter("@CenaIznos", ""))
                .Parameters.Add(New SqlParameter("@ProcMarza", KasaPoDDV))
                .Parameters.Add(New SqlParameter("@tekstposle", DBNull.Value))
                .Parameters.Add(New SqlParameter("@Kod_danok", ""))
                .Parameters.Add(New SqlParameter("@Sifra_Nivo", IIf(wSifraNivo = "", DBNull.Value, wSifraNivo)))
                .Parameters.Add(New SqlParameter("@Blokiran", DBNull.Value))
                ' Zero order keys are sent as nulls, so a document without an order stores no
                ' order link.
                .Parameters.Add(New SqlParameter("@Sifra_OeNar", IIf(SifraOE = 0, DBNull.Value, SifraOE)))
                .Parameters.Add(New SqlParameter("@Sifra_Nar", IIf(sNarBr = 0, DBNull.Value, sNarBr)))
                .Parameters.Add(New SqlParameter("@Broj_Nar", IIf(NarBr = 0, DBNull.Value, NarBr)))

                .Parameters.Add(New SqlParameter("@Izrab_Nar", IIf(wSifraOper = "", DBNull.Value, wSifraOper)))
                .Parameters.Add(New SqlParameter("@Spremil", DBNull.Value))
                .Parameters.Add(New SqlParameter("@Usluzna", "N"))
                .Parameters.Add(New SqlParameter("@TekstPred", DBNull.Value))
                .Parameters.Add(New SqlParameter("@Pec_Dok", wPec))
                ' A blank copy count is sent as null. Otherwise it is converted to an integer.
                .Parameters.Add(New SqlParameter("@Br_Kopii", IIf(BrKopii.Trim.Trim = "", DBNull.Value, Konv.TxtVoInt(BrKopii))))

                .Parameters.Add(New SqlParameter("@Spec_Forma_Pec", IIf(wSpecFormaPec = "", DBNull.Value, wSpecFormaPec)))

                .Parameters.Add(New SqlParameter("@Sifra_Prev", IIf(Sifra_Prev = "", DBNull.Value, Sifra_Prev)))
                .Parameters.Add(New SqlParameter("@DodadenNa", DatSoVreme))
                .Parameters.Add(New SqlParameter("@dokrid", SqlDbType.Int))
                .Parameters("@dokrid").Direction = ParameterDirection.Output

                ' InputOutput lets the procedure hand back a different number than the one
                ' proposed. The caller then uses that number for the lines.
                .Parameters("@Broj_Dok").Direction = ParameterDirection.InputOutput

                ' The procedure's return code is captured as @Greska.
                .Parameters.Add(New SqlParameter("@Greska", SqlDbType.Int))
                .Parameters("@Greska").Direction = ParameterDirection.ReturnValue

                .ExecuteNonQuery()
                ' On a normal completion the return code is read but does not affect success.
                PorBr = Convert.ToInt32(.Parameters("@Greska").Value)
                wDokrID = Convert.ToInt32(.Parameters("@dokrid").Value)
                wBrojDok = Convert.ToString(.Parameters("@Broj_dok").Value)

            End With
            bSuccess = True
        Catch ex As Exception
            Try
                ' On an exception the return code is read if available. The value 55500 is
                ' accepted as a saved header, and the outputs are taken anyway.
                PorBr = Convert.ToInt32(MojCmd.Parameters("@Greska").Value)
            Catch ex2 As Exception
            End Try
            If PorBr = 55500 Then
                ' These conversions sit outside the inner Try, so a failure here propagates to
                ' ZacuvajMaterijalno, whose Catch rolls the transaction back.
                wDokrID = Convert.ToInt32(MojCmd.Parameters("@dokrid").Value)
                wBrojDok = Convert.ToString(MojCmd.Parameters("@Broj_dok").Value)
                bSuccess = True
            Else
                wPorakaGreska = wPorakaGreska & "Greska -- Zacuvaj DOKR " & ex.Message
                bSuccess = False
            End If

        End Try

        Return bSuccess

    End Function
    ''' <summary>
    ''' Reads a customer's KojaCena and Aneks1. When no row is found, the ByRef values stay as given
    ''' and the result is still True.
    ''' </summary>
    Private Shared Function NajdiParamOdKomint(ByVal cnTemp As SqlClient.SqlConnection, ByVal wSifKup As String, ByRef KojaCenaKom As String, ByRef Aneks1 As String) As Boolean
        Dim sqlDR As SqlDataReader
        Dim sqlcmd As New SqlCommand
        Try
            sqlcmd.Connection = cnTemp
            sqlcmd.CommandType = CommandType.Text
            sqlcmd.CommandText = "SELECT KojaCena, Aneks1 FROM Komint WHERE Sifra_Kup=@Sifra_Kup"
            sqlcmd.Parameters.Add(New SqlParameter("@Sifra_Kup", wSifKup))
            sqlDR = sqlcmd.ExecuteReader
            With sqlDR
                If .Read Then
                    KojaCenaKom = Konv.ObjVoStr(sqlDR("KojaCena"))
                    Aneks1 = Konv.ObjVoStr(sqlDR("Aneks1"))
                End If
                .Close()
            End With
        Catch ex As Exception
            MessageBox.Show("Zemam param. od komint: " & ex.Message)
            Try
                sqlDR.Close()
            Catch ex2 As Exception

            End Try
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Adds the key parameters shared by the header and line procedures so that both use the same
    ''' key. Sifra_OE must parse as Int16 and wBroj_Dok as Int32, or this throws.
    ''' </summary>
    Private Shared Sub ParamKluc(ByVal Sifra_OE As String, ByVal wBroj_Dok As String, ByVal MojCmd As SqlCommand, ByVal wPakLista As BazaPakListaCE.PakListaPolinja, ByVal Sifra_Dok As Integer, ByVal Sifra_Prim As String, ByVal ImaDodatna As String)
        With MojCmd
            .Parameters.Add(New SqlParameter("@Sifra_oe", Convert.ToInt16(Sifra_OE)))
            .Parameters.Add(New SqlParameter("@Sifra_dok", Sifra_Dok))
            '29.03.2015
            .Parameters.Add(New SqlParameter("@Broj_Dok", Convert.ToInt32(wBroj_Dok)))
            .Parameters.Add(New SqlParameter("@Sifra_Prim", IIf(Sifra_Prim = "", DBNull.Value, Sifra_Prim)))
            .Parameters.Add(New SqlParameter("@Imadodatna", IIf(ImaDodatna = "", DBNull.Value, ImaDodatna)))
        End With
    End Sub
    Private Shared Function DodajStavr(ByVal Sifra_OE As String, ByVal Sifra_Dok As Integer, ByVal wBrojDok As String, ByVal wDokrID As Integer, ByVal cnTemp As SqlClient.SqlConnection, ByVal sqlTrans As SqlTransaction, ByVal MojCmd As SqlCommand, ByVal wStavki() As ZaStavr, ByVal wPakLista As BazaPakListaCE.PakListaPolinja, ByRef wPorakaGreska As String, ByVal Sifra_Prim As String, ByVal VlIzl As String, ByVal Sifra_Za As String) As Boolean
        Dim BrStavki As Integer
        Dim Tros As Decimal = 0
        Dim ImaDodatna As String = ""

        If Sifra_Za = "3" Then
            If VlIzl = "I" Then
                ImaDodatna = "D"
            Else
                ImaDodatna = "P"
            End If
        End If
        Try
            With MojCmd
                For BrStavki = 0 To UBound(wStavki)
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "sp_ZacuvajStavr"
                    .Connection = cnTemp
                    .Transaction = sqlTrans
                    .CommandTimeout = bTimeOut
                    .Parameters.Clear()
                    ' Parameters are cleared on every pass because the one command is reused for
                    ' each line.
                    ParamKluc(Sifra_OE, wBrojDok, MojCmd, wPakLista, Sifra_Dok, Sifra_Prim, ImaDodatna)
                    .Parameters.Add(New SqlParameter("@RBr", BrStavki + 1))
                    .Parameters.Add(New SqlParameter("@VlIzl", VlIzl))
                    .Parameters.Add(New SqlParameter("@Sifra_art", wStavki(BrStavki).Sifra_Art))
                    .Parameters.Add(New SqlParameter("@Kolic", wStavki(BrStavki).Kolicina))
                    .Parameters.Add(New SqlParameter("@DokCena", wStavki(BrStavki).DokCena))
                    .Parameters.Add(New SqlParameter("@MagCena", wStavki(BrStavki).MagCena))
                    .Parameters.Add(New SqlParameter("@NabCena", wStavki(BrStavki).NabCena))
                    .Parameters.Add(New SqlParameter("@POsn", wStavki(BrStavki).POsn))
                    .Parameters.Add(New SqlParameter("@POsnPren", wStavki(BrStavki).POsn))
                    .Parameters.Add(New SqlParameter("@PTar", wStavki(BrStavki).PTar))
                    ' The three rebate parameters are sent only when both modPrv settings match.
                    ' Lines from NapraviStavkiZaStavr carry zero in them.
                    If modPrv.OrgEdRabati3 = "3" Then
                        If modPrv.UcesDodOdArt = "D" Then
                            .Parameters.Add(New SqlParameter("@UcesDod", wStavki(BrStavki).UcesDod))
                            .Parameters.Add(New SqlParameter("@UcesOsn", wStavki(BrStavki).UcesOsn))
                            .Parameters.Add(New SqlParameter("@UcesKol", wStavki(BrStavki).UcesKol))
                        End If

                    End If
                    .Parameters.Add(New SqlParameter("@Uces", wStavki(BrStavki).Uces))
                    .Parameters.Add(New SqlParameter("@DanDokCena", wStavki(BrStavki).DanDokCena))
                    .Parameters.Add(New SqlParameter("@DanMagCena", "D"))
                    .Parameters.Add(New SqlParameter("@CenaIznos", "N"))
                    .Parameters.Add(New SqlParameter("@Kod_Danok", "D"))
                    .Parameters.Add(New SqlParameter("@Datum_Dok", wPakLista.Datum))
                    ' Lines with ImaKomerc 0 send Paketi as @Tros. The others send an empty
                    ' string.
                    If wStavki(BrStavki).ImaKomerc = 0 Then
                        .Parameters.Add(New SqlParameter("@Tros", wStavki(BrStavki).Paketi))
                    Else
                        .Parameters.Add(New SqlParameter("@Tros", ""))
                    End If

                    .Parameters.Add(New SqlParameter("@KontrSer", DBNull.Value))
                    .Parameters.Add(New SqlParameter("@DaliCenaSoa", "D"))
                    .Parameters.Add(New SqlParameter("@ImeMat", ""))
                    .Parameters.Add(New SqlParameter("@EdMera", ""))
                    .Parameters.Add(New SqlParameter("@StaviNabcKata", "N"))
                    .Parameters.Add(New SqlParameter("@Dobav", DBNull.Value))
                    .Parameters.Add(New SqlParameter("@KaloProc", DBNull.Value))

                    ' @dokrid ties the line to the header just saved. For a mirrored document it
                    ' is the second header's ID.
                    .Parameters.Add(New SqlParameter("@dokrid", wDokrID))

                    .ExecuteNonQuery()

                Next
            End With


        Catch ex As SqlException
            ' Only SqlException is caught here. Other errors, such as a failed key conversion in
            ' ParamKluc, propagate to the caller, whose Catch rolls back.
            wPorakaGreska = wPorakaGreska & "Greska -- Zacuvaj stavr " & ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Acts only when modPrv.PoKojaCena is "P". It then reads the plan price for the article on the
    ''' given date through SP_DajPlanCenaZaArt. For any other setting it returns True and leaves the
    ''' ByRef values untouched. ProcOsn and Sifra_tar are never set here.
    ''' </summary>
    Private Shared Function DajCeniZaDok(ByVal wSifArt As String, ByRef Cena As Decimal, ByRef DanCena As String, ByRef ProcOsn As Decimal, ByRef Sifra_tar As String, ByVal cnTemp As SqlConnection, ByVal Denes As Date) As Boolean
        Dim sqlcmd As New SqlClient.SqlCommand
        Dim bSuccess As Boolean = True
        Dim wImaZapis As String
        With sqlcmd
            .Connection = cnTemp
            .CommandType = CommandType.StoredProcedure
        End With
        Try
            If modPrv.PoKojaCena = "P" Then
                With sqlcmd
                    .CommandText = "SP_DajPlanCenaZaArt"
                    .Parameters.Clear()
                    .Parameters.Add(New SqlParameter("@Sifra_Oe", BazaKonfigCE.TekOpcii.Sifra_OE_Pak))
                    .Parameters.Add(New SqlParameter("@Sifra_Art", wSifArt))
                    .Parameters.Add(New SqlParameter("@Datum_Cena", Denes))
                    .Parameters.Add(New SqlParameter("@Cena", SqlDbType.Decimal))
                    .Parameters("@Cena").Direction = ParameterDirection.Output
                    .Parameters("@Cena").Scale = 4
                    .Parameters.Add(New SqlParameter("@DanCena", SqlDbType.Char, 1))
                    .Parameters("@DanCena").Direction = ParameterDirection.Output

                    .Parameters.Add(New SqlParameter("@ImaZapis", SqlDbType.Char, 1))
                    .Parameters("@ImaZapis").Direction = ParameterDirection.Output

                    .Parameters.Add(New SqlParameter("@Greska", SqlDbType.Int))
                    .Parameters("@Greska").Direction = ParameterDirection.ReturnValue
                    .ExecuteNonQuery()
                    Cena = Konv.ObjVoDec(sqlcmd.Parameters("@Cena").Value)
                    DanCena = Konv.ObjVoStr(sqlcmd.Parameters("@DanCena").Value)

                    wImaZapis = Konv.ObjVoStr(sqlcmd.Parameters("@ImaZapis").Value)
                    ' An empty @ImaZapis output means no price record was found, which gives False
                    ' while keeping whatever price was returned.
                    If wImaZapis = "" Then bSuccess = False
                End With
            End If
        Catch ex As Exception
            bSuccess = False
            MessageBox.Show("Ne moze da se najde magacinska cena za art." & wSifArt)
        End Try

        Return bSuccess
    End Function
    ''' <summary>
    ''' Reads the article's price and its tax-inclusive flag through sp_soart_kompakt. A nonzero
    ''' return code gives False. The other declared outputs are not read back.
    ''' </summary>
    Private Shared Function DajCenaOdSoart(ByVal cnTemp As SqlConnection, ByVal Sifra_OE As String, ByVal wSifArt As String, ByRef Cena As Decimal, ByRef DanCena As String) As Boolean
        '25.03.2004
        Dim sqlcmd As New SqlClient.SqlCommand
        Dim bSuccess As Boolean = True
        With sqlcmd
            .Connection = cnTemp
            .CommandType = CommandType.StoredProcedure
        End With
        Try
            With sqlcmd
                .CommandText = "sp_soart_kompakt"
                .Parameters.Clear()
                .Parameters.Add(New SqlParameter("@Sifra_Art", wSifArt))
                .Parameters.Add(New SqlParameter("@Sifra_OE", Sifra_OE))
                .Parameters.Add(New SqlParameter("@Vlez", SqlDbType.Decimal))
                .Parameters("@Vlez").Direction = ParameterDirection.Output
                .Parameters("@Vlez").Scale = 6
                .Parameters.Add(New SqlParameter("@Izlez", SqlDbType.Decimal))
                .Parameters("@Izlez").Direction = ParameterDirection.Output
                .Parameters("@Izlez").Scale = 6
                .Parameters.Add(New SqlParameter("@Sifra_Tar", SqlDbType.Char, 3))
                .Parameters("@sifra_tar").Direction = ParameterDirection.Output
                .Parameters.Add(New SqlParameter("@ProcOsn", SqlDbType.Decimal))
                .Parameters("@ProcOsn").Direction = ParameterDirection.Output
                .Parameters("@ProcOsn").Scale = 2

                .Parameters.Add(New SqlParameter("@cena", SqlDbType.Decimal))
                .Parameters("@cena").Direction = ParameterDirection.Output
                .Parameters("@cena").Scale = 4
                .Parameters.Add(New SqlParameter("@DanCena", SqlDbType.Char, 1))
                .Parameters("@DanCena").Direction = ParameterDirection.Output
                .Parameters.Add(New SqlParameter("@Greska", SqlDbType.Int))
                .Parameters("@Greska").Direction = ParameterDirection.ReturnValue

                .ExecuteNonQuery()

                If Convert.ToInt32(.Parameters("@Greska").Value) = 0 Then
                    Cena = Konv.ObjVoDec(sqlcmd.Parameters("@Cena").Value)
                    DanCena = Konv.ObjVoStr(sqlcmd.Parameters("@DanCena").Value)
                    bSuccess = True
                Else
                    bSuccess = False
                End If
            End With
        Catch ex As Exception
            MessageBox.Show("Ne moze da se najde prodazna cena za art. " & wSifArt)
            bSuccess = False
        End Try

        Return bSuccess
    End Function
    ''' <summary>
    ''' Fetches a document price by source. KojaCena "1" reads the first row of sp_EtiketiArt, with
    ''' DanCena forced to "D". "S" reads the outputs of sp_soart_kompakt. Any other value fetches
    ''' nothing, and the ByRef values stay as given.
    ''' </summary>
    Private Shared Function DajDokCenaZaArt(ByVal wSifArt As String, ByRef Cena As Decimal, ByRef DanCena As String, ByRef wProcOsn1 As Decimal, ByRef wSifTar1 As String, ByVal Sifra_Oe As String, ByVal Sifra_Dok As String, ByVal cnTemp As SqlClient.SqlConnection, ByVal KojaCena As String) As Boolean
        Dim sqlDR As SqlDataReader
        Dim SqlCmd As New SqlCommand
        Try
            If KojaCena = "1" Then 'od etiketi
                With SqlCmd
                    .Connection = cnTemp
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "sp_EtiketiArt"
                    .Parameters.Clear()
                    .Parameters.Add(New SqlParameter("@Sifra_art", wSifArt))
                    .Parameters.Add(New SqlParameter("@Sifra_oe", Konv.TxtVoInt16(Sifra_Oe)))
                    sqlDR = .ExecuteReader
                End With
                With sqlDR
                    ' With no row, the ByRef values stay as the caller passed them.
                    If .Read Then
                        Cena = Konv.ObjVoDec(sqlDR("DogCena"))
                        DanCena = "D"
                        wProcOsn1 = Konv.ObjVoDec(sqlDR("ProcOsn"))
                        wSifTar1 = Konv.ObjVoStr(sqlDR("Sifra_Tar"))
                    End If
                    .Close()
                End With
            ElseIf KojaCena = "S" Then  'od soart
                With SqlCmd
                    .Connection = cnTemp
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "sp_soart_kompakt"
                    .Parameters.Clear()
                    .Parameters.Add(New SqlParameter("@Sifra_art", wSifArt))
                    .Parameters.Add(New SqlParameter("@Sifra_oe", Konv.TxtVoInt16(Sifra_Oe)))
                    .Parameters.Add(New SqlParameter("@Cena", SqlDbType.Decimal))
                    .Parameters("@Cena").Direction = ParameterDirection.Output
                    .Parameters("@Cena").Scale = 6

                    .Parameters.Add(New SqlParameter("@ProcOsn", SqlDbType.Decimal))
                    .Parameters("@ProcOsn").Direction = ParameterDirection.Output
                    .Parameters("@ProcOsn").Scale = 2
                    .Parameters.Add(New SqlParameter("@Sifra_Tar", SqlDbType.Char, 3))
                    .Parameters("@Sifra_Tar").Direction = ParameterDirection.Output

                    .Parameters.Add(New SqlParameter("@DanCena", SqlDbType.Char, 1))
                    .Parameters("@DanCena").Direction = ParameterDirection.Output
                    .ExecuteNonQuery()
                    Cena = Konv.ObjVoDec(.Parameters("@Cena").Value)
                    DanCena = Konv.ObjVoStr(.Parameters("@DanCena").Value)
                    wProcOsn1 = Konv.ObjVoDec(.Parameters("@ProcOsn").Value)
                    wSifTar1 = Konv.ObjVoStr(.Parameters("@Sifra_Tar").Value)
                End With
            End If

        Catch ex As Exception
            ' On error the reader is closed if it was opened. The exception itself is swallowed.
            Try : sqlDR.Close() : Catch : End Try
        End Try
    End Function
End Class
