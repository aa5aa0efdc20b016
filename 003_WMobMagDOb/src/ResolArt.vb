' Resolves scanned lines (article code, bar code, quantity) against the article catalogue and
' fills an array of order items with one entry per row of the scanned table, at the same index.
' NajdiPodatociZaArtikli drives the loop. For each row it copies data already on the row, looks
' the article up over a SQL connection through NajdiPodatoci_Za_1_Artikl, or, once a SQL failure
' has been flagged, records the line as unresolved without querying. Resolved codes and bar codes
' are written back into the scanned table. Unresolved lines are gathered by
' DodajNerascistenaStavka into the table built by InicNerascisteni and are shown in a dialog after
' the connection is closed. StaviPrazniPodatociZaArtikli fills the same kind of array with no
' database access.
Imports System.Data.SqlClient

Public Class ResolArt

    ''' <summary>
    ''' Returns False when the connection cannot be opened, when any lookup returns False, when an
    ''' exception is caught, or when a SQL failure was flagged. OdBazataIminjata switches the
    ''' scanned columns from Nom/Tezina to BarKodPak/Kolicina, both for reading and for writing
    ''' back.
    ''' </summary>
    Public Shared Function NajdiPodatociZaArtikli(ByVal tblSken As DataTable, _
                                                ByRef acStavkiRascisteni() As BazaNaracki.StavkiNar, _
                                                ByVal OdBazataIminjata As Boolean, _
                                                ByVal CtrlPrik As Control, _
                                                ByVal OpcDrziKonekcija As Boolean, _
                                                ByVal OpcOptimBaranjeArt As Boolean) As Boolean

        Dim cnTemp As SqlConnection
        Dim dsTemp As DataSet
        ' A missing table is not an error: the caller gets an empty array and True, and no
        ' connection is opened.
        If tblSken Is Nothing Then
            acStavkiRascisteni = New BazaNaracki.StavkiNar() {}
            Return True
        End If

        Dim wKolku As Integer = tblSken.Rows.Count
        ReDim acStavkiRascisteni(wKolku - 1)
        Dim wKolkuNerascisteni As Integer = 0

        Dim acStavkiNerascisteni() As BazaPakListaStavCE.PakStavPolinja
        ' Starts empty; DodajNerascistenaStavka grows it by one entry per unresolved line.
        ReDim acStavkiNerascisteni(wKolkuNerascisteni - 1)  'neka bide 0-based

        ' Creates dsTemp with a single table, which the next line takes as Tables(0).
        InicNerascisteni(dsTemp)
        Dim tNerascisteni As DataTable = dsTemp.Tables(0)

        JaviPor(CtrlPrik, "Conn...")
        ' If the connection fails, the function returns at once, before any row is touched and
        ' without showing the unresolved dialog.
        If Not UnvSQL.KonektirajSeServer(cnTemp, OpcDrziKonekcija) Then
            Return False
        End If

        Dim wUspeh As Boolean = True
        ' A lookup sets this when SQL fails. After that, every later row skips the database and
        ' goes straight to the unresolved list.
        Dim wPadnalSQL As Boolean = False
        Dim wSifraArt As String
        Dim wNom As String
        Dim wTezina As Decimal
        Dim I As Integer
        Try
            With tblSken
                For I = 0 To wKolku - 1
                    With .Rows(I)
                        wSifraArt = Konv.ObjVoStr(.Item("Sifra_Art")).Trim
                        If OdBazataIminjata Then
                            wNom = Konv.ObjVoStr(.Item("BarKodPak"))
                            wTezina = Konv.ObjVoDec(Konv.ObjVoStr(.Item("Kolicina")))
                        Else
                            wNom = Konv.ObjVoStr(.Item("Nom"))
                            wTezina = Konv.ObjVoDec(Konv.ObjVoStr(.Item("Tezina")))
                        End If
                        ' Shows the 1-based number of the row being processed, so the user sees
                        ' progress through the loop.
                        JaviPor(CtrlPrik, (I + 1).ToString) 'promeni go prikazot vo UI
                        ' The optimised path applies only to the Nom/Tezina layout. A row that
                        ' already carries a real article code (not empty, not DefArt) is copied
                        ' with no query, even after a SQL failure, and is never listed as
                        ' unresolved.
                        If OpcOptimBaranjeArt AndAlso Not OdBazataIminjata AndAlso
                                wSifraArt <> "" AndAlso wSifraArt <> frmGlavna.DefArt Then
                            DodajVekeRascistenaStavka(acStavkiRascisteni(I), tblSken.Rows(I))
                        ElseIf wPadnalSQL Then
                            DodajNerascistenaStavka(wKolkuNerascisteni, acStavkiNerascisteni, _
                             I + 1, wSifraArt, wNom, wTezina, tNerascisteni)
                        Else
                            Dim Dozvolen As String = ""
                            ' Uses And rather than AndAlso, so every later row is still looked up
                            ' after one lookup returns False.
                            wUspeh = wUspeh And _
                             NajdiPodatoci_Za_1_Artikl(cnTemp, wSifraArt, wNom, wTezina, _
                             acStavkiRascisteni(I), wPadnalSQL, OpcDrziKonekcija, Dozvolen)

                            Dim Sifra_Art, BarKod As String
                            Sifra_Art = acStavkiRascisteni(I).Sifra_Art
                            BarKod = acStavkiRascisteni(I).BarKod
                            ' The lookup may have replaced the code and bar code, for example
                            ' DefArt with PrefixSifra plus the code for a failed lookup. The
                            ' scanned row is therefore overwritten with the returned values, in
                            ' whichever bar code column the layout uses.
                            tblSken.Rows(I)("Sifra_Art") = Sifra_Art
                            If OdBazataIminjata Then
                                tblSken.Rows(I)("BarKodPak") = BarKod
                            Else
                                tblSken.Rows(I)("Nom") = BarKod
                            End If
                            ' Failed or refused lookups set Sifra_Art to DefArt, and this check is
                            ' how they reach the unresolved list. The recorded quantity is the
                            ' row's original one.
                            If Sifra_Art.Trim = "" OrElse Sifra_Art.Trim = frmGlavna.DefArt Then
                                DodajNerascistenaStavka(wKolkuNerascisteni, acStavkiNerascisteni, _
                                 I + 1, Sifra_Art, BarKod, wTezina, tNerascisteni)
                            End If

                        End If
                    End With
                Next I
            End With
            JaviPor(CtrlPrik, "")
        Catch ex As Exception
            ' Shows the error, fails the whole run and resets the shared SQL connection. Rows
            ' after the failing one keep default array entries.
            MsgBox(ex.Message)
            wUspeh = False
            UnvSQL.ResetKonekcijaSQL()
        End Try
        If wPadnalSQL Then
            wUspeh = False
            UnvSQL.ResetKonekcijaSQL()
        End If
        ' Runs on every path that got past the connect step. The keep-connection option is passed
        ' through.
        UnvSQL.ZatvoriServerSQL(False, OpcDrziKonekcija)

        ' The dialog appears only if at least one line was unresolved. It receives the whole
        ' DataSet and is disposed by Using.
        If wKolkuNerascisteni > 0 Then
            Using fNerascisteni As New frmNerascisteni("k-nerascisteni-stavki", dsTemp)
                fNerascisteni.ShowDialog()
            End Using
        End If

        Return wUspeh
    End Function 'NajdiPodatociZaArtikli

    ''' <summary>
    ''' Records one unresolved line in two places: the array, grown by one with ReDim Preserve, and
    ''' a new row of the table. For example, a count of 2 becomes 3 and index 2 is filled. wRbr is
    ''' the 1-based position of the scanned row, and the bar code is stored in the table column Nom.
    ''' </summary>
    Public Shared Sub DodajNerascistenaStavka(ByRef wKolkuNerascisteni As Integer, _
        ByRef acStavkiNerascisteni() As BazaPakListaStavCE.PakStavPolinja, _
        ByVal wRbr As Integer, _
        ByVal wSifArt As String, ByVal wBarKodPak As String, ByVal wKolic As Decimal, _
        ByVal tblNerascisteni As DataTable)

        wKolkuNerascisteni += 1
        ReDim Preserve acStavkiNerascisteni(wKolkuNerascisteni - 1)
        With acStavkiNerascisteni(wKolkuNerascisteni - 1)
            .Br = 1
            .Rbr = wRbr
            .Sifra_Art = wSifArt
            .BarKodPak = wBarKodPak
            .Kolic = wKolic
        End With
        'sve se smestuva vo eden DataSet
        Dim wRowNerascisteni As DataRow = tblNerascisteni.NewRow()
        wRowNerascisteni.Item("Rbr") = wRbr
        wRowNerascisteni.Item("Sifra_Art") = wSifArt
        wRowNerascisteni.Item("Nom") = wBarKodPak
        wRowNerascisteni.Item("Tezina") = wKolic
        tblNerascisteni.Rows.Add(wRowNerascisteni)

    End Sub 'DodajNerascistenaStavka

    ''' <summary>
    ''' Database-free counterpart of NajdiPodatociZaArtikli. Each row's code, bar code and quantity
    ''' are copied into the matching entry with the name "?". It returns True in every case because
    ''' its per-row helper always does. Unlike the lookup path, the code is not trimmed.
    ''' </summary>
    Public Shared Function StaviPrazniPodatociZaArtikli(
                                    ByVal tblSken As DataTable, ByRef acStavkiRascisteni() As BazaNaracki.StavkiNar, _
                                    ByVal OdBazataIminjata As Boolean) As Boolean
        Dim wBarKod As String
        Dim wTezina As Decimal = 0
        Dim wSifArt As String = ""
        Dim wRowSken As DataRow

        If tblSken Is Nothing Then
            acStavkiRascisteni = New BazaNaracki.StavkiNar() {}
            Return True
        End If

        Dim wKolku As Integer = tblSken.Rows.Count
        ReDim acStavkiRascisteni(wKolku - 1)
        Dim I As Integer
        Dim wUspeh As Boolean = True
        With tblSken
            For I = 0 To wKolku - 1
                wRowSken = .Rows(I)
                wSifArt = Konv.ObjVoStr(wRowSken.Item("Sifra_Art"))
                If OdBazataIminjata Then
                    wBarKod = Konv.ObjVoStr(wRowSken.Item("BarKodPak"))
                    wTezina = Konv.ObjVoDec(Konv.ObjVoStr(wRowSken.Item("Kolicina")))
                Else
                    wBarKod = Konv.ObjVoStr(wRowSken.Item("Nom"))
                    wTezina = Konv.ObjVoDec(Konv.ObjVoStr(wRowSken.Item("Tezina")))
                End If
                wUspeh = wUspeh And _
                  Stavi_Prazni_Podatoci_Za_1_Artikl(wSifArt, wBarKod, _
                  wTezina, acStavkiRascisteni(I))
            Next I
        End With
        StaviPrazniPodatociZaArtikli = wUspeh
    End Function

    ''' <summary>
    ''' Fills wRascistenaStavka with catalogue data or with a placeholder. The lookup key is chosen
    ''' in this order: a real article code; otherwise a bar code that starts with PrefixSifra and is
    ''' longer than one character, whose first character is dropped and the rest used as the code;
    ''' otherwise a non-empty bar code searched as such. If all are empty there is no query and the
    ''' result is False.
    ''' </summary>
    Private Shared Function NajdiPodatoci_Za_1_Artikl(ByVal cnSpremna As SqlConnection, _
                                                ByVal wSifArt As String, _
                                                ByVal wBarKod As String, _
                                                ByVal wKolic As Decimal, _
                                                ByRef wRascistenaStavka As BazaNaracki.StavkiNar, _
                                                ByRef wPadnaSQL As Boolean, _
                                                ByVal OpcDrziKonekcija As Boolean, _
                                                ByRef Dozvolen As String) As Boolean
        Dim result As Boolean = True

        wSifArt = wSifArt.Trim
        wBarKod = wBarKod.Trim
        Dim wImeArt, wEdMera As String
        Dim wCena, wCenaMag, wPOsn, wImaKomerc As Decimal
        Dim wCmimAzur As String
        Dim wCmimaprim, wPTar, wSogasno As String
        Dim wUcesAzur As Decimal
        Dim wPogresnaSifArt As String = ""

        wPadnaSQL = False
        If wSifArt <> "" AndAlso wSifArt <> frmGlavna.DefArt Then
            result = BazaKatArt.NajdiArtiklUnv(cnSpremna, BazaKonfigCE.TekOpcii.Sifra_OE_Pak, "", wSifArt, wPogresnaSifArt, _
            wImeArt, wSogasno, wUcesAzur, wCena, wCenaMag, wImaKomerc, _
            wPOsn, wPTar, wEdMera, wPadnaSQL, OpcDrziKonekcija, _
            wCmimaprim, wCmimAzur)

        ElseIf wBarKod.StartsWith(pnlArtStav.PrefixSifra) AndAlso wBarKod.Length > 1 Then
            ' Drops exactly one character, so a five-character bar code gives a four-character
            ' article code.
            wSifArt = wBarKod.Substring(1)
            result = BazaKatArt.NajdiArtiklUnv(cnSpremna, BazaKonfigCE.TekOpcii.Sifra_OE_Pak, "", wSifArt, wPogresnaSifArt, _
            wImeArt, wSogasno, wUcesAzur, wCena, wCenaMag, wImaKomerc, _
            wPOsn, wPTar, wEdMera, wPadnaSQL, OpcDrziKonekcija, _
            wCmimaprim, wCmimAzur)
        ElseIf wBarKod <> "" Then
            ' Clears the code so the search runs on the bar code alone.
            wSifArt = ""
            result = BazaKatArt.NajdiArtiklUnv(cnSpremna, BazaKonfigCE.TekOpcii.Sifra_OE_Pak, wBarKod, wSifArt, wPogresnaSifArt, _
            wImeArt, wSogasno, wUcesAzur, wCena, wCenaMag, wImaKomerc, _
            wPOsn, wPTar, wEdMera, wPadnaSQL, OpcDrziKonekcija, _
            wCmimaprim, wCmimAzur)
        Else
            result = False
        End If
        ' An article found with wCmimaprim "N" is refused while ProvDozvArt is "D". The user hears
        ' the failure sound and sees a warning with the code and name, the result becomes False,
        ' and Dozvolen receives "N". The line then falls into the placeholder branch below.
        If result AndAlso wCmimaprim = "N" AndAlso ProvDozvArt = "D" Then
            Zvuk_Neuspeh()
            Dim NedozvArtPor As String = vbCrLf & "---------------------------" & vbCrLf & wSifArt & " " & wImeArt
            MsgBox(ResNasi.Daj("nedozv-art") & NedozvArtPor, MsgBoxStyle.Exclamation, ResNasi.Daj("zabrana"))
            result = False
            Dozvolen = wCmimaprim
        End If
        If result Then
            wRascistenaStavka.Br = 1
            wRascistenaStavka.BarKod = wBarKod
            wRascistenaStavka.Sifra_Art = wSifArt
            wRascistenaStavka.ImeArt = wImeArt
            wRascistenaStavka.EdMera = wEdMera
            wRascistenaStavka.Kolic = wKolic
            wRascistenaStavka.ImaKomerc = wImaKomerc
            wRascistenaStavka.Uces = wUcesAzur
            wRascistenaStavka.DokCena = wCena
            wRascistenaStavka.MagCena = wCenaMag
            wRascistenaStavka.PTar = wPTar
            wRascistenaStavka.POsn = wPOsn
        Else
            'nema podatoci, ostava prazno kako [Nepoznat artikl], vrakja samo Sifrata i Kolicina
            wRascistenaStavka.Br = 1
            ' When a code is known, the placeholder keeps it inside the bar code as PrefixSifra
            ' plus the code, while Sifra_Art becomes DefArt. Only Br, BarKod, Sifra_Art and Kolic
            ' are set, so all other fields keep their previous values.
            If wSifArt <> "" AndAlso wSifArt <> frmGlavna.DefArt Then
                wRascistenaStavka.BarKod = pnlArtStav.PrefixSifra & wSifArt
            Else
                wRascistenaStavka.BarKod = wBarKod
            End If
            wRascistenaStavka.Sifra_Art = frmGlavna.DefArt
            wRascistenaStavka.Kolic = wKolic
        End If
        NajdiPodatoci_Za_1_Artikl = result
    End Function 'NajdiPodatoci_Za_1_Artikl

    ''' <summary>
    ''' Any error while loading or playing the sound is swallowed, so the warning message that
    ''' follows still appears.
    ''' </summary>
    Private Shared Sub Zvuk_Neuspeh()
        Try
            Dim x As New Zvuci("\wMob\SOUND53.WAV")
            x.Play()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets only Br, BarKod, Sifra_Art, Kolic and ImeArt, and always returns True.
    ''' </summary>
    Private Shared Function Stavi_Prazni_Podatoci_Za_1_Artikl(ByVal wSifArt As String, _
                    ByVal wBarKod As String, _
                    ByVal wKolic As Decimal, _
                    ByRef wRascistenaStavka As BazaNaracki.StavkiNar) As Boolean
        'nema podatoci, ostava prazno kako [Nepoznat artikl], vrakja samo Sifrata i Kolicina
        wRascistenaStavka.Br = 1
        wRascistenaStavka.BarKod = wBarKod
        wRascistenaStavka.Sifra_Art = wSifArt
        wRascistenaStavka.Kolic = wKolic
        wRascistenaStavka.ImeArt = "?"
        Return True
    End Function 'Stavi_Prazni_Podatoci_Za_1_Artikl

    ''' <summary>
    ''' The column names and types match what DodajNerascistenaStavka writes: Rbr as integer, Nom
    ''' and Sifra_Art as strings, Tezina as decimal.
    ''' </summary>
    Private Shared Sub InicNerascisteni(ByRef dsNerascisteni As DataSet)
        dsNerascisteni = New DataSet
        With dsNerascisteni
            Dim tblNerascisteni As DataTable = .Tables.Add("Nerascisteni")
            tblNerascisteni.Columns.Add(New DataColumn("Rbr", Type.GetType("System.Int32")))
            tblNerascisteni.Columns.Add(New DataColumn("Nom", Type.GetType("System.String")))
            tblNerascisteni.Columns.Add(New DataColumn("Sifra_Art", Type.GetType("System.String")))
            tblNerascisteni.Columns.Add(New DataColumn("Tezina", Type.GetType("System.Decimal")))
        End With
    End Sub 'InicNerascisteni

    ''' <summary>
    ''' A Nothing control means no progress display. DoEvents lets the text repaint and keeps the UI
    ''' responsive during the row loop.
    ''' </summary>
    Private Shared Sub JaviPor(ByVal CtrlPrik As Control, ByVal wPor As String)
        If CtrlPrik Is Nothing Then Return
        CtrlPrik.Text = wPor
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Builds a complete item from columns already on the scanned row, using the Nom/Tezina layout
    ''' plus name, price, tariff and unit columns. Each of these columns must exist in the table, or
    ''' the item access throws.
    ''' </summary>
    Private Shared Sub DodajVekeRascistenaStavka( _
         ByRef StavkaRascistena As BazaNaracki.StavkiNar, _
         ByVal wRowSken As DataRow)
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
        End With
    End Sub

End Class 'ResolArt
