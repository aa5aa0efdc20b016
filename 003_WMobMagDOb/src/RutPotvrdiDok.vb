' Confirms an entered document. It can first resolve the scanned lines on the server and rebuild
' the summary table. It then saves a pack list header and its items to the local SQL Server CE
' database in one transaction. Depending on the server options, it finally saves the pack list
' and/or the document or order on the server and marks the local pack list as transferred.
' PotvrdiDokCel is the entry point and handles the messages and printing. PotvrdiDok runs the
' local save first and sends nothing to the server unless that save succeeds. NajdiDenesOdServer
' reads the server's system time.
Imports System.Data.SqlServerCe
Imports System.Data.SqlClient

Public Class RutPotvrdiDok

    ''' <summary>
    ''' Returns True once the local save, and the server save when requested, has succeeded. A
    ''' printing error is shown but does not change the result.
    ''' </summary>
    Public Shared Function PotvrdiDokCel(ByVal DaliNaServer As Boolean, _
                                    ByVal tblFaktZbirniStavki As DataTable, ByVal TabStavkiKakoStoSeVnesuvani As DataTable, _
                                    ByVal PolinjaNaracka As BazaNaracki.NarackaPolinja, _
                                    ByVal PorakaAzurLok As JaviPor, ByVal PorakaAzurServer As JaviPor, _
                                    ByVal PorakaPec As JaviPor, _
                                    ByVal BrKopiiFak As String, ByVal BrKopiiPakL As String, _
                                    ByVal Prevoznik As String, _
                                    ByVal RabotamSoSifraDok As String, _
                                    ByVal ctrlPrik As Control, ByVal OnLineReUse As Boolean, _
                                    ByVal OpcOptimBaranjeArt As Boolean, ByVal wOpisDok As String) As Boolean
        Dim StGlava As String, StCelaZbirna As String
        Dim acStavkiRascisteni As BazaNaracki.StavkiNar()

        ' If either table is missing, the method stops before anything is saved.
        If tblFaktZbirniStavki Is Nothing OrElse TabStavkiKakoStoSeVnesuvani Is Nothing Then
            MsgBox("Nema niedna stavka")
            Return False
        End If

        If DaliNaServer Then
            ' Uses the Nom/Tezina layout. It rewrites codes and bar codes in the entered table, so
            ' the local save below stores the resolved values.
            ResolArt.NajdiPodatociZaArtikli(TabStavkiKakoStoSeVnesuvani, acStavkiRascisteni, False, ctrlPrik, _
            OnLineReUse, OpcOptimBaranjeArt)
            ' Emptied and committed so the summary holds only rows rebuilt from the resolved
            ' items, with no pending change state.
            tblFaktZbirniStavki.Clear()
            tblFaktZbirniStavki.AcceptChanges()
            Dim StavKDokStSel As BazaNaracki.StavkiNar()
            pnlFaktura.NapolniVoPoleOdRascisteniStavki(acStavkiRascisteni, StavKDokStSel)
            pnlFaktura.CistoNapolniTabela(StavKDokStSel, tblFaktZbirniStavki)
        End If

        Dim Uspeh As Boolean = False
        ' The local-save message is shown before saving and cleared at the end, whatever the
        ' outcome.
        PorakaAzurLok.Javi()
        Application.DoEvents()
        If PotvrdiDok(DaliNaServer, StGlava, StCelaZbirna, tblFaktZbirniStavki, TabStavkiKakoStoSeVnesuvani, _
        PolinjaNaracka, PorakaAzurServer, BrKopiiFak, BrKopiiPakL, Prevoznik, _
        RabotamSoSifraDok, OnLineReUse, wOpisDok) Then
            Uspeh = True
            Try
                ' Printing happens only after a successful save, and only when PecKade is "C" or
                ' empty.
                If TekOpcProv.PecCelDok Then
                    PorakaPec.Javi()
                    Application.DoEvents()
                    PorakaPec.Brisi()
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End If
        PorakaAzurLok.Brisi()

        Return Uspeh
    End Function 'PotvrdiDokCel

    ''' <summary>
    ''' SifOe and BrojPak return the OE code and the pack number assigned during the local save.
    ''' </summary>
    Private Shared Function PotvrdiDok(ByVal DaliNaServer As Boolean, ByRef SifOe As String, ByRef BrojPak As String, _
                                    ByVal tblFaktZbirniStavki As DataTable, ByVal TabStavkiKakoStoSeVnesuvani As DataTable, _
                                    ByVal PolinjaNaracka As BazaNaracki.NarackaPolinja, _
                                    ByVal PorakaAzurServer As JaviPor, _
                                    ByVal BrKopiiFak As String, ByVal BrKopiiPakL As String, _
                                    ByVal Prevoznik As String, _
                                    ByVal RabotamSoSifraDok As String, ByVal OnLineReuse As Boolean, _
                                    ByVal wOpisDok As String) As Boolean

        ' -- ZACUVAJ GLAVA NA DOK 
        Dim SiteStavkiPakLista As BazaPakListaStavCE.PakStavPolinja()
        Dim wPakListaGlava As BazaPakListaCE.PakListaPolinja
        wPakListaGlava.Sifra_Oe = Convert.ToInt32(BazaKonfigCE.TekOpcii.Sifra_OE_Pak)
        If Not ZacuvajLokalnoPakLista(SifOe, BrojPak, wPakListaGlava, TabStavkiKakoStoSeVnesuvani, SiteStavkiPakLista) Then Return False

        ' In local-only mode the method reports this and counts it as success, with no server
        ' work.
        If Not DaliNaServer Then
            Msg.Kazi("k-az-samo-lok", "", False)
            Return True
        End If
        Return ZacuvajNaServer(PorakaAzurServer, wPakListaGlava, BrKopiiPakL, _
        SiteStavkiPakLista, _
        tblFaktZbirniStavki, _
        PolinjaNaracka, BrKopiiFak, OnLineReuse, wOpisDok)

    End Function 'PotvrdiDok

    ''' <summary>
    ''' AzServer "P" or empty sends only the pack list, "M" only the document, "D" both; any other
    ''' code sends nothing and marks the pack list transferred at once. The document goes through
    ''' BazaDokr or BazaNaracki depending on KadeDokVoGlavnaBaza, and only if the pack list step
    ''' succeeded or was skipped. The pack list is marked transferred only when every step that ran
    ''' succeeded, and that is also the return value.
    ''' </summary>
    Public Shared Function ZacuvajNaServer(ByVal PorakaAzurServer As JaviPor, ByVal wPakListaGlava As BazaPakListaCE.PakListaPolinja, _
                ByVal BrKopiiPakL As String, ByVal SiteStavkiPakLista As BazaPakListaStavCE.PakStavPolinja(), _
                ByVal tblFaktZbirniStavki As DataTable, ByVal PolinjaNaracka As BazaNaracki.NarackaPolinja, _
                ByVal BrKopiiFak As String, _
                ByVal OnLineReUse As Boolean, _
                ByVal wOpisDok As String) As Boolean
        Dim wAzurirajStatusPakLokalno As Boolean = False
        Dim wPorakaAktivna As Boolean = False
        If Not TekOpcProv.PakuvNaServer AndAlso Not TekOpcProv.DokrNaServer Then
            BazaPakListaCE.OznaciPrenesen(BazaKonfigCE.TekOpcii.Sifra_OE_Pak, wPakListaGlava.Broj_Pak.ToString)
            Return True
        End If
        PorakaAzurServer.Javi()
        Application.DoEvents()
        If TekOpcProv.PakuvNaServer Then
            wAzurirajStatusPakLokalno = BazaPakLista.ZacuvajPakLista(wPakListaGlava, SiteStavkiPakLista, BrKopiiPakL, OnLineReUse)
        Else
            ' A skipped pack list step counts as success, so the document step can still run.
            wAzurirajStatusPakLokalno = True
        End If
        If wAzurirajStatusPakLokalno AndAlso TekOpcProv.DokrNaServer Then
            If frmGlavna.KadeDokVoGlavnaBaza = frmGlavna.KadeDokVoGlavnaBazaMozni.Dokr Then
                wAzurirajStatusPakLokalno = BazaDokr.ZacuvajMaterijalno(wPakListaGlava, _
                tblFaktZbirniStavki, PolinjaNaracka, BrKopiiFak, _
                "", "", OnLineReUse, wOpisDok)
            Else
                wAzurirajStatusPakLokalno = BazaNaracki.ZacuvajNaracka(wPakListaGlava, _
                    tblFaktZbirniStavki, PolinjaNaracka, BrKopiiFak, _
                    "", "", OnLineReUse, wOpisDok)
            End If
        End If
        If wAzurirajStatusPakLokalno Then wPorakaAktivna = True
        ' The server message is cleared before the local status is updated, whether or not the
        ' save succeeded.
        PorakaAzurServer.Brisi()

        If wAzurirajStatusPakLokalno Then
            If wPorakaAktivna Then
                'Azuriraj Status Prenesen
                BazaPakListaCE.OznaciPrenesen(BazaKonfigCE.TekOpcii.Sifra_OE_Pak, wPakListaGlava.Broj_Pak.ToString)
            End If
        End If
        Return wAzurirajStatusPakLokalno

    End Function

    ''' <summary>
    ''' Assigns the next local pack number and today's date, then saves the header and items in one
    ''' CE transaction, committing only when both succeed. SifOe and BrojPak are set as soon as a
    ''' number is found, so they are filled even if the save then fails.
    ''' </summary>
    Private Shared Function ZacuvajLokalnoPakLista(ByRef SifOe As String, ByRef BrojPak As String, _
                                ByRef wPakListaGlava As BazaPakListaCE.PakListaPolinja, _
                                ByVal TabStavkiKakoStoSeVnesuvani As DataTable, _
                                ByRef SiteStavkiPakLista As BazaPakListaStavCE.PakStavPolinja()) As Boolean

        Dim IniciranaTransaction As Boolean = False
        Dim sqlTransCE As SqlCeTransaction = Nothing
        Dim ZaChekSQL As Boolean = False
        Try
            Dim wNajdenoBrojPakCE As Integer = BazaPakListaCE.SledenBrojPak()
            Dim vreme As DateTime = Date.Today
            ' A number of zero or below means none could be obtained. Nothing is saved and False
            ' is returned.
            If wNajdenoBrojPakCE <= 0 Then
                MessageBox.Show("Ne mozam da najdam nareden BROJ-lokalno")
                ZaChekSQL = False
            Else
                wPakListaGlava.Broj_Pak = wNajdenoBrojPakCE
                wPakListaGlava.Datum = vreme
                wPakListaGlava.Broj_Rabn = 0
                SifOe = wPakListaGlava.Sifra_Oe.ToString
                BrojPak = wPakListaGlava.Broj_Pak.ToString
                ZaChekSQL = True
            End If

            If ZaChekSQL Then
                sqlTransCE = cn.BeginTransaction()
                IniciranaTransaction = True

                ZaChekSQL = BazaPakListaCE.ZacuvajPakLista(sqlTransCE, wPakListaGlava)
                If ZaChekSQL Then
                    ZaChekSQL = ZacuvajPakListaStavLokalno(sqlTransCE, wPakListaGlava, _
                    TabStavkiKakoStoSeVnesuvani, SiteStavkiPakLista)
                End If
                If ZaChekSQL Then
                    sqlTransCE.Commit()
                Else
                    sqlTransCE.Rollback()
                End If
                ' Cleared after the commit or rollback, so the handlers below never roll back a
                ' finished transaction.
                IniciranaTransaction = False
            End If
        Catch ex As SqlServerCe.SqlCeException
            ZaChekSQL = False
            ' The rollback and the error display are wrapped so that a failure in either cannot
            ' escape. The function still returns False.
            Try
                If IniciranaTransaction Then sqlTransCE.Rollback()
                UnvCE.PrikaziCEGreska(ex)
            Catch
            End Try
        Catch ex As Exception
            ZaChekSQL = False
            Try
                If IniciranaTransaction Then sqlTransCE.Rollback()
                MsgBox(ex.Message)
            Catch
            End Try
        End Try

        Return ZaChekSQL
    End Function 'ZacuvajLokalnoPakLista

    ''' <summary>
    ''' Inserts one item for each entered row that has a code or a bar code, inside the caller's
    ''' transaction. Rows with both blank are skipped and use no sequence number, so rows A, blank,
    ''' B are saved with Rbr 1 and 2. SiteStavki grows only after each successful insert, so it
    ''' mirrors what was written. The first failed insert stops the loop.
    ''' </summary>
    Private Shared Function ZacuvajPakListaStavLokalno(ByVal sqlTransCE As SqlCeTransaction, _
                                    ByVal wPakListaGlava As BazaPakListaCE.PakListaPolinja, _
                                    ByVal wTabela As DataTable, _
                                    ByRef SiteStavki As BazaPakListaStavCE.PakStavPolinja()) _
                                                            As Boolean

        Dim wKolku As Integer = wTabela.Rows.Count
        Dim wTezina As Decimal
        Dim wBarKodPak As String
        Dim wNajdenoRedenBroj, I As Integer
        Dim WRow1 As DataRow
        Dim wSifraArt As String
        Dim StavkaPak As BazaPakListaStavCE.PakStavPolinja
        Dim IziglaSoGreska As Boolean = False

        StavkaPak.Sifra_Oe = wPakListaGlava.Sifra_Oe
        StavkaPak.Broj_Pak = wPakListaGlava.Broj_Pak

        Dim wSqlGreska As Boolean = False
        For I = 0 To wKolku - 1
            WRow1 = wTabela.Rows(I)
            wSifraArt = WRow1.Item("Sifra_Art").ToString.Trim
            wTezina = Konv.TxtVoDec(WRow1.Item("Tezina").ToString)

            wBarKodPak = Konv.ObjVoStr(WRow1.Item("Nom")).Trim
            If wSifraArt <> "" OrElse wBarKodPak <> "" Then
                wNajdenoRedenBroj += 1

                StavkaPak.Sifra_Art = wSifraArt
                StavkaPak.Kolic = wTezina
                StavkaPak.BarKodPak = wBarKodPak
                StavkaPak.Rbr = wNajdenoRedenBroj
                StavkaPak.SpecOzn = ""
                StavkaPak.Paketi = 0

                If Not BazaPakListaStavCE.ZacuvajPakListaStav(sqlTransCE, StavkaPak) Then
                    IziglaSoGreska = True
                    Exit For
                Else
                    ReDim Preserve SiteStavki(wNajdenoRedenBroj - 1)
                    SiteStavki(wNajdenoRedenBroj - 1) = StavkaPak
                End If
            End If
        Next I
        ' wSqlGreska ends True only when no insert failed. That value is returned, so True means
        ' success.
        If IziglaSoGreska Then
            wSqlGreska = False
        Else
            wSqlGreska = True 'Transakcija mora da e USPESNO zavrseni
        End If
        ZacuvajPakListaStavLokalno = wSqlGreska
    End Function 'ZacuvajPakListaStavLokalno

    Public Shared Function NajdiDenesOdServer(ByVal cnTemp As SqlConnection) As DateTime
        Dim sqlCmd As New SqlClient.SqlCommand
        With sqlCmd
            .Connection = cnTemp
            .CommandType = CommandType.StoredProcedure
            .CommandText = "sp_SistemskoVreme"
            .Parameters.Clear()
            .Parameters.Add(New SqlClient.SqlParameter("@SysVreme", SqlDbType.DateTime))
            .Parameters.Item("@SysVreme").Direction = ParameterDirection.Output
            .ExecuteNonQuery()
            NajdiDenesOdServer = Convert.ToDateTime(.Parameters.Item("@SysVreme").Value)
        End With
    End Function 'NajdiDenesOdServer
End Class 'RutPotvrdiDok
