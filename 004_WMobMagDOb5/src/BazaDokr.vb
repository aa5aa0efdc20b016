' Saves a record through sp_ZacuvajDokr and its line rows through sp_ZacuvajStavr, all inside one
' SQL transaction, and can read such a record back for checking. ZacuvajMaterijalno drives the
' save. It first resolves the type settings with NajdiTipDok and a candidate number with
' NajdiNarBrDok, both outside the transaction. It then builds the ZaStavr array and its running
' totals with NapraviStavkiZaStavr, opens the transaction, and writes the record, the lines and,
' when ImaNar is set, the order-line updates. When Sifra_Za is "3" a second record with VlIzl "V"
' is written under the same Sifra_Dok and Broj_Dok. ProveriDokr runs the reverse path through
' PodigniDokr and then PodigniStaDokr, joined by the DokrId the first returns.
Imports System.Data.SqlClient
Public Class BazaDokr

    ''' <summary>
    ''' CommandTimeout in seconds, applied to the write commands: sp_ZacuvajDokr, sp_ZacuvajStavr
    ''' and the two order procedures. The read-only commands keep the SqlCommand default.
    ''' </summary>
    Public Shared bTimeOut As Integer = 100

    ''' <summary>
    ''' Three-part key that PodigniDokr needs before it will query. A zero in any part makes it
    ''' return False without touching the database.
    ''' </summary>
    Public Structure KlucDokr
        Public Sifra_Oe As Integer
        Public Sifra_Dok As Integer
        Public Broj_Dok As Integer
    End Structure
    ''' <summary>
    ''' Receives the columns that PodigniDokr reads from SP_PodigniDokr. ImeOrged, BrPec, ePrenesen,
    ''' KojaCena, Spec_Forma_Pec, Vreme_Dok, Sifra_Div and Ispratnica are not filled there.
    ''' </summary>
    Public Structure DokrPolinja
        Public Sifra_Oe As Integer
        Public ImeOrged As Integer
        Public Sifra_Dok As Integer
        Public Broj_Dok As Integer
        Public Sifra_Kup As String
        Public ImeKup As String
        Public Sifra_Obj As Integer
        Public Uces As Decimal
        Public Rok As Integer
        Public Sifra_Mest As Integer
        Public Datum_Dok As DateTime
        Public Identif_Br As String
        Public BrPec As Integer
        Public ePrenesen As String
        Public DokrId As Integer
        Public KojaCena As String
        Public Kasa As Decimal
        Public Spec_Forma_Pec As String
        Public Vreme_Dok As String
        Public Sifra_Div As Integer
        Public Ispratnica As String
        Public Sifra_pat As String
        Public DanDokCena As String
        Public danmagcena As String
        Public sifra_oper As String
        Public sifra_nivo As String
        Public datum_vnes As DateTime
        Public toc200 As Decimal
    End Structure
    Private Structure ZaMagStavr
        Public Sifra_Art As String
        Public SpecOsn As String
        Public Kolicina As Decimal
        Public Lot As String
        Public Paketi As Decimal
        Public ImaKomerc As Integer
    End Structure
    ''' <summary>
    ''' Working line item. NapraviStavkiZaStavr fills it from the grid rows and PodigniStaDokr fills
    ''' it from the database. DodajStavr writes each element as one sp_ZacuvajStavr call, and
    ''' NaracKontraStavPoDokr matches elements to order lines by trimmed Sifra_Art.
    ''' </summary>
    Public Structure ZaStavr
        Public Sifra_Art As String
        Public ImeArt As String
        Public EdMera As String
        Public Kolicina As Decimal
        Public Paketi As Decimal
        Public ImaKomerc As Decimal
        Public DokCena As Decimal
        Public DanDokCena As String
        Public DanMagCena As String
        Public MagCena As Decimal
        Public NabCena As Decimal
        Public Uces As Decimal
        Public POsn As Decimal
        Public PTar As String
        Public UcesOsn As Decimal
        Public UcesDod As Decimal
        Public UcesKol As Decimal
        Public POsnPren As Decimal
        Public AltKolic As Decimal
    End Structure

    ''' <summary>
    ''' Returns True only when every write succeeded and the transaction committed. On any False or
    ''' exception the transaction is rolled back and the connection reset. Helper messages collect
    ''' in wPorakaGreska and are shown once at the end, after the connection is closed.
    ''' </summary>
    Public Shared Function ZacuvajMaterijalno(ByVal wPakLista As BazaPakListaCE.PakListaPolinja, ByVal tblStavkiFakt As DataTable, ByVal wNarac As BazaNaracki.NarackaPolinja, ByVal BrKopiiFak As String, ByVal Sifra_Prev As String, ByVal SakamVoSifDok As String, ByVal OpcDrziKonekcija As Boolean, ByVal wOpisDok As String, ByVal wOpisBr As String, ByVal wStavNarac() As BazaNaracki.StavkiNar, ByVal ImaNar As Boolean) As Boolean

      Dim cnCen As SqlClient.SqlConnection = Nothing
      Dim VoSqlTrans As SqlClient.SqlTransaction = Nothing
      Dim TekStavr() As BazaDokr.ZaStavr = Nothing
      Dim Denes As DateTime

      Dim tmpOk As Boolean = False
      Dim Dok_Sifra_Oe As String
      Dim Sifra_Oe As String
      Dim wToc200 As Decimal
      Dim wMagVr As Decimal
      Dim wMagVrDan As Decimal
      Dim wDanok1 As Decimal
      Dim wDanok2 As Decimal
      Dim DokrId As Integer
      Dim VlIzl As String
      Dim wPorakaGreska As String
      Dim Sifra_Prim As String
      Dim NacinZatv As String = Nothing
      Dim Sifra_Za As String = Nothing
      Dim Sifra_dok As Integer = 0
      Dim Sifra_Div As String
      Dim Broj_Dok As String = Nothing
      Dim tipnal As Integer
      Dim Konto As String = Nothing
      Dim wPDanok1 As Decimal
      Dim wPDanok2 As Decimal
      Dim wMarza As Decimal
      Dim Dev As String = Nothing
      Dim Znak As Integer

      ' Default direction; NajdiTipDok overwrites it with "V" or "I" from TipDok.Vl_Izl.
      VlIzl = "I"
      wPorakaGreska = ""
      Denes = DateTime.Now
      ' wNarac.DanDokCena becomes "D" only when VratiDokCena is "D" and DaliDDVObvrznik holds;
      ' otherwise "N". DodajDokr later sends this value as @Dandokcena.
      wNarac.DanMagCena = "D"
        If VratiDokCena = "D" Then
            If DaliDDVObvrznik Then
                wNarac.DanDokCena = "D"
            Else
                wNarac.DanDokCena = "N"
            End If
        Else
            wNarac.DanDokCena = "N"
        End If


      ' A failed connect returns False with no message and without reaching the close call at the
      ' end.
      If Not UnvSQL.KonektirajSeServer(cnCen, OpcDrziKonekcija) Then
         Return False
      End If

      wMagVr = 0 'Pocetna mag. vred
      wMagVrDan = 0 'Pocetna mag. vred
      wToc200 = 0 'Pocetna toc200
      wDanok1 = 0 'Pocetna vred.dan - Osnovna stapka
      wDanok2 = 0 'Pocetna vred.dan - Smanetale stapka
      wPDanok1 = 0 'Pocetna pres. dan - Osnovna stapka
      wPDanok2 = 0 'Pocetna pres. dan - Smanetale stapka
      wMarza = 0
      ' Sign applied to every line quantity. NajdiTipDok sets it to -1 when TipDok.Plus_Minus is
      ' "-".
      Znak = 1
      Try

         ' The server clock replaces the local time. This value becomes @Datum_dok and @DodadenNa
         ' on the record and @Datum_Dok on every line.
         Denes = RutPotvrdiDok.NajdiDenesOdServer(cnCen)

        Dim SpecKomint As String

         ' A non-blank SakamVoSifDok forces that type. Otherwise the configured Sifra_Dok_Vo_Dokr
         ' is used, and when that is 0 NajdiTipDok resolves the type from the order type.
         If SakamVoSifDok.Trim <> "" Then
            Sifra_dok = Konv.TxtVoInt(SakamVoSifDok)
         Else
            Sifra_dok = BazaKonfigCE.TekOpcii.Sifra_Dok_Vo_Dokr
         End If
         ' NajdiTipDok fills NacinZatv, Sifra_Za, VlIzl, Konto, tipnal, Dev and Znak, and may
         ' replace Sifra_dok. It returns False both when no TipDok row matches and on an error,
         ' but only the error path adds text to wPorakaGreska.
         If Not NajdiTipDok(cnCen, wNarac.Sifra_Nar, Sifra_dok, NacinZatv, wPorakaGreska, Sifra_Za, VlIzl, Konto, tipnal, Dev, Znak) Then
            UnvSQL.ResetKonekcijaSQL()
            Return False
         End If
         ' Broj_Dok here is only the proposal read from BrDok. DodajDokr sends it as InputOutput
         ' @Broj_Dok and replaces it with what the procedure returns.
         If Not NajdiNarBrDok(cnCen, Sifra_dok, Broj_Dok, wPorakaGreska) Then
            UnvSQL.ResetKonekcijaSQL()
            Return False
         End If

         ' The same test guards building the lines here and writing them below. When it is false
         ' the record is saved with no lines and TekStavr stays Nothing.
         If SakamVoSifDok.Trim = "" OrElse (BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("DozvoliSifraDok").Trim = "D" AndAlso Not BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("NarIliDokr").ToUpper = "NAR") Then
            ' The totals are accumulated onto the ByRef variables, which is why they are all set
            ' to 0 before the Try.
            If Not NapraviStavkiZaStavr(TekStavr, tblStavkiFakt, cnCen, wToc200, wMagVr, wMagVrDan, wDanok1, wDanok2, wPakLista.Datum, Sifra_Za, wPDanok1, wPDanok2, wMarza, Znak) Then 'Formiranje na StavrArray()
               UnvSQL.ResetKonekcijaSQL()
               Return False
            End If
         End If

         ' These blanks reach DodajDokr as empty strings, which it turns into DBNull for
         ' @Spec_Forma_Pec and @Sifra_Prim on the first record.
         Dok_Sifra_Oe = ""
            Sifra_Prim = ""
            Sifra_Div = ""
            SpecKomint = ""


         ' The configured Sifra_OE_Pak is the org unit of the first record. The same value keys
         ' the BrDok lookup in NajdiNarBrDok.
         Sifra_Oe = BazaKonfigCE.TekOpcii.Sifra_OE_Pak

         ' The transaction starts only after all reads. One SqlCommand, MojCmd, is then reused for
         ' the record and every line, each call clearing its parameters first.
         VoSqlTrans = cnCen.BeginTransaction
         Dim MojCmd As New SqlClient.SqlCommand

         ' DodajDokr updates Broj_Dok and DokrId ByRef from the procedure's output, so DodajStavr
         ' links the lines through the DokrId the server returned.
         If DodajDokr(Sifra_Oe, Sifra_dok, Broj_Dok, DokrId, cnCen, VoSqlTrans, MojCmd, wPakLista, tipnal, wToc200, wMagVr, wMagVrDan, wNarac, wPorakaGreska, wDanok1, wDanok2, BrKopiiFak, SpecKomint, Sifra_Div, VlIzl, Sifra_Za, Sifra_Prev, Denes, wPDanok1, wPDanok2, wMarza, Konto, wOpisDok, wOpisBr) Then
            tmpOk = True
            If SakamVoSifDok.Trim = "" OrElse (BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("DozvoliSifraDok").Trim = "D" AndAlso Not BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("NarIliDokr").ToUpper = "NAR") Then
               tmpOk = DodajStavr(Sifra_Oe, Sifra_dok, Broj_Dok, DokrId, cnCen, VoSqlTrans, MojCmd, TekStavr, wPakLista, wPorakaGreska, Sifra_Div, VlIzl, Sifra_Za, Denes) 'Zacuvcanje na STAVR
            End If
            If tmpOk Then
                ' Order lines are updated only after the lines were stored, inside the same
                ' transaction, so a failure there also rolls back the record.
                If ImaNar Then
                    tmpOk = NaracKontraStavPoDokr(TekStavr, wNarac, wStavNarac, VoSqlTrans, NacinZatv, cnCen, wPorakaGreska)
                End If
            End If
         End If
         If tmpOk Then
            ' For Sifra_Za "3" a second record is written with the order's Sifra_Oe and the same
            ' Sifra_dok and Broj_Dok the first call returned. Sifra_Div carries the first org unit
            ' into @Sifra_Prim, and VlIzl "V" makes DodajDokr and DodajStavr send @Imadodatna "P"
            ' instead of "D". The lines are repeated from the same TekStavr, with the same signed
            ' quantities.
            If Sifra_Za = "3" Then
               Sifra_Oe = wNarac.Sifra_Oe.ToString
               Sifra_Div = BazaKonfigCE.TekOpcii.Sifra_OE_Pak
               VlIzl = "V"
               If DodajDokr(Sifra_Oe, Sifra_dok, Broj_Dok, DokrId, cnCen, VoSqlTrans, MojCmd, wPakLista, tipnal, wToc200, wMagVr, wMagVrDan, wNarac, wPorakaGreska, wDanok1, wDanok2, BrKopiiFak, SpecKomint, Sifra_Div, VlIzl, Sifra_Za, Sifra_Prev, Denes, wPDanok1, wPDanok2, wMarza, Konto, wOpisDok, wOpisBr) Then
                  If SakamVoSifDok.Trim = "" OrElse (BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("DozvoliSifraDok").Trim = "D" AndAlso Not BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("NarIliDokr").ToUpper = "NAR") Then
                     tmpOk = DodajStavr(Sifra_Oe, Sifra_dok, Broj_Dok, DokrId, cnCen, VoSqlTrans, MojCmd, TekStavr, wPakLista, wPorakaGreska, Sifra_Div, VlIzl, Sifra_Za, Denes) 'Zacuvcanje na STAVR-PLUS
                  End If
               Else
                  tmpOk = False
               End If
            End If
         End If
         If tmpOk Then
            ' On commit, the shown key is built from Sifra_Oe, which for Sifra_Za "3" is the
            ' second record's org unit.
            VoSqlTrans.Commit()
            Msg.Kazi("Dokument : ", Sifra_Oe & "-" & Sifra_dok & "/" & Broj_Dok, True)

         Else
            Try
               ' A rollback error is ignored so that the connection reset below still runs.
               VoSqlTrans.Rollback()
            Catch
            End Try
            UnvSQL.ResetKonekcijaSQL()
         End If
      Catch ex As Exception
         ' Any unexpected exception, including one from the helpers that do not catch it
         ' themselves, lands here. The message is shown at once and the transaction is rolled back
         ' if it was begun.
         tmpOk = False
         Try
            If Not VoSqlTrans Is Nothing Then VoSqlTrans.Rollback()
            MsgBox(ex.Message & ex.GetType().ToString)
         Catch
         End Try
         UnvSQL.ResetKonekcijaSQL()
      End Try

      ' Reached on every path after a successful connect. OpcDrziKonekcija decides whether the
      ' connection is kept open.
      UnvSQL.ZatvoriServerSQL(False, OpcDrziKonekcija)

      ' wPorakaGreska may hold several appended helper messages, so it is shown even when tmpOk is
      ' True, for example after a message left by NajdiTipDok.
      If wPorakaGreska <> "" Then
         MessageBox.Show(wPorakaGreska)
      End If

      Return tmpOk

   End Function

    ''' <summary>
    ''' Builds the line array from the rows with a non-blank Sifra_Art and adds their values onto
    ''' the ByRef totals. Toc200 is the priced value, MagVr and MagVrDan are the MagCena values
    ''' without and with POsn, wDanok1 and wDanok2 split the POsn amount of the priced value at 15,
    ''' and wPDanok1 and wPDanok2 do the same for MagCena. wMarza is derived from these. Returns
    ''' False after showing a message on any exception.
    ''' </summary>
    Public Shared Function NapraviStavkiZaStavr(ByRef TekStavr() As BazaDokr.ZaStavr, ByVal tblstavkiFakt As DataTable, ByVal cnCen As SqlClient.SqlConnection, ByRef Toc200 As Decimal, ByRef MagVr As Decimal, ByRef MagVrDan As Decimal, ByRef wDanok1 As Decimal, ByRef wDanok2 As Decimal, ByVal Denes As DateTime, ByVal Sifra_Za As String, ByRef wPDanok1 As Decimal, ByRef wPDanok2 As Decimal, ByRef wMarza As Decimal, ByVal wZnak As Integer) As Boolean

      Dim Sql As String = ""
      Dim i As Integer, j As Integer
      Dim TBroj As Integer = -1
      Dim PomNab200 As Decimal = 0
      Dim Popust As Decimal = 0

      Dim wBr As Integer


      Try

         wBr = -1

         ' Sized one slot larger than the row count; blank rows are skipped and the array is
         ' trimmed to the rows actually used at the ReDim Preserve below.
         ReDim TekStavr(tblstavkiFakt.Rows.Count)

         For i = 0 To tblstavkiFakt.Rows.Count - 1

            ' Rows with a blank Sifra_Art do not consume an index. For rows "A", "", "B", TekStavr
            ' gets A at 0 and B at 1.
            If Konv.ObjVoStr(tblstavkiFakt.Rows(i).Item("Sifra_Art")).Trim <> "" Then

               wBr = wBr + 1
               j = wBr
               TekStavr(j).Sifra_Art = Konv.ObjVoStr(tblstavkiFakt.Rows(i).Item("Sifra_Art"))
               ' The grid sign is dropped and Znak applied. Kolic -3 or 3 both become 3, or -3
               ' when Znak is -1.
               TekStavr(j).Kolicina = Math.Abs(Konv.ObjVoDec(tblstavkiFakt.Rows(i).Item("Kolic"))) * wZnak
               TekStavr(j).ImaKomerc = Konv.ObjVoDec(tblstavkiFakt.Rows(i).Item("ImaKomerc"))
               TekStavr(j).PTar = Konv.ObjVoStr(tblstavkiFakt.Rows(i).Item("Sifra_Tar"))

                    TekStavr(j).DokCena = Konv.ObjVoDec(Konv.ObjVoStr(tblstavkiFakt.Rows(i).Item("DokCena")))
                    TekStavr(j).MagCena = Konv.ObjVoDec(Konv.ObjVoStr(tblstavkiFakt.Rows(i).Item("MagCena")))
                    TekStavr(j).Uces = Konv.ObjVoDec(Konv.ObjVoStr(tblstavkiFakt.Rows(i).Item("Uces")))
                    TekStavr(j).POsn = Konv.ObjVoDec(Konv.ObjVoStr(tblstavkiFakt.Rows(i).Item("ProcOsn")))
                    ' POsnPren equals POsn only when DaliDDVObvrznik holds, otherwise 0. It is
                    ' what NabCena divides out and what DodajStavr sends as @POsnPren.
                    TekStavr(j).POsnPren = TekStavr(j).POsn
                    If Not DaliDDVObvrznik Then TekStavr(j).POsnPren = 0

                        ' With VratiDokCena "D", DokCena is taken as including POsnPren. DokCena
                        ' 118, Uces 10 and POsnPren 18 give NabCena 118 * 0.9 / 1.18 = 90. In the
                        ' other branch the same line gives 106.2.
                        If VratiDokCena = "D" Then
                            If DaliDDVObvrznik Then
                                TekStavr(j).DanDokCena = "D"
                            Else
                                TekStavr(j).DanDokCena = "N"
                            End If
                            TekStavr(j).NabCena = TekStavr(j).DokCena * (1 - (TekStavr(j).Uces / 100)) / (1 + (TekStavr(j).POsnPren / 100))
                        Else
                            TekStavr(j).NabCena = TekStavr(j).DokCena * (1 - (TekStavr(j).Uces / 100))
                            TekStavr(j).DanDokCena = "N"
                        End If

               ' A grid without an AltKolic column leaves AltKolic at 0.
               If tblstavkiFakt.Columns.Contains("AltKolic") Then TekStavr(j).AltKolic = Konv.ObjVoDec(Konv.ObjVoStr(tblstavkiFakt.Rows(i).Item("AltKolic")))

            End If
         Next
         ' When every row is blank wBr stays -1 and the array becomes empty, so the totals loop
         ' does not run and the totals stay as passed in.
         ReDim Preserve TekStavr(wBr)


         For j = 0 To UBound(TekStavr)

                    ' Toc200 always includes POsn. For DanDokCena "D" the price already has it:
                    ' Kolicina 2, DokCena 118 and Uces 10 give 212.4. Otherwise it is added: 2 *
                    ' 100 * 0.9 * 1.18 = 212.4.
                    If TekStavr(j).DanDokCena = "D" Then
                      Toc200 = Toc200 + (TekStavr(j).Kolicina * TekStavr(j).DokCena * (1 - (TekStavr(j).Uces / 100)))
                    Else
                      Toc200 = Toc200 + (TekStavr(j).Kolicina * TekStavr(j).DokCena * (1 - (TekStavr(j).Uces / 100)) * ((1 + (TekStavr(j).POsn / 100))))
                    End If

            ' With VratiDanMagCenaVoDok "N", MagCena excludes POsn, so MagVrDan adds it. Otherwise
            ' MagCena includes it and MagVr divides it out. Kolicina 2, MagCena 75 and POsn 18
            ' give MagVr 150 and MagVrDan 177 in the first case.
            If VratiDanMagCenaVoDok = "N" Then
               MagVr = MagVr + (TekStavr(j).Kolicina * TekStavr(j).MagCena)
               MagVrDan = MagVrDan + (TekStavr(j).Kolicina * TekStavr(j).MagCena * (1 + (TekStavr(j).POsn / 100)))
            Else
               MagVr = MagVr + (TekStavr(j).Kolicina * TekStavr(j).MagCena / (1 + (TekStavr(j).POsn / 100)))
               MagVrDan = MagVrDan + (TekStavr(j).Kolicina * TekStavr(j).MagCena)
            End If

            ' Lines with POsn of 15 or more add to wDanok1 and wPDanok1. Lower rates, including 0,
            ' add to wDanok2 and wPDanok2. Popust is 0 throughout, so its factors equal 1.
            If TekStavr(j).POsn >= 15 Then

                    If TekStavr(j).DanDokCena = "D" Then
               ' The POsn share of a price that already includes it: 212.4 / 1.18 * 0.18 = 32.4.
               wDanok1 = wDanok1 + (TekStavr(j).Kolicina * TekStavr(j).DokCena * (1 - (TekStavr(j).Uces / 100)) * (1 - (Popust / 100))) / (1 + (TekStavr(j).POsn / 100)) * TekStavr(j).POsn / 100
                    Else
                        wDanok1 = wDanok1 + (TekStavr(j).Kolicina * TekStavr(j).DokCena * (1 - (TekStavr(j).Uces / 100)) * (1 - (Popust / 100)) * TekStavr(j).POsn / 100)
                    End If
               ' wPDanok1 always treats MagCena as including POsn, whatever VratiDanMagCenaVoDok
               ' says: 2 * 118 / 1.18 * 0.18 = 36.
               wPDanok1 = wPDanok1 + ((TekStavr(j).Kolicina * TekStavr(j).MagCena) / (1 + (TekStavr(j).POsn / 100))) * TekStavr(j).POsn / 100

            Else

                    If TekStavr(j).DanDokCena = "D" Then
               wDanok2 = wDanok2 + ((TekStavr(j).Kolicina * TekStavr(j).DokCena * (1 - (TekStavr(j).Uces / 100)) * (1 - (Popust / 100))) / (1 + (TekStavr(j).POsn / 100)) * TekStavr(j).POsn / 100)
                    Else
                        wDanok2 = wDanok2 + ((TekStavr(j).Kolicina * TekStavr(j).DokCena * (1 - (TekStavr(j).Uces / 100)) * (1 - (Popust / 100)) * TekStavr(j).POsn / 100))
                    End If
               wPDanok2 = wPDanok2 + ((TekStavr(j).Kolicina * TekStavr(j).MagCena) / (1 + (TekStavr(j).POsn / 100)) * TekStavr(j).POsn / 100)
            End If
         Next j


         ' wMarza uses Toc200 before its rounding. MagVr 150, Toc200 212.4 and wDanok1 32.4 give
         ' 150 - 180 = -30.
         wMarza = System.Math.Round(MagVr - ((Toc200 - wDanok1 - wDanok2)), 2)
         ' Toc200 is rounded to ZaokrFra decimals; with Popust at 0 the factor is 1.
         Toc200 = System.Math.Round(Toc200 * (1 - (Popust / 100)), ZaokrFra)
         MagVr = System.Math.Round(MagVr, 4)

      Catch ex As Exception
         ' The totals already added to the ByRef arguments are not undone; the caller aborts on
         ' False.
         MessageBox.Show("Greska vo priprema na stavki na dok. " & ex.Message)

         Return False
      End Try

      Return True

   End Function

   ''' <summary>
   ''' Proposes the next number as the stored BrDok.Broj_Dok plus one for the configured
   ''' Sifra_OE_Pak and the given type. A stored 41 yields "42", and a missing row yields "1". It
   ''' does not update BrDok.
   ''' </summary>
   Private Shared Function NajdiNarBrDok(ByVal cnTemp As SqlClient.SqlConnection, ByVal wTipDok As Integer, ByRef wBrojDok As String, ByRef wPorakaGreska As String) As Boolean

      Dim MojCmd As New SqlClient.SqlCommand
      Dim Mydatareader As SqlClient.SqlDataReader = Nothing
      Dim tmpOk As Boolean = False

      Try
         With MojCmd
            .CommandType = CommandType.Text
            .CommandText = "Select Broj_Dok from BrDok where Sifra_Oe = @Sifra_Oe and Sifra_Dok = @Sifra_Dok"
            .Connection = cnTemp
            .Parameters.Clear()
            .Parameters.AddWithValue("@Sifra_Oe", BazaKonfigCE.TekOpcii.Sifra_OE_Pak)
            .Parameters.AddWithValue("@Sifra_Dok", wTipDok)

            Mydatareader = .ExecuteReader

            If Mydatareader.Read Then
               wBrojDok = (Konv.ObjVoInt(Mydatareader("Broj_dok")) + 1).ToString
            Else
               wBrojDok = "1"
            End If

            tmpOk = True
            Mydatareader.Close()
         End With

      Catch ex As Exception
         wPorakaGreska = wPorakaGreska & "Greska -- NajdiNarBrDok " & ex.Message
         Try
            If Not Mydatareader Is Nothing Then Mydatareader.Close()
         Catch
         End Try
         tmpOk = False
      End Try

      Return tmpOk
   End Function
   ''' <summary>
   ''' Reads TipDok.Sifra_Nal for a type through ExecuteScalar, which returns the first column of
   ''' the first row. On an error it appends a message and returns False.
   ''' </summary>
   Private Shared Function NajdiTipNal(ByVal cnTemp As SqlClient.SqlConnection, ByRef wTipNal As Integer, ByVal wTipDok As Integer, ByRef wPorakaGreska As String) As Boolean
      Dim command As SqlClient.SqlCommand

      Try
         command = New SqlClient.SqlCommand("SELECT Sifra_Nal FROM TipDok WHERE Sifra_Dok=@Sifra_Dok", cnTemp)
         command.Parameters.AddWithValue("@Sifra_Dok", wTipDok)

         wTipNal = Konv.ObjVoInt(command.ExecuteScalar)

      Catch ex As Exception
         wPorakaGreska = wPorakaGreska & "Greska -- Najdi Tip Nalog " & ex.Message
         Return False
      End Try

      Return True

   End Function

   ''' <summary>
   ''' Loads the type settings. With wTipDok above 0 it reads TipDok directly. With wTipDok 0 it
   ''' follows TipNarac.OdiVo_Sifra_Dok for the order type wTipNarac, which also supplies wTipDok
   ''' and wNacinZatv.
   ''' </summary>
   Private Shared Function NajdiTipDok(ByVal cnTemp As SqlClient.SqlConnection, ByVal wTipNarac As Integer, ByRef wTipDok As Integer, ByRef wNacinZatv As String, ByRef wPorakaGreska As String, ByRef wSifraZa As String, ByRef VlIzl As String, ByRef wKonto As String, ByRef wTipNal As Integer, ByRef wDev As String, ByRef Znak As Integer) As Boolean

      Dim MojCmd As New SqlClient.SqlCommand
      Dim Mydatareader As SqlClient.SqlDataReader = Nothing
      Dim tmpOk As Boolean = False
      Dim PrvoDelStr1 As String

      Try
         With MojCmd
            .CommandType = CommandType.Text
            If wTipDok > 0 Then
                        .CommandText = "Select Sifra_Za, Vl_Izl, KoeKto, Sifra_Nal, Dev, Plus_Minus FROM TipDok WHERE Sifra_Dok= @Sifra_Dok"
                        .Parameters.AddWithValue("@Sifra_Dok", wTipDok)
            Else
               .CommandText = "Select N.OdiVo_Sifra_Dok, N.NacinZatv, D.Sifra_Za, D.Vl_Izl, D.KoeKto, D.Sifra_Nal, D.Dev, D.Plus_Minus FROM TipNarac N LEFT OUTER JOIN TipDok D ON N.OdiVo_Sifra_Dok=D.Sifra_Dok Where N.Sifra_Nar= @Sifra_Nar"
               .Parameters.AddWithValue("@Sifra_Nar", wTipNarac)
            End If

            .Connection = cnTemp

            Mydatareader = .ExecuteReader
            If Mydatareader.Read Then
               ' Only the order-type query returns OdiVo_Sifra_Dok and NacinZatv, so these columns
               ' are read only when the caller passed 0.
               If wTipDok = 0 Then
                  wTipDok = Konv.ObjVoInt(Mydatareader("OdiVo_Sifra_Dok"))
                  wNacinZatv = Konv.ObjVoStr(Mydatareader("NacinZatv"))
               End If

               wSifraZa = Konv.ObjVoStr(Mydatareader("Sifra_Za")).Trim
               VlIzl = Konv.ObjVoStr(Mydatareader("Vl_Izl"))
                        PrvoDelStr1 = Konv.ObjVoStr(Mydatareader("KoeKto"))
                        ' Only the first space-separated word of KoeKto is kept as wKonto.
                        wKonto = PrvoKonto(PrvoDelStr1)

               ' Any Vl_Izl other than "V", including blank, becomes "I".
               If VlIzl <> "V" Then
                  VlIzl = "I"
               End If
                        wTipNal = Konv.ObjVoInt(Mydatareader("Sifra_Nal"))
                        wDev = Konv.ObjVoStr(Mydatareader("Dev"))
                        ' Only "-" in Plus_Minus gives -1; any other value, blank included, gives
                        ' 1.
                        If Konv.ObjVoStr(Mydatareader("Plus_minus")) = "-" Then Znak = -1 Else Znak = 1


               tmpOk = True
            Else
               ' No matching row returns False without adding a message.
               tmpOk = False

            End If
            Mydatareader.Close()
         End With

      Catch ex As Exception


         wPorakaGreska = wPorakaGreska & "Greska -- Najdi tip dok.od naracki" & ex.Message
         Try
            If Not Mydatareader Is Nothing Then Mydatareader.Close()
         Catch
         End Try
         tmpOk = False
      End Try

      Return tmpOk
   End Function

   ''' <summary>
   ''' Finds the DokrID and VlIzl of a saved record by the three order keys of wNarac. When no row
   ''' exists it replaces wPorakaGreska rather than appending, and returns False.
   ''' </summary>
   Private Shared Function NajdiDokrID(ByVal cnTemp As SqlClient.SqlConnection, ByVal wNarac As BazaNaracki.NarackaPolinja, ByRef wDokrID As Integer, ByRef wPorakaGreska As String, ByRef VlIzl As String) As Boolean

      Dim MojCmd As New SqlClient.SqlCommand
      Dim Mydatareader As SqlClient.SqlDataReader = Nothing
      Dim tmpOk As Boolean = False


      Try
         With MojCmd
            .CommandType = CommandType.Text
            .CommandText = "Select DokrID, VlIzl FROM Dokr Where Sifra_Nar= @Sifra_Nar AND Broj_Nar=@Broj_Nar AND Sifra_OeNar=@Sifra_OeNar"
            .Parameters.AddWithValue("@Sifra_Nar", wNarac.Sifra_Nar)
            .Parameters.AddWithValue("@Broj_Nar", wNarac.Broj_Nar)
            .Parameters.AddWithValue("@Sifra_OeNar", wNarac.Sifra_Oe)
            .Connection = cnTemp

            Mydatareader = .ExecuteReader
            If Mydatareader.Read Then

               wDokrID = Konv.ObjVoInt(Mydatareader("DokrID"))
               VlIzl = Konv.ObjVoStr(Mydatareader("VlIzl"))

               tmpOk = True
            Else
               wPorakaGreska = "NE POSTI dok. napraven po ovaa narackaZATOA NE MOZE SE VNESE DOKUMENTOT"
               tmpOk = False

            End If
            Mydatareader.Close()

         End With

      Catch ex As Exception
         wPorakaGreska = wPorakaGreska & "Greska -- Najdi tip dok.od naracki" & ex.Message
         Try
            If Not Mydatareader Is Nothing Then Mydatareader.Close()
         Catch
         End Try
         tmpOk = False
      End Try

      Return tmpOk
   End Function
        ''' <summary>
        ''' Returns the text before the first space after trimming. "  401 402" becomes "401", "401"
        ''' stays "401", and blank becomes "". After the trim a space cannot be at index 0, so jj is
        ''' either -1 or above 0.
        ''' </summary>
        Public Shared Function PrvoKonto(ByVal wKoeKto As String) As String
            If wKoeKto.Trim = "" Then Return ""
            wKoeKto = wKoeKto.Trim
            Dim jj As Integer
            jj = wKoeKto.IndexOf(" ")
            If jj > 0 Then
                Return wKoeKto.Substring(0, jj)
            Else
                If wKoeKto.Length > 0 Then
                    Return wKoeKto
                Else
                    Return ""
                End If
            End If
        End Function


   Private Shared Function DodajDokr(ByVal Sifra_OE As String, ByVal Sifra_Dok As Integer, ByRef wBrojDok As String, ByRef wDokrID As Integer, ByVal cnTemp As SqlClient.SqlConnection, ByVal sqlTrans As SqlClient.SqlTransaction, ByVal MojCmd As SqlClient.SqlCommand, ByVal wPakLista As BazaPakListaCE.PakListaPolinja, ByVal wTipNal As Integer, ByVal Toc200 As Decimal, ByVal MagVr As Decimal, ByVal MagVrDan As Decimal, ByVal wNarac As BazaNaracki.NarackaPolinja, ByRef wPorakaGreska As String, ByVal wDanok1 As Decimal, ByVal wDanok2 As Decimal, ByVal BrKopii As String, ByVal wSpecFormaPec As String, ByVal Sifra_Prim As String, ByVal VlIzl As String, ByVal Sifra_Za As String, ByVal Sifra_Prev As String, ByVal DatSoVreme As DateTime, ByVal wPDanok1 As Decimal, ByVal wPDanok2 As Decimal, ByVal wMarza As Decimal, ByVal Konto As String, ByVal wOpisDok As String, ByVal wOpisBr As String) As Boolean


      Dim tmpOK As Boolean = False
      Dim RetVal As Integer

      Dim __RokPlak As Integer
      Dim __Kasa As Decimal
      Dim __Kurs As Decimal = 1
      Dim __KasaPoDDV As Decimal = 0
      Dim __Pec_Dok As Integer = 1000
      Dim __Opis As String
      Dim DanDokCena As String = ""
      Dim __Uces As Decimal
      Dim __Identif_Br As String

      Dim __Sifra_Kup As String
      Dim __Sifra_Pat As String
      Dim Sifra_Nivo As String
      Dim __Sifra_Oe As Integer
      Dim __Sifra_Nar As Integer
      Dim __Broj_Nar As Integer
      Dim __Sifra_Oper As String

      ' @Opis is fixed as the text "pak.l. " followed by the Broj_Pak of wPakLista.
      __Opis = "pak.l. " & wPakLista.Broj_Pak
      __Identif_Br = Konv.ObjVoStr(wNarac.Identif_Br)

      __Sifra_Kup = Konv.ObjVoStr(wNarac.Sifra_Kup)
      Dim __Sifra_Oe_Pult As String = Konv.ObjVoStr(wNarac.Sifra_Obj)
      __Sifra_Pat = Konv.ObjVoStr(wNarac.Sifra_Pat)
      Sifra_Nivo = Konv.ObjVoStr(wNarac.Sifra_Nivo)
      __Uces = Konv.ObjVoDec(wNarac.Uces)
      __Kasa = Konv.ObjVoDec(wNarac.Kasa)
      __RokPlak = Konv.ObjVoInt(wNarac.Rok)
      __Sifra_Oe = wNarac.Sifra_Oe
      __Sifra_Nar = wNarac.Sifra_Nar
      __Broj_Nar = wNarac.Broj_Nar
      __Sifra_Oper = Konv.ObjVoStr(wNarac.Sifra_Oper)

      ' For Sifra_Za "3" the flag passed as @Imadodatna is "D" for VlIzl "I" and "P" otherwise.
      ' For any other Sifra_Za it stays "" and becomes DBNull in ParamKluc.
      If Sifra_Za = "3" Then
         If VlIzl = "I" Then
            DanDokCena = "D"
         Else
            DanDokCena = "P"
         End If
      End If

      Try
         With MojCmd
            .CommandType = CommandType.StoredProcedure
            .CommandText = "sp_ZacuvajDokr"
            .Connection = cnTemp
            .CommandTimeout = bTimeOut
            .Transaction = sqlTrans
            .Parameters.Clear()

            ' ParamKluc adds the key and flag parameters, including @Broj_Dok as input; its
            ' direction is changed to InputOutput further down.
            ParamKluc(Sifra_OE, wBrojDok, MojCmd, wPakLista, Sifra_Dok, Sifra_Prim, DanDokCena)

            .Parameters.Add(New SqlClient.SqlParameter("@VlIzl", VlIzl))
            .Parameters.Add(New SqlClient.SqlParameter("@Sifra_Za", Sifra_Za))
            .Parameters.Add(New SqlClient.SqlParameter("@Sifra_nal", wTipNal))
                    .Parameters.Add(New SqlClient.SqlParameter("@Broj_nal", DBNull.Value))
                    .Parameters.Add(New SqlClient.SqlParameter("@identif_br", wOpisDok))
                    .Parameters.Add(New SqlClient.SqlParameter("@Ispratnica", wOpisBr))
                    .Parameters.Add(New SqlClient.SqlParameter("@Opis", __Opis))
            ' Empty strings are sent as DBNull through IIf, which also makes the parameter value
            ' an Object.
            .Parameters.Add(New SqlClient.SqlParameter("@Sifra_Kup", IIf(__Sifra_Kup = "", DBNull.Value, __Sifra_Kup)))
            .Parameters.Add(New SqlClient.SqlParameter("@Sifra_obj", IIf(__Sifra_Oe_Pult = "", DBNull.Value, __Sifra_Oe_Pult)))
            .Parameters.Add(New SqlClient.SqlParameter("@Sifra_mest", DBNull.Value))
            .Parameters.Add(New SqlClient.SqlParameter("@Datum_dok", Konv.VoSqlDat(DatSoVreme)))
            .Parameters.Add(New SqlClient.SqlParameter("@Uces", Math.Round(__Uces, 2)))
            .Parameters.Add(New SqlClient.SqlParameter("@Kasa", Math.Round(__Kasa, 2)))
            ' __KasaPoDDV stays 0, so @KasaPoDDV, @PTrosok and @ProcMarza are all 0.
            .Parameters.Add(New SqlClient.SqlParameter("@KasaPoDDV", __KasaPoDDV))
            .Parameters.Add(New SqlClient.SqlParameter("@rok", __RokPlak))
            .Parameters.Add(New SqlClient.SqlParameter("@Sifra_Pat", IIf(__Sifra_Pat = "", DBNull.Value, __Sifra_Pat)))
            .Parameters.Add(New SqlClient.SqlParameter("@SerBr", DBNull.Value))
            .Parameters.Add(New SqlClient.SqlParameter("@KojaSmetka", DBNull.Value))
            .Parameters.Add(New SqlClient.SqlParameter("@kto", IIf(Konto = "", DBNull.Value, Konto)))
            .Parameters.Add(New SqlClient.SqlParameter("@Kurs", Math.Round(__Kurs, 8)))
            .Parameters.Add(New SqlClient.SqlParameter("@KojaVal", DBNull.Value))
                    .Parameters.Add(New SqlClient.SqlParameter("@Toc200", Math.Round(Toc200, 4)))
                    .Parameters.Add(New SqlClient.SqlParameter("@Marza", Math.Round(wMarza, 4)))
            .Parameters.Add(New SqlClient.SqlParameter("@Magvr", Math.Round(MagVr, 4)))
            .Parameters.Add(New SqlClient.SqlParameter("@Magvrdan", Math.Round(MagVrDan, 4)))
                    .Parameters.Add(New SqlClient.SqlParameter("@Pdanok1", Math.Round(wPDanok1, 4))) ' Vazi za prost DDV
                    .Parameters.Add(New SqlClient.SqlParameter("@Pdanok2", Math.Round(wPDanok2, 4))) ' Vazi za prost DDV
            .Parameters.Add(New SqlClient.SqlParameter("@PTrosok", __KasaPoDDV))
            ' Uses the flag that ZacuvajMaterijalno set on wNarac before passing it in, not the
            ' local DanDokCena computed above.
            .Parameters.Add(New SqlClient.SqlParameter("@Dandokcena", wNarac.DanDokCena))
                    If VratiDanMagCenaVoDok = "N" Then
                        .Parameters.Add(New SqlClient.SqlParameter("@DanMagCena", "N"))
                    Else
                        .Parameters.Add(New SqlClient.SqlParameter("@DanMagCena", "D"))
                    End If

            .Parameters.Add(New SqlClient.SqlParameter("@CenaIznos", ""))
            .Parameters.Add(New SqlClient.SqlParameter("@ProcMarza", __KasaPoDDV))
            .Parameters.Add(New SqlClient.SqlParameter("@tekstposle", DBNull.Value))
            ' When DaliDDVObvrznik holds, the computed wDanok1 and wDanok2 are sent; otherwise
            ' @Kod_danok is "C" and both are 0.
            If DaliDDVObvrznik Then
               .Parameters.Add(New SqlClient.SqlParameter("@Kod_danok", ""))
               .Parameters.Add(New SqlClient.SqlParameter("@Danok1", Math.Round(wDanok1, 4)))
               .Parameters.Add(New SqlClient.SqlParameter("@Danok2", Math.Round(wDanok2, 4)))
            Else
               .Parameters.Add(New SqlClient.SqlParameter("@Kod_danok", "C"))
               .Parameters.Add(New SqlClient.SqlParameter("@Danok1", 0))
               .Parameters.Add(New SqlClient.SqlParameter("@Danok2", 0))
            End If
            .Parameters.Add(New SqlClient.SqlParameter("@Sifra_Nivo", IIf(Sifra_Nivo = "", DBNull.Value, Sifra_Nivo)))
            .Parameters.Add(New SqlClient.SqlParameter("@Blokiran", DBNull.Value))
                    ' A 0 in any order key is stored as DBNull.
                    .Parameters.Add(New SqlClient.SqlParameter("@Sifra_OeNar", IIf(__Sifra_Oe = 0, DBNull.Value, __Sifra_Oe)))
                    .Parameters.Add(New SqlClient.SqlParameter("@Sifra_Nar", IIf(__Sifra_Nar = 0, DBNull.Value, __Sifra_Nar)))
                    .Parameters.Add(New SqlClient.SqlParameter("@Broj_Nar", IIf(__Broj_Nar = 0, DBNull.Value, __Broj_Nar)))
                    .Parameters.Add(New SqlClient.SqlParameter("@Izrab_Nar", IIf(__Sifra_Oper = "", DBNull.Value, __Sifra_Oper)))
            .Parameters.Add(New SqlClient.SqlParameter("@Spremil", DBNull.Value))
            .Parameters.Add(New SqlClient.SqlParameter("@Usluzna", "N"))
            .Parameters.Add(New SqlClient.SqlParameter("@TekstPred", DBNull.Value))
            .Parameters.Add(New SqlClient.SqlParameter("@Pec_Dok", __Pec_Dok))
                    ' IIf evaluates both arms, so Konv.TxtVoInt(BrKopii) also runs when BrKopii is
                    ' blank; its result is then discarded.
                    .Parameters.Add(New SqlClient.SqlParameter("@Br_Kopii", IIf(BrKopii.Trim.Trim = "", DBNull.Value, Konv.TxtVoInt(BrKopii))))
                    .Parameters.Add(New SqlClient.SqlParameter("@Spec_Forma_Pec", IIf(wSpecFormaPec = "", DBNull.Value, wSpecFormaPec)))
                    .Parameters.Add(New SqlClient.SqlParameter("@Sifra_Prev", IIf(Sifra_Prev = "", DBNull.Value, Sifra_Prev)))
            .Parameters.Add(New SqlClient.SqlParameter("@DodadenNa", DatSoVreme))

            'Iminja na izlez. Parameters

            .Parameters.Add(New SqlClient.SqlParameter("@dokrid", SqlDbType.Int)) : .Parameters("@dokrid").Direction = ParameterDirection.Output
                    ' @Broj_Dok was added by ParamKluc, so it is addressed by name here to make it
                    ' InputOutput.
                    .Parameters("@Broj_Dok").Direction = ParameterDirection.InputOutput

            ' The procedure's RETURN value arrives in @Greska.
            .Parameters.Add(New SqlClient.SqlParameter("@Greska", SqlDbType.Int)) : .Parameters("@Greska").Direction = ParameterDirection.ReturnValue

            .ExecuteNonQuery()

            ' Output values are read only after ExecuteNonQuery completes without an exception.
            RetVal = Convert.ToInt32(.Parameters("@Greska").Value)
            wDokrID = Convert.ToInt32(.Parameters("@dokrid").Value)
            wBrojDok = Convert.ToString(.Parameters("@Broj_dok").Value)

         End With
         tmpOK = True
      Catch ex As Exception

         Try

            ' Reading @Greska can itself fail, in which case RetVal keeps its default of 0.
            RetVal = Convert.ToInt32(MojCmd.Parameters("@Greska").Value)
         Catch

         End Try
         ' A return value of 55500 that comes with an exception is still taken as success, and the
         ' outputs are read back as on the normal path. Any other value appends the exception text
         ' and returns False.
         If RetVal = 55500 Then
            wDokrID = Convert.ToInt32(MojCmd.Parameters("@dokrid").Value)
            wBrojDok = Convert.ToString(MojCmd.Parameters("@Broj_dok").Value)
            tmpOK = True
         Else
            wPorakaGreska = wPorakaGreska & "Greska -- Zacuvaj DOKR " & ex.Message
            tmpOK = False
         End If
      End Try

      Return tmpOK

   End Function

   ''' <summary>
   ''' Adds the five key parameters shared by sp_ZacuvajDokr, sp_ZacuvajStavr and SP_PodigniDokr.
   ''' Empty Sifra_Prim and ImaDodatna become DBNull.
   ''' </summary>
   Private Shared Sub ParamKluc(ByVal Sifra_OE As String, ByVal wBroj_Dok As String, ByVal MojCmd As SqlClient.SqlCommand, ByVal wPakLista As BazaPakListaCE.PakListaPolinja, ByVal Sifra_Dok As Integer, ByVal Sifra_Prim As String, ByVal ImaDodatna As String)

      With MojCmd

         ' Convert.ToInt16 and Convert.ToInt32 throw for non-numeric text or values out of their
         ' ranges, for example a Sifra_OE above 32767. The exception reaches the caller's Catch.
         .Parameters.Add(New SqlClient.SqlParameter("@Sifra_oe", Convert.ToInt16(Sifra_OE)))
         .Parameters.Add(New SqlClient.SqlParameter("@Sifra_dok", Sifra_Dok))
         .Parameters.Add(New SqlClient.SqlParameter("@Broj_Dok", Convert.ToInt32(wBroj_Dok)))
         .Parameters.Add(New SqlClient.SqlParameter("@Sifra_Prim", IIf(Sifra_Prim = "", DBNull.Value, Sifra_Prim)))
         .Parameters.Add(New SqlClient.SqlParameter("@Imadodatna", IIf(ImaDodatna = "", DBNull.Value, ImaDodatna)))
      End With


   End Sub
   ''' <summary>
   ''' Writes each ZaStavr as one sp_ZacuvajStavr call on the shared command and transaction, linked
   ''' by wDokrID. Only SqlException is caught, with a message appended and False returned; other
   ''' exceptions propagate to ZacuvajMaterijalno.
   ''' </summary>
   Private Shared Function DodajStavr(ByVal Sifra_OE As String, ByVal Sifra_Dok As Integer, ByVal wBrojDok As String, ByVal wDokrID As Integer, ByVal cnTemp As SqlClient.SqlConnection, ByVal sqlTrans As SqlClient.SqlTransaction, ByVal MojCmd As SqlClient.SqlCommand, ByVal wStavki() As BazaDokr.ZaStavr, ByVal wPakLista As BazaPakListaCE.PakListaPolinja, ByRef wPorakaGreska As String, ByVal Sifra_Prim As String, ByVal VlIzl As String, ByVal Sifra_Za As String, ByVal DatSoVreme As DateTime) As Boolean

      Dim i As Integer
      Dim DanDokCena As String
      Dim wDokCena As Decimal

      wDokCena = 0

      DanDokCena = ""


      ' Same rule as DodajDokr: "D" for VlIzl "I" and "P" otherwise, used only for Sifra_Za "3".
      If Sifra_Za = "3" Then

         If VlIzl = "I" Then
            DanDokCena = "D"
         Else
            DanDokCena = "P"
         End If

      End If

      Try
         ' An empty array has upper bound -1, so no line is written and True is returned.
         For i = 0 To UBound(wStavki)

                    With MojCmd

                .CommandType = CommandType.StoredProcedure
                .CommandText = "sp_ZacuvajStavr"
                .Connection = cnTemp
                .Transaction = sqlTrans
                .CommandTimeout = bTimeOut
                ' The command is the one DodajDokr used, so its previous parameters must be
                ' cleared before each line.
                .Parameters.Clear()

                ParamKluc(Sifra_OE, wBrojDok, MojCmd, wPakLista, Sifra_Dok, Sifra_Prim, DanDokCena)

                ' Row numbers start at 1: the element at index 0 is sent as @RBr 1.
                .Parameters.Add(New SqlClient.SqlParameter("@RBr", i + 1))
                .Parameters.Add(New SqlClient.SqlParameter("@VlIzl", VlIzl))

                .Parameters.Add(New SqlClient.SqlParameter("@Sifra_art", wStavki(i).Sifra_Art))
                .Parameters.Add(New SqlClient.SqlParameter("@Kolic", Math.Round(wStavki(i).Kolicina, 6)))
                        .Parameters.Add(New SqlClient.SqlParameter("@DokCena", Math.Round(wStavki(i).DokCena, 6)))
                        .Parameters.Add(New SqlClient.SqlParameter("@MagCena", Math.Round(wStavki(i).MagCena, 6)))
                        .Parameters.Add(New SqlClient.SqlParameter("@NabCena", Math.Round(wStavki(i).NabCena, 6)))
                        .Parameters.Add(New SqlClient.SqlParameter("@POsn", Math.Round(wStavki(i).POsn, 2)))
                        .Parameters.Add(New SqlClient.SqlParameter("@POsnPren", Math.Round(wStavki(i).POsnPren, 10)))
                        .Parameters.Add(New SqlClient.SqlParameter("@PTar", wStavki(i).PTar))
                        ' @UcesDod, @UcesOsn and @UcesKol are added only when OrgEdRabati3 is "3"
                        ' and UcesDodOdArt is "D". NapraviStavkiZaStavr does not fill them, so
                        ' they are 0 on this path.
                        If OrgEdRabati3 = "3" AndAlso UcesDodOdArt = "D" Then
                            .Parameters.Add(New SqlClient.SqlParameter("@UcesDod", wStavki(i).UcesDod))
                            .Parameters.Add(New SqlClient.SqlParameter("@UcesOsn", wStavki(i).UcesOsn))
                            .Parameters.Add(New SqlClient.SqlParameter("@UcesKol", wStavki(i).UcesKol))
                        End If
                        .Parameters.Add(New SqlClient.SqlParameter("@Uces", wStavki(i).Uces))
                        .Parameters.Add(New SqlClient.SqlParameter("@DanDokCena", wStavki(i).DanDokCena))
                        If VratiDanMagCenaVoDok = "N" Then
                            .Parameters.Add(New SqlClient.SqlParameter("@DanMagCena", "N"))
                        Else
                            .Parameters.Add(New SqlClient.SqlParameter("@DanMagCena", "D"))
                        End If

                        .Parameters.Add(New SqlClient.SqlParameter("@CenaIznos", "N"))
                        .Parameters.Add(New SqlClient.SqlParameter("@Kod_Danok", "D"))
                        .Parameters.Add(New SqlClient.SqlParameter("@Datum_Dok", Konv.VoSqlDat(DatSoVreme)))
                        ' @Tros gets Paketi when ImaKomerc is 0 and "" otherwise;
                        ' NapraviStavkiZaStavr never sets Paketi, so it is 0 there.
                        If wStavki(i).ImaKomerc = 0 Then .Parameters.Add(New SqlClient.SqlParameter("@Tros", wStavki(i).Paketi)) Else .Parameters.Add(New SqlClient.SqlParameter("@Tros", ""))
                        .Parameters.Add(New SqlClient.SqlParameter("@KontrSer", DBNull.Value))
                        .Parameters.Add(New SqlClient.SqlParameter("@DaliCenaSoa", "D"))
                        .Parameters.Add(New SqlClient.SqlParameter("@ImeMat", ""))
                        .Parameters.Add(New SqlClient.SqlParameter("@EdMera", ""))
                        .Parameters.Add(New SqlClient.SqlParameter("@StaviNabcKata", "N"))
                        .Parameters.Add(New SqlClient.SqlParameter("@Dobav", DBNull.Value))
                        .Parameters.Add(New SqlClient.SqlParameter("@KaloProc", DBNull.Value))

                        .Parameters.Add(New SqlClient.SqlParameter("@dokrid", wDokrID))
                        ' @Alt_Kolic is sent only when Kgr_AltKolic is "D".
                        If Kgr_AltKolic = "D" Then .Parameters.Add(New SqlClient.SqlParameter("@Alt_Kolic", wStavki(i).AltKolic))
                .ExecuteNonQuery()

            End With
         Next

      Catch ex As SqlClient.SqlException
         wPorakaGreska = wPorakaGreska & "Greska -- Zacuvaj stavr " & ex.Message

         Return False
      End Try

      Return True

   End Function
        ''' <summary>
        ''' Builds the order-line list to update from the saved lines and passes it to
        ''' StaviRealStaNarac in the same transaction. Each order line takes the quantity of the
        ''' first saved line with the same trimmed Sifra_Art. For order lines A, B, C and saved
        ''' lines A 5 and C 2: with wNacinZatv "C" the list is A 5, B 0, C 2; with "D" it is A and
        ''' C, whose Kolic is also set to 5 and 2; with any other value it is A and C with Kolic
        ''' unchanged.
        ''' </summary>
        Private Shared Function NaracKontraStavPoDokr(ByVal StavkiDok() As ZaStavr, ByVal wNarac As BazaNaracki.NarackaPolinja, ByVal wStavNarac() As BazaNaracki.StavkiNar, ByVal VoSqlTrans As SqlClient.SqlTransaction, ByVal wNacinZatv As String, ByVal cnTemp As SqlClient.SqlConnection, ByRef wPorakaGreska As String) As Boolean

            Dim i, j As Integer, maxI, maxJ As Integer
            Dim Ti As Integer = -1 'Tekoven Indeks
            ' Ti starts at -1, so tmpSt starts as an empty array, not Nothing. With no matches the
            ' per-line loop is skipped and only SP_RealSoglStaNarac runs.
            Dim tmpSt(Ti) As BazaNaracki.StavkiNar
            Dim myTran As SqlClient.SqlTransaction

            maxI = UBound(wStavNarac)
            maxJ = UBound(StavkiDok)
            For i = 0 To maxI
                Dim StrKluc As String = wStavNarac(i).Sifra_Art.Trim
                Dim NajdenaVoDok As Boolean = False
                For j = 0 To maxJ
                    If StavkiDok(j).Sifra_Art.Trim = StrKluc Then
                        Ti += 1
                        ReDim Preserve tmpSt(Ti)
                        Dim TempKolic As Decimal = StavkiDok(j).Kolicina
                        tmpSt(Ti) = wStavNarac(i)
                        tmpSt(Ti).TempKolic = TempKolic
                        If wNacinZatv = "D" Then
                            tmpSt(Ti).Kolic = TempKolic
                        End If
                        NajdenaVoDok = True
                        Exit For
                    End If
                Next
                If Not NajdenaVoDok AndAlso wNacinZatv = "C" Then
                    Ti += 1
                    ReDim Preserve tmpSt(Ti)
                    tmpSt(Ti) = wStavNarac(i)
                    tmpSt(Ti).TempKolic = 0
                End If
            Next


            ' An exception in the update is caught and True is returned, so only a False result
            ' from StaviRealStaNarac fails the save.
            Try
                myTran = VoSqlTrans

                If Not StaviRealStaNarac(wNarac.Sifra_Oe.ToString, wNarac.Sifra_Nar.ToString, wNarac.Broj_Nar.ToString, "", tmpSt, myTran, cnTemp) Then
                    Return False
                End If
            Catch ex As Exception
            End Try
            Return True

        End Function
        ''' <summary>
        ''' Calls SP_RealStaNarac once per line in StaNar and stops at the first failure. When all
        ''' succeed, it finishes with SP_RealSoglStaNarac for the whole order. A Nothing array
        ''' returns False at once.
        ''' </summary>
        Private Shared Function StaviRealStaNarac(ByVal wOe As String, ByVal wSifNar As String, ByVal wBrojNar As String, ByVal wStaviReal As String, ByVal StaNar() As BazaNaracki.StavkiNar, ByVal VoSqlTrans As SqlClient.SqlTransaction, ByVal cnTemp As SqlClient.SqlConnection) As Boolean
            Dim i, maxS As Integer
            If StaNar Is Nothing Then Return False
            maxS = UBound(StaNar)
            For i = 0 To maxS
                If Not StaviReal_1_StaNarac(wOe, wSifNar, wBrojNar, wStaviReal, StaNar(i).Sifra_Art, StaNar(i).TempKolic, VoSqlTrans, cnTemp) Then
                    Return False
                End If
            Next

            Return StaviRealSoglasnoStaNarac(wOe, wSifNar, wBrojNar, VoSqlTrans, cnTemp)
        End Function

        Private Shared Function StaviReal_1_StaNarac(ByVal wOe As String, ByVal wSifNar As String, ByVal wBrojNar As String, ByVal wStaviReal As String, ByVal wSifArt As String, ByVal wKolic As Decimal, ByVal VoSqlTrans As SqlClient.SqlTransaction, ByVal cnTemp As SqlClient.SqlConnection) As Boolean
            Dim MojCmd As New SqlClient.SqlCommand
            Dim TMPBoolean As Boolean = False
            Dim SPime As String = "SP_RealStaNarac"
            Try
                With MojCmd
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = SPime
                    .Connection = cnTemp
                    .CommandTimeout = bTimeOut
                    ' The transaction is attached whenever one is given, because the command runs
                    ' on a connection that may hold an open transaction.
                    If Not VoSqlTrans Is Nothing Then
                        .Transaction = VoSqlTrans
                    End If
                    .Parameters.Clear()

                    .Parameters.Add(New SqlClient.SqlParameter("@sifra_oe", wOe))
                    .Parameters.Add(New SqlClient.SqlParameter("@sifra_nar", wSifNar))
                    .Parameters.Add(New SqlClient.SqlParameter("@broj_nar", wBrojNar))
                    .Parameters.Add(New SqlClient.SqlParameter("@sifra_art", wSifArt))
                    ' A blank wStaviReal is sent as DBNull; NaracKontraStavPoDokr always passes
                    ' "".
                    If wStaviReal.Trim = "" Then
                        .Parameters.Add(New SqlClient.SqlParameter("@realiziran", DBNull.Value))
                    Else
                        .Parameters.Add(New SqlClient.SqlParameter("@realiziran", wStaviReal))
                    End If
                    .Parameters.Add(New SqlClient.SqlParameter("@realiz_kolic", wKolic))
                    .Parameters.Add(New SqlClient.SqlParameter("@Greska", SqlDbType.Int)) : .Parameters("@Greska").Direction = ParameterDirection.ReturnValue
                    .ExecuteNonQuery()

                    If Convert.ToInt32(.Parameters("@Greska").Value) = 0 Then
                        TMPBoolean = True
                    Else
                        TMPBoolean = False
                    End If

                End With
            Catch ex As Exception
                TMPBoolean = False
            End Try
            Return TMPBoolean

        End Function
        ''' <summary>
        ''' Runs SP_RealSoglStaNarac for the whole order after the per-line calls. A return value of
        ''' 0 means success, and any exception gives False.
        ''' </summary>
        Private Shared Function StaviRealSoglasnoStaNarac(ByVal wOe As String, ByVal wSifNar As String, ByVal wBrojNar As String, ByVal VoSqlTrans As SqlClient.SqlTransaction, ByVal cnTemp As SqlClient.SqlConnection) As Boolean
            Dim MojCmd As New SqlClient.SqlCommand
            Dim TMPBoolean As Boolean = False
            Dim SPime As String = "SP_RealSoglStaNarac"
            Try
                With MojCmd
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = SPime
                    .Connection = cnTemp
                    .CommandTimeout = bTimeOut
                    If Not VoSqlTrans Is Nothing Then
                        .Transaction = VoSqlTrans
                    End If
                    .Parameters.Clear()
                    .Parameters.Add(New SqlClient.SqlParameter("@sifra_oe", wOe))
                    .Parameters.Add(New SqlClient.SqlParameter("@sifra_nar", wSifNar))
                    .Parameters.Add(New SqlClient.SqlParameter("@broj_nar", wBrojNar))
                    .Parameters.Add(New SqlClient.SqlParameter("@Greska", SqlDbType.Int)) : .Parameters("@Greska").Direction = ParameterDirection.ReturnValue
                    .ExecuteNonQuery()


                    If Convert.ToInt32(.Parameters("@Greska").Value) = 0 Then
                        TMPBoolean = True
                    Else
                        TMPBoolean = False
                    End If

                End With
            Catch ex As Exception
                TMPBoolean = False

            End Try
            Return TMPBoolean

        End Function


   ''' <summary>
   ''' Loads one record by its three-part key through SP_PodigniDokr, outside any transaction. A
   ''' missing row shows a message and returns False, and errors show the command text with the
   ''' exception message.
   ''' </summary>
   Private Shared Function PodigniDokr(ByVal cnTemp As SqlClient.SqlConnection, ByRef wKlucDokr As KlucDokr, ByRef wSitePolinjaDok As DokrPolinja) As Boolean

      Dim MojCmd As New SqlClient.SqlCommand
      Dim Mydatareader As SqlClient.SqlDataReader = Nothing
      Dim tmpOk As Boolean = False
      Dim wPakLista As BazaPakListaCE.PakListaPolinja = Nothing


      ' A zero key part is rejected before any command is built.
      If wKlucDokr.Sifra_Oe = 0 OrElse wKlucDokr.Sifra_Dok = 0 OrElse wKlucDokr.Broj_Dok = 0 Then
         Return False
      End If

      Try
         With MojCmd
            .CommandType = CommandType.StoredProcedure
            .CommandText = "SP_PodigniDokr"
            .Connection = cnTemp

            '@Sifra_Oe Integer, @Sifra_Dok Integer, @Broj_Dok Integer

            .Parameters.Clear()
            ' The empty Sifra_Prim and ImaDodatna become DBNull, so SP_PodigniDokr also receives
            ' @Sifra_Prim and @Imadodatna. Sifra_Oe goes through the Int16 conversion in
            ' ParamKluc.
            ParamKluc(Konv.ObjVoStr(wKlucDokr.Sifra_Oe), Konv.ObjVoStr(wKlucDokr.Broj_Dok), MojCmd, wPakLista, wKlucDokr.Sifra_Dok, "", "")

            Mydatareader = .ExecuteReader
            With Mydatareader
               If Mydatareader.Read Then

                  wSitePolinjaDok.DokrId = Konv.ObjVoInt(Mydatareader("dokrid"))
                  wSitePolinjaDok.Sifra_Oe = Konv.ObjVoInt(Mydatareader("Sifra_OE"))
                  wSitePolinjaDok.Sifra_Dok = Konv.ObjVoInt(Mydatareader("Sifra_Dok"))
                  wSitePolinjaDok.Broj_Dok = Konv.ObjVoInt(Mydatareader("Broj_Dok"))
                  wSitePolinjaDok.Identif_Br = Konv.ObjVoStr(Mydatareader("Identif_Br"))
                  wSitePolinjaDok.Sifra_Kup = Konv.ObjVoStr(Mydatareader("Sifra_Kup"))
                  wSitePolinjaDok.Sifra_Obj = Konv.ObjVoInt(Mydatareader("Sifra_Obj"))
                  wSitePolinjaDok.Datum_Dok = Konv.ObjVoDate(Mydatareader("Datum_Dok"))
                  wSitePolinjaDok.Uces = Konv.ObjVoDec(Mydatareader("Uces"))
                  wSitePolinjaDok.Kasa = Konv.ObjVoDec(Mydatareader("Kasa"))
                  wSitePolinjaDok.Rok = Konv.ObjVoInt(Mydatareader("Rok"))

                  wSitePolinjaDok.toc200 = Konv.ObjVoDec(Mydatareader("Toc200"))
                  wSitePolinjaDok.Sifra_pat = Konv.ObjVoStr(Mydatareader("Sifra_Pat"))
                  wSitePolinjaDok.DanDokCena = Konv.ObjVoStr(Mydatareader("DanDokCena"))
                  wSitePolinjaDok.danmagcena = Konv.ObjVoStr(Mydatareader("DanMagCena"))
                  wSitePolinjaDok.sifra_nivo = Konv.ObjVoStr(Mydatareader("Sifra_Nivo"))
                  wSitePolinjaDok.sifra_oper = Konv.ObjVoStr(Mydatareader("Sifra_Oper"))
                  wSitePolinjaDok.datum_vnes = Konv.ObjVoDate(Mydatareader("Datum_Vnes"))
                  wSitePolinjaDok.ImeKup = Konv.ObjVoStr(Mydatareader("ImeKup"))


                  tmpOk = True
               Else
                  MsgBox("Nema takov dokument")
               End If
               Mydatareader.Close()
            End With
         End With
      Catch ex As Exception

         MsgBox("Greska -- " & MojCmd.CommandText & ex.Message)
         Try
            If Not Mydatareader Is Nothing Then Mydatareader.Close()
         Catch
         End Try
      End Try

      Return tmpOk
   End Function

   ''' <summary>
   ''' Loads the lines of one DokrID into wStavkiDokr, sized exactly to the rows read. With no rows
   ''' the array is set to Nothing, a message is shown and False is returned.
   ''' </summary>
   Private Shared Function PodigniStaDokr(ByVal cnTemp As SqlClient.SqlConnection, ByVal DokrId As Integer, ByRef wStavkiDokr() As ZaStavr) As Boolean
      Dim MojCmd As New SqlClient.SqlCommand
      Dim Mydatareader As SqlClient.SqlDataReader = Nothing
      Dim BoolOK As Boolean = False
      Dim MaxBr As Integer = 100
      ' Starts with 101 slots (indices 0 to 100) and grows by 50 as needed.
      ReDim wStavkiDokr(MaxBr)
      Dim i As Integer = -1

      Try
         With MojCmd
            .CommandType = CommandType.StoredProcedure
            .CommandText = "sp_PodigniStavr_PoDokrID"
            .Connection = cnTemp

            .Parameters.Clear()

            .Parameters.Add(New SqlClient.SqlParameter("@DokrID", DokrId))

            Mydatareader = .ExecuteReader
            BoolOK = True
            While Mydatareader.Read
               i += 1
               ' Growth happens when the next index passes MaxBr. The 102nd row (i = 101) raises
               ' MaxBr to 150, and 130 rows end trimmed to indices 0 to 129.
               If i > MaxBr Then
                  MaxBr += 50
                  ReDim Preserve wStavkiDokr(MaxBr)
               End If

               wStavkiDokr(i).Sifra_Art = Konv.ObjVoStr(Mydatareader("Sifra_Art"))
               wStavkiDokr(i).ImeArt = Konv.ObjVoStr(Mydatareader("ImeArt"))
               wStavkiDokr(i).EdMera = Konv.ObjVoStr(Mydatareader("EdMera"))
               wStavkiDokr(i).Kolicina = Konv.ObjVoDec(Mydatareader("Kolic"))
               wStavkiDokr(i).Paketi = 0
               wStavkiDokr(i).ImaKomerc = Konv.ObjVoInt(Mydatareader("ImaKomerc"))
               wStavkiDokr(i).DokCena = Konv.ObjVoDec(Mydatareader("DokCena"))
               wStavkiDokr(i).Uces = Konv.ObjVoDec(Mydatareader("Uces"))
               wStavkiDokr(i).POsn = Konv.ObjVoDec(Mydatareader("POsn"))
               wStavkiDokr(i).PTar = Konv.ObjVoStr(Mydatareader("PTar"))

               ' The stored Cena column fills MagCena and DanCena fills DanMagCena. Paketi is
               ' forced to 0.
               wStavkiDokr(i).MagCena = Konv.ObjVoDec(Mydatareader("Cena"))
               wStavkiDokr(i).DanMagCena = Konv.ObjVoStr(Mydatareader("DanCena"))

            End While

            If i < 0 Then
               wStavkiDokr = Nothing
               MsgBox("Nema stavki")
               BoolOK = False
            Else
               ReDim Preserve wStavkiDokr(i)

            End If

            Mydatareader.Close()
         End With
      Catch ex As Exception

         MsgBox("Greska -- " & MojCmd.CommandText & ex.Message)
         BoolOK = False

         Try
            If Not Mydatareader Is Nothing Then Mydatareader.Close()
         Catch
         End Try
      End Try

      Return BoolOK
   End Function

   ''' <summary>
   ''' Opens a connection, loads the record with PodigniDokr and, only if that succeeded, its lines
   ''' through the returned DokrId. A failure at either step resets the connection.
   ''' </summary>
   Public Shared Function ProveriDokr(ByVal wKlucDokr As KlucDokr, ByRef wStavkiDokr() As ZaStavr, ByRef wSitePolinjaDok As DokrPolinja, ByVal OpcDrziKonekcija As Boolean) As Boolean

      Dim cnTemp As SqlClient.SqlConnection = Nothing


      Dim BoolOk As Boolean = False

      If Not UnvSQL.KonektirajSeServer(cnTemp, OpcDrziKonekcija) Then
         Return False
      End If

      Try

         BoolOk = PodigniDokr(cnTemp, wKlucDokr, wSitePolinjaDok)

         If BoolOk Then
            BoolOk = PodigniStaDokr(cnTemp, wSitePolinjaDok.DokrId, wStavkiDokr)
         End If


         If Not BoolOk Then
            UnvSQL.ResetKonekcijaSQL()
         End If
      Catch ex As Exception
         MsgBox(ex.Message & ex.GetType().ToString)
         UnvSQL.ResetKonekcijaSQL()
      End Try

      ' Reached after a successful connect whether loading succeeded or not; OpcDrziKonekcija
      ' decides whether the connection stays open.
      UnvSQL.ZatvoriServerSQL(False, OpcDrziKonekcija)

      Return BoolOk

   End Function

End Class
