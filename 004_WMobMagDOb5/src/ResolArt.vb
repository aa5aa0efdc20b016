''' <summary>
''' Turns the rows of a scan table into an array of StavkiNar items, where array slot N belongs to
''' row N. NajdiPodatociZaArtikli opens a connection through UnvSQL and handles each row in one of
''' three ways: it copies fields the row already holds, looks the article up through
''' NajdiPodatoci_Za_1_Artikl and writes the resolved code and barcode back into the row, or, once a
''' lookup has set the SQL-failure flag, skips the server. Rows left with an empty or DefArt code go
''' into a local DataSet, which is shown in frmNerascisteni after the connection closes.
''' StaviPrazniPodatociZaArtikli fills the same array from the rows without any lookup.
''' </summary>
Public Class ResolArt

    Public Shared Function NajdiPodatociZaArtikli(ByVal tblSken As DataTable, ByRef acStavkiRascisteni() As BazaNaracki.StavkiNar, _
                                                  ByVal OdBazataIminjata As Boolean, _
                                                  ByVal CtrlPrik As System.Windows.Forms.Control, _
                                                  ByVal OpcDrziKonekcija As Boolean, ByVal OpcOptimBaranjeArt As Boolean _
                                                  ) As Boolean
        ' A Nothing table gives an empty array (upper bound -1) and True, and the server is never
        ' contacted.
        If tblSken Is Nothing Then
            ReDim acStavkiRascisteni(-1)
            Return True
        End If
        Dim cnSpremna As SqlClient.SqlConnection
        ' If the connection cannot be made, the call returns False before the array is resized, so
        ' the caller's array keeps its old contents.
        If Not UnvSQL.KonektirajSeServer(cnSpremna, OpcDrziKonekcija) Then
            Return False
        End If

        Dim BrAll As Integer = tblSken.Rows.Count
        ' There is one slot per scanned row, so 5 rows give indices 0 to 4, and the loop fills
        ' slot iRow from row iRow.
        ReDim acStavkiRascisteni(BrAll - 1)
        Dim iRow, iImaNeras As Integer
        iImaNeras = 0
        ' With iImaNeras at 0 the bound is -1, so the array starts empty and only
        ' DodajNerascistenaStavka grows it.
        Dim acStavkiNerascisteni(iImaNeras - 1) As BazaPakListaStavCE.PakStavPolinja

        Dim dsStavkiNerascisteni As DataSet
        ' The single table in this DataSet collects unresolved rows, and the DataSet is passed
        ' whole to frmNerascisteni.
        InicNerascisteni(dsStavkiNerascisteni)
        Dim tblNerascisteni As DataTable = dsStavkiNerascisteni.Tables(0)
        Dim dblAltKolic, dKolic As Decimal
        Dim sSifArt, sBarKodPak, sBarKodPak2 As String

        JaviPor(CtrlPrik, "Conn...")
        Dim lOK As Boolean = True
        Dim sDozv As String
        Dim bPadnaSQL As Boolean = False
        Try
            For iRow = 0 To BrAll - 1
                With tblSken.Rows(iRow)
                    sSifArt = Konv.ObjVoStr(.Item("Sifra_Art")).Trim
                    ' OdBazataIminjata picks the source columns: BarKodPak and Kolicina when set,
                    ' Nom and Tezina otherwise.
                    If OdBazataIminjata Then
                        sBarKodPak = Konv.ObjVoStr(.Item("BarKodPak"))
                        dKolic = Konv.ObjVoDec(Konv.ObjVoStr(.Item("Kolicina")))
                    Else
                        sBarKodPak = Konv.ObjVoStr(.Item("Nom"))
                        dKolic = Konv.ObjVoDec(Konv.ObjVoStr(.Item("Tezina")))
                    End If
                    ' AltKolic is read only when Kgr_AltKolic is "D". Otherwise dblAltKolic keeps
                    ' the value from an earlier row, or 0 before any row has set it.
                    If modPrv.Kgr_AltKolic = "D" Then
                        dblAltKolic = Konv.ObjVoDec(Konv.ObjVoStr(.Item("AltKolic")))
                    End If
                    ' Progress shows a 1-based row count, so the first row displays "1".
                    JaviPor(CtrlPrik, (iRow + 1).ToString)
                    ' The shortcut needs the option on, OdBazataIminjata off and a real code (not
                    ' empty and not DefArt). The row's own columns are then copied without a
                    ' query, and the row is never counted as unresolved.
                    If OpcOptimBaranjeArt AndAlso Not OdBazataIminjata AndAlso _
                        sSifArt <> "" AndAlso sSifArt <> frmGlavna.DefArt Then
                        'Šifra za artikl postoi
                        DodajVekeRascistenaStavka(acStavkiRascisteni(iRow), tblSken.Rows(iRow))
                    Else
                        ' After one lookup has set bPadnaSQL, no further queries are made, and
                        ' every remaining row goes straight to the unresolved list with its
                        ' scanned code and barcode.
                        If bPadnaSQL Then
                            'vo kolekcija nerascisteni
                            DodajNerascistenaStavka(iImaNeras, acStavkiNerascisteni, iRow + 1, sSifArt, _
                                sBarKodPak, dKolic, tblNerascisteni, dblAltKolic)
                        Else
                            sDozv = ""
                            ' The result is combined with And rather than AndAlso, so the lookup
                            ' still runs for every row, and a single failed row makes the whole
                            ' call return False.
                            lOK = lOK And NajdiPodatoci_Za_1_Artikl(cnSpremna, sSifArt, sBarKodPak, dKolic, _
                                acStavkiRascisteni(iRow), bPadnaSQL, OpcDrziKonekcija, sDozv)
                            ' These values are read back from the filled item. On failure
                            ' Sifra_Art is DefArt and BarKod may be PrefixSifra followed by the
                            ' code, and both are written back into the scan row.
                            sSifArt = acStavkiRascisteni(iRow).Sifra_Art
                            sBarKodPak2 = acStavkiRascisteni(iRow).BarKod
                            'Go vrakjame na stranata nazad, vo tblSken
                            tblSken.Rows(iRow).Item("Sifra_Art") = sSifArt
                            If OdBazataIminjata Then
                                tblSken.Rows(iRow).Item("BarKodPak") = sBarKodPak2
                            Else
                                tblSken.Rows(iRow).Item("Nom") = sBarKodPak2
                            End If
                            ' The test uses the resolved code, so a failed lookup, which sets
                            ' Sifra_Art to DefArt, lists the row with the rewritten barcode.
                            If sSifArt.Trim = "" OrElse sSifArt.Trim = frmGlavna.DefArt Then
                                'ne e pronajden opciot artikl
                                DodajNerascistenaStavka(iImaNeras, acStavkiNerascisteni, iRow + 1, sSifArt, _
                                    sBarKodPak2, dKolic, tblNerascisteni, dblAltKolic)
                            End If
                        End If
                    End If
                End With
            Next
            JaviPor(CtrlPrik, "")
        Catch ex As Exception
            ' An exception ends the loop, shows the message, makes the result False and resets the
            ' connection. Rows after the failing one keep default array slots.
            MsgBox(ex.Message)
            lOK = False
            UnvSQL.ResetKonekcijaSQL()
        End Try
        If bPadnaSQL Then
            lOK = False
            UnvSQL.ResetKonekcijaSQL()
        End If

        ' Every path that reaches this line closes the connection, passing OpcDrziKonekcija
        ' through.
        UnvSQL.ZatvoriServerSQL(False, OpcDrziKonekcija)

        ' The modal dialog appears only when at least one row stayed unresolved, and only after
        ' the connection is closed.
        If iImaNeras > 0 Then
            Dim FormaNeras As New frmNerascisteni("k-nerascisteni-stavki", dsStavkiNerascisteni)
            FormaNeras.ShowDialog()
            FormaNeras.Dispose()
        End If

        Return lOK
    End Function

    ''' <summary>
    ''' Appends one row to both the array and the table. The ByRef counter is raised first, so a
    ''' count of 2 becomes 3 and the item is written at index 2. The table always stores the barcode
    ''' in Nom and the quantity in Tezina, whatever columns the source used.
    ''' </summary>
    Public Shared Sub DodajNerascistenaStavka(ByRef wKolkuNerascisteni As Integer, ByRef acStavkiNerascisteni() As BazaPakListaStavCE.PakStavPolinja, _
         ByVal wRbr As Integer, ByVal wSifArt As String, ByVal wBarKodPak As String, ByVal wKolic As Decimal, _
         ByVal tblNerascisteni As DataTable, ByVal wAltKolic As Decimal _
         )
        '1. Zgolemi ja slednata radna stavka (red) vo acStavkiNerascisteni
        wKolkuNerascisteni = wKolkuNerascisteni + 1

        ReDim Preserve acStavkiNerascisteni(wKolkuNerascisteni - 1)
        With acStavkiNerascisteni(wKolkuNerascisteni - 1)
            .Br = 1
            .Rbr = wRbr
            .Sifra_Art = wSifArt
            .BarKodPak = wBarKodPak
            .Kolic = wKolic
            .AltKolic = wAltKolic
        End With


        '2. Zgolemi ja slednata redica vo tblNerascisteni
        Dim tblRowInfo As DataRow
        tblRowInfo = tblNerascisteni.NewRow
        tblRowInfo.Item("Rbr") = wRbr
        tblRowInfo.Item("Sifra_Art") = wSifArt
        tblRowInfo.Item("Nom") = wBarKodPak
        tblRowInfo.Item("Tezina") = wKolic
        tblRowInfo.Item("AltKolic") = wAltKolic
        tblNerascisteni.Rows.Add(tblRowInfo)
    End Sub

    ''' <summary>
    ''' Uses the same row-to-slot mapping with no connection and no lookup. The helper always
    ''' returns True, so this returns True for any table.
    ''' </summary>
    Public Shared Function StaviPrazniPodatociZaArtikli(ByVal tblSken As DataTable, ByRef acStavkiRascisteni() As BazaNaracki.StavkiNar, _
                                                  ByVal OdBazataIminjata As Boolean _
                                                  ) As Boolean
        If tblSken Is Nothing Then
            ReDim acStavkiRascisteni(-1)
            Return True
        End If
        Dim BrAll As Integer = tblSken.Rows.Count
        ReDim acStavkiRascisteni(BrAll - 1)
        Dim iRow As Integer
        Dim sSifArt, sBarKodPak As String
        Dim dKolic As Decimal
        Dim lOK As Boolean = True

        For iRow = 0 To BrAll - 1
            With tblSken.Rows(iRow)
                sSifArt = Konv.ObjVoStr(.Item("Sifra_Art"))
                If OdBazataIminjata Then
                    sBarKodPak = Konv.ObjVoStr(.Item("BarKodPak"))
                    dKolic = Konv.ObjVoDec(Konv.ObjVoStr(.Item("Kolicina")))
                Else
                    sBarKodPak = Konv.ObjVoStr(.Item("Nom"))
                    dKolic = Konv.ObjVoDec(Konv.ObjVoStr(.Item("Tezina")))
                End If
                lOK = lOK And Stavi_Prazni_Podatoci_Za_1_Artikl( _
                    sSifArt, sBarKodPak, dKolic, acStavkiRascisteni(iRow))
            End With
        Next
        Return lOK
    End Function

    ''' <summary>
    ''' Picks the lookup key in this order: a real code, then a barcode that starts with
    ''' PrefixSifra, then any non-empty barcode. With neither a code nor a barcode, the lookup fails
    ''' without a query.
    ''' </summary>
    Private Shared Function NajdiPodatoci_Za_1_Artikl(ByVal cnSpremna As SqlClient.SqlConnection, _
                ByVal wSifArt As String, ByVal wBarKod As String, ByVal wKolic As Decimal, _
                ByRef wRascistenaStavka As BazaNaracki.StavkiNar, ByRef wPadnaSQL As Boolean, ByVal OpcDrziKonekcija As Boolean, _
                ByRef Dozvolen As String) As Boolean
        Dim lOK As Boolean = True

        Dim dblDokCena, dblMagCena As Decimal, sDDV As String, sEdMera As String, _
           sImeArt As String, sDopIme As String, bImaKomerc, dblUces, dblPOsn As Decimal, sBarKodOdBaza As String = ""
        Dim sPTar As String

        'provera 30.08.3009
        wSifArt = wSifArt.Trim
        wBarKod = wBarKod.Trim

        ' The flag is cleared here so the caller sees only this lookup's SQL failure.
        wPadnaSQL = False

        Dim sSpecReg As String
        If wSifArt <> "" AndAlso wSifArt <> frmGlavna.DefArt Then
            lOK = BazaKatArt.NajdiArtiklUnv(cnSpremna, BazaKonfigCE.TekOpcii.Sifra_OE_Pak, "", _
                wSifArt, sBarKodOdBaza, sImeArt, sDopIme, dblUces, _
                dblDokCena, dblMagCena, bImaKomerc, _
                dblPOsn, sPTar, sEdMera, wPadnaSQL, OpcDrziKonekcija, sDDV, sSpecReg, "", _
                0.0, 1.0, False, "")
            '(NajdiBarKodOdBazaPrioritet = False==>Prva e siflocirana)
        ElseIf wBarKod.StartsWith(pnlArtStav.PrefixSifra) AndAlso wBarKod.Length > 1 Then
            ' Substring(1) drops exactly one leading character. With a one-character prefix, that
            ' prefix followed by 123 becomes code 123.
            wSifArt = wBarKod.Substring(1)
            lOK = BazaKatArt.NajdiArtiklUnv(cnSpremna, BazaKonfigCE.TekOpcii.Sifra_OE_Pak, "", _
                wSifArt, sBarKodOdBaza, sImeArt, sDopIme, dblUces, _
                dblDokCena, dblMagCena, bImaKomerc, _
                dblPOsn, sPTar, sEdMera, wPadnaSQL, OpcDrziKonekcija, sDDV, sSpecReg, "", _
                0.0, 1.0, False, "")
        ElseIf wBarKod <> "" Then
            ' The code is cleared so the barcode alone drives this lookup.
            wSifArt = ""
            lOK = BazaKatArt.NajdiArtiklUnv(cnSpremna, BazaKonfigCE.TekOpcii.Sifra_OE_Pak, wBarKod, _
                wSifArt, sBarKodOdBaza, sImeArt, sDopIme, dblUces, _
                dblDokCena, dblMagCena, bImaKomerc, _
                dblPOsn, sPTar, sEdMera, wPadnaSQL, OpcDrziKonekcija, sDDV, sSpecReg, "", _
                0.0, 1.0, False, "")
        Else
            '=> stava vo nekotrolisani a go zema kako bar kod od vhod a sifra_art go fakja prazno
            lOK = False
        End If
        ' When ProvDozvArt is "D", a found article whose sDDV is "N" plays the failure sound,
        ' shows a warning and is treated as not found. Dozvolen is set only in this case.
        If lOK AndAlso sDDV = "N" AndAlso modPrv.ProvDozvArt = "D" Then
            Zvuk_Neuspeh()
            Dim sInfoNeDozvolen As String = vbCrLf & "---------------------------" & vbCrLf & wSifArt + " " + sImeArt
            MsgBox(ResNasi.Daj("nedozv-art") & sInfoNeDozvolen, MsgBoxStyle.Exclamation, ResNasi.Daj("zabrana"))
            lOK = False
            Dozvolen = sDDV
        End If

        ' On success BarKod keeps the trimmed input barcode, not sBarKodOdBaza.
        If lOK Then
            With wRascistenaStavka
                .Br = 1
                .BarKod = wBarKod
                .Sifra_Art = wSifArt
                .ImeArt = sImeArt
                .EdMera = sEdMera
                .Kolic = wKolic
                .ImaKomerc = bImaKomerc
                .Uces = dblUces
                .DokCena = dblDokCena
                .MagCena = dblMagCena
                .PTar = sPTar
                .POsn = dblPOsn
            End With
        Else
            ' On failure only Br, BarKod, Sifra_Art and Kolic are set. A known code is kept as
            ' PrefixSifra plus the code, which is the form the prefix branch reads back.
            wRascistenaStavka.Br = 1
            If wSifArt <> "" AndAlso wSifArt <> frmGlavna.DefArt Then
                wRascistenaStavka.BarKod = pnlArtStav.PrefixSifra & wSifArt 'vo barkod stavi cuc + siframal
            Else
                wRascistenaStavka.BarKod = wBarKod
            End If
            wRascistenaStavka.Sifra_Art = frmGlavna.DefArt
            wRascistenaStavka.Kolic = wKolic
        End If
        Return lOK
    End Function

    ''' <summary>
    ''' Any exception, such as a missing wave file, is swallowed so that a sound problem never stops
    ''' the permission check.
    ''' </summary>
    Private Shared Sub Zvuk_Neuspeh()
        Try
            Dim zv As New Zvuci("\wMob\SOUND53.WAV")
            zv.Play()
        Catch ex As System.Exception
        End Try
    End Sub

    Private Shared Function Stavi_Prazni_Podatoci_Za_1_Artikl( _
                ByVal wSifArt As String, ByVal wBarKod As String, ByVal wKolic As Decimal, _
                ByRef wRascistenaStavka As BazaNaracki.StavkiNar) As Boolean

        With wRascistenaStavka
            .Br = 1
            .BarKod = wBarKod
            .Sifra_Art = wSifArt
            .Kolic = wKolic
            ' ImeArt set to "?" marks items filled without a lookup, and fields not set here keep
            ' their defaults.
            .ImeArt = "?"
        End With
        Return True
    End Function

    ''' <summary>
    ''' The column names and types must match the ones DodajNerascistenaStavka writes, or adding a
    ''' row fails.
    ''' </summary>
    Private Shared Sub InicNerascisteni( _
    ByRef dsNerascisteni As DataSet)
        '--- dsNerascisteni
        dsNerascisteni = New DataSet()
        Dim tNerascisten As DataTable
        '1. TABELA Nerascisteni 
        tNerascisten = dsNerascisteni.Tables.Add("Nerascisteni")
        With tNerascisten
            .Columns.Add(New DataColumn("Rbr", System.Type.GetType("System.Int32")))
            .Columns.Add(New DataColumn("Nom", System.Type.GetType("System.String")))
            .Columns.Add(New DataColumn("Sifra_Art", System.Type.GetType("System.String")))
            .Columns.Add(New DataColumn("Tezina", System.Type.GetType("System.Decimal")))
            .Columns.Add(New DataColumn("AltKolic", System.Type.GetType("System.Decimal")))
        End With
    End Sub
    ''' <summary>
    ''' A Nothing control is allowed and skips the update. DoEvents lets the new text repaint while
    ''' the long loop runs.
    ''' </summary>
    Private Shared Sub JaviPor(ByVal CtrlPrik As System.Windows.Forms.Control, ByVal wPor As String)
        If CtrlPrik Is Nothing Then
            Exit Sub
        End If
        CtrlPrik.Text = wPor
        System.Windows.Forms.Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Reads the Nom, Tezina and KratkaImeArt style columns, which the caller's shortcut reaches
    ''' only when OdBazataIminjata is off.
    ''' </summary>
    Private Shared Sub DodajVekeRascistenaStavka(ByRef StavkaRascistena As BazaNaracki.StavkiNar, ByVal wRowSken As DataRow)
        With wRowSken
            StavkaRascistena.Br = 1
            StavkaRascistena.Sifra_Art = Konv.ObjVoStr(.Item("Sifra_Art")).Trim
            StavkaRascistena.BarKod = Konv.ObjVoStr(.Item("Nom"))
            StavkaRascistena.Kolic = Konv.ObjVoDec(Konv.ObjVoStr(.Item("Tezina")))
            StavkaRascistena.ImeArt = Konv.ObjVoStr(.Item("KratkaImeArt"))
            StavkaRascistena.ImaKomerc = Konv.ObjVoDec(Konv.ObjVoStr(.Item("ImaKomerc")))
            StavkaRascistena.Uces = Konv.ObjVoDec(Konv.ObjVoStr(.Item("Uces")))
            StavkaRascistena.POsn = Konv.ObjVoDec(Konv.ObjVoStr(.Item("ProcOsn")))
            StavkaRascistena.DokCena = Konv.ObjVoDec(Konv.ObjVoStr(.Item("DokCena")))
            StavkaRascistena.MagCena = Konv.ObjVoDec(Konv.ObjVoStr(.Item("MagCena")))
            StavkaRascistena.PTar = Konv.ObjVoStr(.Item("Sifra_Tar"))
            StavkaRascistena.EdMera = Konv.ObjVoStr(.Item("EdMera"))
            ' AltKolic is converted straight from the object, without the ObjVoStr step the other
            ' decimals go through.
            StavkaRascistena.AltKolic = Konv.ObjVoDec(.Item("AltKolic"))
        End With
    End Sub

End Class
