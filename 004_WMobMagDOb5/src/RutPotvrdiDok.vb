' Confirms a scanned document. It first saves the pack list and its lines locally in one SQL CE
' transaction. Then, depending on the AzServer setting, it sends the pack list, a material
' document or an order to the server, and it may print. PotvrdiDokCel drives the flow and
' PotvrdiDok chains the local save to ZacuvajNaServer. The pack number given locally comes back
' through ByRef parameters, so the server save and the printing use that same number. Two separate
' routines build return orders or return documents from comparison tables and save them straight
' to the server.
Imports System.Data.SqlServerCe
Imports System.Data.SqlClient

Public Class RutPotvrdiDok
    ''' <summary>
    ''' Returns True when the local save succeeds and every configured server save also succeeds. A
    ''' printing failure is shown to the user but does not change the result, so the caller cannot
    ''' tell from the return value whether printing happened.
    ''' </summary>
    Public Shared Function PotvrdiDokCel(ByVal DaliNaServer As Boolean, ByVal tblFaktZbirniStavki As DataTable, _
        ByVal TabStavkiKakoStoSeVnesuvani As DataTable, _
        ByVal PolinjaNaracka As BazaNaracki.NarackaPolinja, _
        ByVal PorakaAzurLok As JaviPor, ByVal PorakaAzurServer As JaviPor, ByVal PorakaPec As JaviPor, _
        ByVal BrKopiiFak As String, ByVal BrKopiiPakL As String, ByVal Prevoznik As String, _
        ByVal RabotamSoSifraDok As String, _
        ByVal ctrlPrik As Windows.Forms.Control, _
        ByVal OnLineReUse As Boolean, ByVal OpcOptimBaranjeArt As Boolean, _
        ByVal wOpisDok As String, ByVal wOpisBr As String, _
        ByVal SakamVoSifraDok As String, _
        ByVal wStavNarac() As BazaNaracki.StavkiNar, ByVal ImaNar As Boolean, ByVal ImaDok As Boolean, _
        ByVal DokrID_Za_Narac As Integer) As Boolean


        ' Holds the result, which stays False unless PotvrdiDok reports success.
        Dim PrenData As Boolean           'da istopiram ako glupo prenapravam da znam dali da napravam
        Dim StavarKojiOdnosi() As BazaNaracki.StavkiNar
        Dim StavInterno() As BazaNaracki.StavkiNar

        Dim sBrPak As String
        Dim s_sifraOE As String


        ' Both tables are required; when either is missing, nothing is saved and no progress
        ' message is shown.
        If tblFaktZbirniStavki Is Nothing OrElse TabStavkiKakoStoSeVnesuvani Is Nothing Then
            MsgBox("Nema niedna stavka")
            Return False
        Else

            If DaliNaServer Then
                ' Resolves article data for the rows as they were entered, filling StavInterno.
                ' The summary table is then rebuilt from it instead of being used as it stands.
                ResolArt.NajdiPodatociZaArtikli(TabStavkiKakoStoSeVnesuvani, StavInterno, False, ctrlPrik, OnLineReUse, OpcOptimBaranjeArt)

                ' Empties the summary table and commits that state, so the refill starts from a
                ' table with no rows and no pending changes.
                tblFaktZbirniStavki.Clear()
                tblFaktZbirniStavki.AcceptChanges()
                ' Converts the resolved items into StavarKojiOdnosi, which the next call writes
                ' into the emptied summary table.
                pnlFaktura.NapolniVoPoleOdRascisteniStavki(StavInterno, StavarKojiOdnosi)
                pnlFaktura.CistoNapolniTabela(StavarKojiOdnosi, tblFaktZbirniStavki)
            End If

            PrenData = False

            '/////////Pakuvanje////////////////

            PorakaAzurLok.Javi()
            ' DoEvents lets the progress message paint before the blocking save begins.
            System.Windows.Forms.Application.DoEvents()

            ' s_sifraOE and sBrPak start empty and are filled ByRef by the local save, so printing
            ' gets the OE code and pack number that were just assigned.
            If RutPotvrdiDok.PotvrdiDok(DaliNaServer, s_sifraOE, sBrPak, tblFaktZbirniStavki, _
                TabStavkiKakoStoSeVnesuvani, PolinjaNaracka, PorakaAzurServer, BrKopiiFak, BrKopiiPakL, RabotamSoSifraDok, OnLineReUse, _
                wOpisDok, wOpisBr, SakamVoSifraDok, wStavNarac, ImaNar, ImaDok, DokrID_Za_Narac) Then
                PrenData = True
                ' Print errors are caught here so that a document that was already saved still
                ' reports success.
                Try
                    If TekOpcProv.PecCelDok Then
                        PorakaPec.Javi()
                        System.Windows.Forms.Application.DoEvents()
                        PecDok.PecatiDok(s_sifraOE, sBrPak)
                        PorakaPec.Brisi()
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            End If

            ' The local progress message is cleared on every path that gets past the empty-table
            ' check.
            PorakaAzurLok.Brisi()
            Return PrenData
        End If
    End Function

    ''' <summary>
    ''' The server step runs only when the local save succeeded and DaliNaServer is True. When
    ''' DaliNaServer is False, a local-only notice is shown and the result stays True.
    ''' </summary>
    Private Shared Function PotvrdiDok(ByVal DaliNaServer As Boolean, ByRef SifOe As String, ByRef BrojPak As String, _
        ByVal tblFaktZbirniStavki As DataTable, ByVal TabStavkiKakoStoSeVnesuvani As DataTable, _
        ByVal PolinjaNaracka As BazaNaracki.NarackaPolinja, _
        ByVal PorakaAzurServer As JaviPor, ByVal BrKopiiFak As String, ByVal BrKopiiPakL As String, _
        ByVal RabotamSoSifraDok As String, ByVal OnLineReuse As Boolean, _
        ByVal wOpisDok As String, ByVal wOpisBr As String, _
        ByVal SakamVoSifraDok As String, _
        ByVal wStavNarac() As BazaNaracki.StavkiNar, ByVal ImaNar As Boolean, _
        ByVal ImaDok As Boolean, ByVal DokrID_Za_Narac As Integer) As Boolean
        '//////////////////////////////////////////////////////////
        Dim PakListaStavki() As BazaPakListaStavCE.PakStavPolinja
        Dim wPakListaGlava As BazaPakListaCE.PakListaPolinja
        Dim sRezProm As Boolean

        ' The OE code from the configuration goes into the header before the local save, which
        ' copies it out to SifOe.
        wPakListaGlava.Sifra_Oe = Convert.ToInt32(BazaKonfigCE.TekOpcii.Sifra_OE_Pak)

        ' The header and PakListaStavki come back filled with the new number, the date and the
        ' saved lines. They are exactly what ZacuvajNaServer sends.
        sRezProm = ZacuvajLokalnoPakLista(SifOe, BrojPak, wPakListaGlava, TabStavkiKakoStoSeVnesuvani, PakListaStavki)

        If sRezProm Then
            If Not DaliNaServer Then
                Msg.Kazi("k-az-samo-lok", "", False)
            Else
                sRezProm = ZacuvajNaServer(PorakaAzurServer, wPakListaGlava, BrKopiiPakL, PakListaStavki, tblFaktZbirniStavki, _
                    PolinjaNaracka, BrKopiiFak, OnLineReuse, wOpisDok, wOpisBr, SakamVoSifraDok, wStavNarac, ImaNar, ImaDok, DokrID_Za_Narac)
            End If
        End If
        Return sRezProm
    End Function

    ''' <summary>
    ''' AzServer decides what is sent. With P or an empty value, only the pack list is sent. With M,
    ''' only the document or order is sent. With D, the pack list is sent and then the document.
    ''' With any other letter nothing is sent and the call just marks the pack list as transferred.
    ''' The result is True only if every step that ran succeeded.
    ''' </summary>
    Public Shared Function ZacuvajNaServer(ByVal PorakaAzurServer As JaviPor, _
        ByVal wPakListaGlava As BazaPakListaCE.PakListaPolinja, ByVal BrKopiiPakL As String, _
        ByVal SiteStavkiPakLista() As BazaPakListaStavCE.PakStavPolinja, _
        ByVal tblFaktZbirniStavki As DataTable, _
        ByVal PolinjaNaracka As BazaNaracki.NarackaPolinja, ByVal BrKopiiFak As String, _
        ByVal OnLineReUse As Boolean, ByVal wOpisDok As String, ByVal wOpisBr As String, _
        ByVal SakamVoSifraDok As String, _
        ByVal wStavNarac() As BazaNaracki.StavkiNar, ByVal ImaNar As Boolean, _
        ByVal ImaDok As Boolean, ByVal DokrId_Za_Narac As Integer) As Boolean

        Dim SnimenaPakLista As Boolean = False
        Dim SnimenDok As Boolean = False

        ' There is nothing to send, so the local pack list is marked transferred at once and
        ' success is reported.
        If Not TekOpcProv.PakuvNaServer AndAlso Not TekOpcProv.DokrNaServer Then
            BazaPakListaCE.OznaciPrenesen(BazaKonfigCE.TekOpcii.Sifra_OE_Pak, wPakListaGlava.Broj_Pak.ToString)
            Return True
        End If

        PorakaAzurServer.Javi()
        System.Windows.Forms.Application.DoEvents()
        ' When pack lists are not sent, for example with AzServer M, the pack-list step counts as
        ' done so the document step can still run.
        If TekOpcProv.PakuvNaServer Then
            SnimenaPakLista = BazaPakLista.ZacuvajPakLista(wPakListaGlava, SiteStavkiPakLista, BrKopiiPakL, OnLineReUse)
        Else
            SnimenaPakLista = True
        End If
        If SnimenaPakLista Then
            If TekOpcProv.DokrNaServer Then
                ' frmGlavna.KadeDokVoGlavnaBaza chooses between a material document and an order.
                ' The order uses the order code from the configuration.
                If frmGlavna.KadeDokVoGlavnaBaza = frmGlavna.KadeDokVoGlavnaBazaMozni.Dokr Then
                    ' This result overwrites SnimenaPakLista, so from here on the flag stands for
                    ' the whole chain and not only for the pack list.
                    SnimenaPakLista = BazaDokr.ZacuvajMaterijalno(wPakListaGlava, tblFaktZbirniStavki, PolinjaNaracka, _
                        BrKopiiFak, "", SakamVoSifraDok, OnLineReUse, _
                        wOpisDok, wOpisBr, wStavNarac, ImaNar)
                Else
                    SnimenaPakLista = BazaNaracki.ZacuvajNaracka(BazaKonfigCE.TekOpcii.Sifra_Nar_Vo_Nar, wPakListaGlava, tblFaktZbirniStavki, PolinjaNaracka, _
                        BrKopiiFak, "", "", OnLineReUse, _
                        wOpisDok, ImaDok, DokrId_Za_Narac)
                End If
            End If
        End If
        If SnimenaPakLista Then
            SnimenDok = True
        End If
        ' The progress message is cleared whether the saves succeeded or failed.
        PorakaAzurServer.Brisi()        'javato na formata treba da gi vrakja vo normala

        ' The pack list is marked transferred only after full success. After a failure it stays
        ' unmarked locally.
        If SnimenaPakLista Then
            If SnimenDok Then
                BazaPakListaCE.OznaciPrenesen(BazaKonfigCE.TekOpcii.Sifra_OE_Pak, wPakListaGlava.Broj_Pak.ToString)
            End If
        End If

        Return SnimenaPakLista
    End Function

    ''' <summary>
    ''' Builds an order only from articles whose scanned quantity is higher than the document
    ''' quantity, then saves it with TipNarPovr as the order type. Returns False when there are no
    ''' such articles.
    ''' </summary>
    Public Shared Function ZacNarZaPovratNaServer(ByVal TipNarPovr As Integer, ByVal PorakaAzurServer As JaviPor, _
        ByVal tblSporedba As DataTable, ByVal tblSkenirano As DataTable, _
        ByVal PolinjaNaracka As BazaNaracki.NarackaPolinja, ByVal BrKopiiFak As String, _
        ByVal OnLineReUse As Boolean, ByVal wOpisDok As String) As Boolean
        '/////////////////////////////////////////////////////////////////////
        Dim i, j, iBrStavNar As Integer
        Dim KolicPoDok, KolicPoScan As Decimal
        Dim rowPok, rowSkan As DataRow
        Dim tblNaracka As DataTable
        Dim wCol As DataColumn

        Dim wPakListaGlava As BazaPakListaCE.PakListaPolinja

        Dim SnimenaNar As Boolean = False
        Dim SnimenDok As Boolean = False
        Dim sArtikl As String
        Dim PostojatRazl As Boolean

        ' Only the OE code and today's date are set on the header; no pack number is assigned for
        ' this order.
        wPakListaGlava.Sifra_Oe = Convert.ToInt32(BazaKonfigCE.TekOpcii.Sifra_OE_Pak)
        wPakListaGlava.Datum = Date.Today
        tblNaracka = New DataTable

        ' The column order must match the order of the values given to Rows.Add further down.
        wCol = New DataColumn("Br", Type.GetType("System.Int16"))
        tblNaracka.Columns.Add(wCol)
        wCol = New DataColumn("Nom", Type.GetType("System.String"))
        tblNaracka.Columns.Add(wCol)
        wCol = New DataColumn("Sifra_Art", Type.GetType("System.String"))
        tblNaracka.Columns.Add(wCol)
        wCol = New DataColumn("ImeArt", Type.GetType("System.String"))
        tblNaracka.Columns.Add(wCol)
        wCol = New DataColumn("EdMera", Type.GetType("System.String"))
        tblNaracka.Columns.Add(wCol)
        wCol = New DataColumn("Kolic", Type.GetType("System.Decimal"))
        tblNaracka.Columns.Add(wCol)
        wCol = New DataColumn("ImaKomerc", Type.GetType("System.Int32"))
        tblNaracka.Columns.Add(wCol)
        wCol = New DataColumn("Uces", Type.GetType("System.Decimal"))
        tblNaracka.Columns.Add(wCol)
        wCol = New DataColumn("DokCena", Type.GetType("System.Decimal"))
        tblNaracka.Columns.Add(wCol)
        wCol = New DataColumn("MagCena", Type.GetType("System.Decimal"))
        tblNaracka.Columns.Add(wCol)
        wCol = New DataColumn("ProcOsn", Type.GetType("System.Decimal"))
        tblNaracka.Columns.Add(wCol)
        wCol = New DataColumn("Sifra_Tar", Type.GetType("System.String"))
        tblNaracka.Columns.Add(wCol)
        wCol = New DataColumn("DokVredn", Type.GetType("System.Decimal"))
        tblNaracka.Columns.Add(wCol)


        ' A value of -1 means no order lines. The Br numbering of lines starts at 0.
        iBrStavNar = -1
        For i = 0 To tblSporedba.Rows.Count - 1
            rowPok = tblSporedba.Rows(i)
            KolicPoDok = Konv.ObjVoDec(rowPok.Item("Kolic_PoDok"))
            KolicPoScan = Konv.ObjVoDec(rowPok.Item("Kolic_PoScan"))
            sArtikl = Konv.ObjVoStr(rowPok.Item("Sifra_Art")).Trim
            ' Articles with fewer or equal scanned units are ignored. Only an excess of scanned
            ' units becomes an order line.
            If KolicPoScan > KolicPoDok Then  'postoi razlika
                PostojatRazl = True

                ' Finds the first scanned row with the same article code. Its ImaKomerc, Uces,
                ' prices and tax code are copied into the order line.
                For j = 0 To tblSkenirano.Rows.Count - 1
                    rowSkan = tblSkenirano.Rows(j)

                    If Konv.ObjVoStr(rowSkan.Item("Sifra_Art")).Trim = sArtikl Then
                        Dim s As String = Konv.ObjVoStr(rowSkan.Item("EdMera")).Trim
                        If s.Length >= 2 AndAlso s.StartsWith("kg") Then
                            If Konv.ObjVoDec(rowSkan.Item("ImaKomerc")) < 1 Then
                                If KolicPoScan - 1 > KolicPoDok Then
                                    PostojatRazl = False
                                End If
                            End If
                        End If

                        Exit For
                    End If
                Next

                If PostojatRazl Then
                    iBrStavNar = iBrStavNar + 1
                    ' The quantity is the document quantity minus the scanned quantity, so it is
                    ' negative. For example, 5 on the document and 7 scanned gives -2. The numbers
                    ' are passed as strings and the DataTable converts them to the column types.
                    tblNaracka.Rows.Add(iBrStavNar.ToString, "", sArtikl, "", _
                        "", (KolicPoDok - KolicPoScan).ToString, rowSkan.Item("ImaKomerc"), rowSkan.Item("Uces"), _
                        rowSkan.Item("DokCena"), rowSkan.Item("MagCena"), rowSkan.Item("ProcOsn"), _
                        rowSkan.Item("Sifra_Tar"), "0")
                End If
            End If
        Next

        ' No server call and no progress message happen when no line was added.
        If iBrStavNar > -1 Then
            PorakaAzurServer.Javi()
            System.Windows.Forms.Application.DoEvents()
            SnimenaNar = BazaNaracki.ZacuvajNaracka(TipNarPovr, wPakListaGlava, tblNaracka, PolinjaNaracka, BrKopiiFak, "", "", OnLineReUse, _
                wOpisDok, False, 0)
            If SnimenaNar Then
                SnimenDok = True
            End If
            PorakaAzurServer.Brisi()        'javato na formata treba da gi vrakja vo normala
        End If

        Return SnimenaNar
    End Function

    ''' <summary>
    ''' Assigns the next local pack number, then saves the header and the lines in one SQL CE
    ''' transaction. Either both are committed or both are rolled back. Returns False on any
    ''' failure, after showing the error.
    ''' </summary>
    Private Shared Function ZacuvajLokalnoPakLista(ByRef SifOe As String, ByRef BrojPak As String, _
        ByRef wPakListaGlava As BazaPakListaCE.PakListaPolinja, _
        ByVal TabStavkiKakoStoSeVnesuvani As DataTable, _
        ByRef SiteStavkiPakLista() As BazaPakListaStavCE.PakStavPolinja) As Boolean
        '//////////////////////////////////////////////////////////
        Dim sqlTransCE As SqlCeTransaction
        Dim InTrans As Boolean = False
        Dim sRezProm As Boolean = False
        Dim BrPak As Integer

        Try
            ' A number of zero or below stops everything before any transaction is opened.
            BrPak = BazaPakListaCE.SledenBrojPak

            'datum vo NewDokPoIzbor
            Dim DatumDokCE As Date = Date.Today

            If BrPak <= 0 Then
                MessageBox.Show("Ne mozam da najdam nareden BROJ-lokalno")
            Else
                wPakListaGlava.Broj_Pak = BrPak
                wPakListaGlava.Datum = DatumDokCE
                wPakListaGlava.Broj_Rabn = 0
                ' The ByRef outputs give the caller the OE code and the pack number as strings for
                ' printing.
                SifOe = wPakListaGlava.Sifra_Oe.ToString

                BrojPak = wPakListaGlava.Broj_Pak.ToString
                sRezProm = True
            End If

            If sRezProm Then
                ' Header and lines share the transaction on modPrv.cn, so a failed line never
                ' leaves a half-saved pack list.
                sqlTransCE = modPrv.cn.BeginTransaction()
                InTrans = True

                'pakuvanje
                sRezProm = BazaPakListaCE.ZacuvajPakLista(sqlTransCE, wPakListaGlava)

                If sRezProm Then
                    sRezProm = ZacuvajPakListaStavLokalno(sqlTransCE, wPakListaGlava, TabStavkiKakoStoSeVnesuvani, SiteStavkiPakLista)
                End If

                If sRezProm Then
                    sqlTransCE.Commit()
                Else
                    sqlTransCE.Rollback()
                End If

                ' InTrans is reset after the commit or rollback so the exception handlers do not
                ' roll back a transaction that has already finished.
                InTrans = False
            End If
        Catch ex As SqlCeException
            sRezProm = False
            Try
                If InTrans Then
                    sqlTransCE.Rollback()
                End If

                UnvCE.PrikaziCEGreska(ex)
            Catch ex2 As Exception

            End Try
        Catch ex As Exception
            sRezProm = False
            Try
                If InTrans Then
                    sqlTransCE.Rollback()
                End If
                MsgBox(ex.Message)
            Catch ex2 As Exception

            End Try
        End Try

        Return sRezProm
    End Function

    ''' <summary>
    ''' Saves each non-blank row as a numbered pack-list line inside the caller's transaction. The
    ''' saved lines are collected into SiteStavki for the later server save.
    ''' </summary>
    Private Shared Function ZacuvajPakListaStavLokalno(ByVal sqlTransCE As SqlCeTransaction, _
        ByVal wPakListaGlava As BazaPakListaCE.PakListaPolinja, _
        ByVal wTabela As DataTable, _
        ByRef SiteStavki() As BazaPakListaStavCE.PakStavPolinja) As Boolean


        Dim RedenBroj As Integer
        Dim RowStavka As DataRow
        Dim SifArtikl As String
        Dim decTezina As Decimal
        Dim iBrStav As Integer = wTabela.Rows.Count
        Dim BarKodPak As String
        Dim rbr As Integer = 0

        Dim RezPoslWin As Boolean = False
        Dim wPakListaStavka As BazaPakListaStavCE.PakStavPolinja
        Dim Greska As Boolean

        ' All lines share the header's OE code and pack number, so these are copied once before
        ' the loop.
        wPakListaStavka.Sifra_Oe = wPakListaGlava.Sifra_Oe
        wPakListaStavka.Broj_Pak = wPakListaGlava.Broj_Pak

        Greska = False
        For RedenBroj = 0 To iBrStav - 1
            RowStavka = wTabela.Rows(RedenBroj)
            SifArtikl = RowStavka.Item("Sifra_Art").ToString.Trim
            ' The row's Tezina value becomes the line quantity.
            decTezina = Konv.TxtVoDec(RowStavka.Item("Tezina").ToString)
            BarKodPak = Konv.ObjVoStr(RowStavka.Item("Nom")).Trim

            ' A row is skipped only when both the article code and Nom are empty. For rows A,
            ' blank, B, the lines get Rbr values 1 and 2 with no gap.
            If Not (SifArtikl = "" AndAlso BarKodPak = "") Then
                rbr = rbr + 1
                wPakListaStavka.Sifra_Art = SifArtikl
                wPakListaStavka.Kolic = decTezina
                wPakListaStavka.BarKodPak = BarKodPak
                wPakListaStavka.Rbr = rbr
                wPakListaStavka.SpecOzn = ""
                wPakListaStavka.Paketi = 0

                ' The loop stops at the first line that fails to save. The caller then rolls back
                ' the whole transaction.
                RezPoslWin = BazaPakListaStavCE.ZacuvajPakListaStav(sqlTransCE, wPakListaStavka)
                If Not RezPoslWin Then
                    Greska = True
                    Exit For
                Else
                    ' The array grows by one for each saved line. If no line is saved, it stays
                    ' exactly as the caller passed it.
                    ReDim Preserve SiteStavki(rbr - 1)
                    SiteStavki(rbr - 1) = wPakListaStavka
                End If
            End If
        Next

        If Greska Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Gets the server's current date and time from the output parameter of sp_SistemskoVreme,
    ''' including the time of day. The connection must already be open, and a DBNull output would
    ''' make Convert.ToDateTime throw.
    ''' </summary>
    Public Shared Function NajdiDenesOdServer(ByVal cnTemp As SqlConnection) As Date
        Dim sqlCmdMozno As New SqlCommand
        Dim sysVreme As Date


        With sqlCmdMozno
            .Connection = cnTemp
            .CommandType = CommandType.StoredProcedure
            .CommandText = "sp_SistemskoVreme"

            .Parameters.Clear()

            .Parameters.Add(New SqlClient.SqlParameter("@SysVreme", SqlDbType.DateTime))

            .Parameters("@SysVreme").Direction = ParameterDirection.Output

            .ExecuteNonQuery()

            sysVreme = Convert.ToDateTime(.Parameters("@SysVreme").Value)

        End With

        Return sysVreme
    End Function

    ''' <summary>
    ''' Saves the final table as a material document with TipDokPovr as its document code. The
    ''' header has only the OE code and today's date, and no order lines are linked to it.
    ''' </summary>
    Public Shared Function ZacDokZaPovratNaServer(ByVal TipDokPovr As String, ByVal PorakaAzurServer As JaviPor, _
        ByVal tblKrajna As DataTable, _
        ByVal PolinjaNaracka As BazaNaracki.NarackaPolinja, ByVal BrKopiiFak As String, _
        ByVal OnLineReUse As Boolean, ByVal wOpisDok As String) As Boolean
        '/////////////////////////////////////////////////////////////////////
        Dim SnimenDok As Boolean = False
        Dim wPakListaGlava As BazaPakListaCE.PakListaPolinja

        wPakListaGlava.Sifra_Oe = Convert.ToInt32(BazaKonfigCE.TekOpcii.Sifra_OE_Pak)
        wPakListaGlava.Datum = Date.Today

        PorakaAzurServer.Javi()
        System.Windows.Forms.Application.DoEvents()

        SnimenDok = BazaDokr.ZacuvajMaterijalno(wPakListaGlava, tblKrajna, PolinjaNaracka, _
            BrKopiiFak, "", TipDokPovr, OnLineReUse, _
            wOpisDok, "", Nothing, False)

        PorakaAzurServer.Brisi()        'javato na formata treba da gi vrakja vo normala

        Return SnimenDok
    End Function

End Class
