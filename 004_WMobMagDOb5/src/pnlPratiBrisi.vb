' Panel that sends pending packing-list documents from the local SQL Server CE database to the
' server, and deletes local data. PratiDokumenti reads the headers in ePakLista whose ePrenesen is
' null or not 'D'. For each header, Prati_1_Dokument loads its items and Cisto_Prati_1_Dokument
' resolves article data and passes header and items to RutPotvrdiDok.ZacuvajNaServer; sending
' stops at the first failure. Progress is shown through PorStatus in txtStatus. The delete
' handlers clear local tables through the Baza*CE classes and compact the database only when the
' first delete reports success.
Imports System.Data.SqlServerCe

Public Class pnlPratiBrisi

    ''' <summary>
    ''' Name given to the status table when PopolniProblemi shows it, so that it matches the grid
    ''' table style's MappingName set in DrugoInic.
    ''' </summary>
    Const ImeTabelaRez As String = "TabRezPakLst"

    Dim PorakaAzurServer As JaviPor
    Private WithEvents bGridPrik As DataGrid

    Dim dsPakLst As DataSet
    Dim tblPakL As DataTable

    Private bIzlezenStatus As frmGlavna.IzlezniStatusi
    Private bVoForma As OpstForm

    Dim TextLog As String
    Dim NeVns As String

    Public Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)
    Public Event ZapisiLog(ByVal TextLog As String, ByVal NeVneseni As String)

    Dim txtStatus As OpstParLblTxt
    Dim txtVneseni As OpstParLblTxt
    Dim txtKolkuDena As OpstParLblTxtOpis
    Dim lblNaslovGreska As OpstLbl

    Dim txtKorisnik As OpstParLblTxt
    Dim txtPwd As OpstParLblTxt
    Private WithEvents cmdPrenesi As OpstButtonLok
    Private WithEvents cmdBrisiStari As OpstButtonLok
    Private WithEvents cmdBrisiSe As OpstButtonLok
    ''' <summary>
    ''' Passed through to ResolArt.NajdiPodatociZaArtikli and RutPotvrdiDok.ZacuvajNaServer when a
    ''' document is sent.
    ''' </summary>
    Dim bOpcDrziKonekcija As Boolean

    Public Sub New(ByVal VoForma As OpstForm, ByVal wOpcDrziKonekcija As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        bVoForma = VoForma
        bOpcDrziKonekcija = wOpcDrziKonekcija
        ' InicDataSet must run before DrugoInic, because DrugoInic binds the grid to dsPakLst.
        InicDataSet()
        DrugoInic()
    End Sub

    Private Sub DrugoInic()
        bGridPrik = New DataGrid
        Me.Controls.Add(bGridPrik)

        bGridPrik.Location = New Point(0, 75)
        bGridPrik.Size = New Size(215, 100)
        Dim tsGRid As New DataGridTableStyle
        tsGRid.MappingName = ImeTabelaRez
        UnvGrid.DodajStilKolona("Sifra_OE", "k-krt-krt-orged", 25, tsGRid)
        UnvGrid.DodajStilKolona("Broj_Pak", "k-broj", 40, tsGRid)
        UnvGrid.DodajStilKolona("Status", "k-krt-status", 15, tsGRid)
        UnvGrid.DodajStilKolona("Opis", "k-opis", 85, tsGRid)

        bGridPrik.TableStyles.Add(tsGRid)
        bGridPrik.DataSource = dsPakLst.Tables(ImeTabelaRez)

        txtStatus = New OpstParLblTxt(Me, 55, 8, 170, ResNasi.Daj("status") & ":")
        txtStatus.Enabled = False
        txtVneseni = New OpstParLblTxt(Me, 55, 30, 170, ResNasi.Daj("vneseni") & ":")
        txtVneseni.Enabled = False

        'vo ovaa labela javuvame nedozvoleni stroki dantumi , kako i da nema denovi  
        lblNaslovGreska = New OpstLbl(Me, -1, 52, 170, "")

        txtKolkuDena = New OpstParLblTxtOpis(Me, 120, 177, 40, _
          "k-brisi-postari", 90, "k-dena")

        ' Default day count handed to BazaPakListaCE.BrisiPreneseni by the delete button.
        txtKolkuDena.Text = "2"

        PorakaAzurServer = New JaviPor(JaviPor.OpasNivo.AzurNaServer, Me, JaviPor.JaviDodOpc.Nisto)
        cmdPrenesi = New OpstButtonLok(Me, 5, 200, 105, 30, "k-prati")
        cmdBrisiStari = New OpstButtonLok(Me, 120, 200, 105, 30, "k-brisi")

    End Sub

    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property

    ''' <summary>
    ''' When the panel gets focus, focus moves on to the delete button.
    ''' </summary>
    Private Sub pnlIzberiDok_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        cmdBrisiStari.Focus()

    End Sub

    Private Sub PorStatus(ByVal Poraka As String, ByVal Dodaj As Boolean)
        If (Dodaj) Then
            txtStatus.Text &= Poraka
        Else
            txtStatus.Text = Poraka
        End If
        ' DoEvents lets the label repaint between documents while the send loop holds the UI
        ' thread.
        Application.DoEvents()
    End Sub

    Private Sub cmdBrisiStari_Kliknat() Handles cmdBrisiStari.Kliknat
        txtStatus.Text = ""
        PorStatus("Pocnuvam so brisenje na dok.", False)
        Dim BrisiPoprav As Boolean

        ' The day count is parsed from txtKolkuDena (default "2") and passed to BrisiPreneseni
        ' with True; its Boolean result alone decides the outcome.
        If BazaPakListaCE.BrisiPreneseni(Konv.TxtVoInt(txtKolkuDena.Text), True) Then
            BrisiPoprav = True
        Else
            BrisiPoprav = False

        End If

        txtStatus.Text = ""
        If (BrisiPoprav) Then
            Dim Imaprob As String
            ' Compaction runs only after a successful delete. If it fails, the status shows an
            ' error and the text returned in Imaprob is shown in a message box.
            If Not (UnvCE.KompaktBaza(True, Imaprob)) Then
                PorStatus("Greska pri kompakt", False)
                MsgBox(Imaprob)
            Else
                PorStatus("Izbrisani se baranite dok.", False)
            End If
        Else
            Dim Poraka As String
            Poraka = "Ne se izbrisa "
            ' In this branch the message always becomes "Ne se izbrisa dokum. ".
            If Not (BrisiPoprav) Then Poraka &= "dokum. "

            PorStatus(Poraka, False)
        End If
    End Sub

    Private Sub cmdPrenesi_Kliknat() Handles cmdPrenesi.Kliknat
        ' The button stays disabled while sending so it cannot be clicked again, since PorStatus
        ' calls DoEvents and pending clicks may be processed mid-send.
        cmdPrenesi.Enabled = False
        TextLog = ""
        NeVns = ""
        If (PratiDokumenti()) Then
        Else
        End If
        ' The log event is raised whatever PratiDokumenti returns. It carries TextLog and NeVns,
        ' which are reset just above.
        RaiseEvent ZapisiLog(TextLog, NeVns)

        cmdPrenesi.Enabled = True

    End Sub

    Private Function PratiDokumenti() As Boolean

        Dim dsGlavena As DataSet
        Dim daGlavena As SqlCeDataAdapter
        Dim cmdGlavena As SqlCeCommand
        ' Selects headers not yet marked transferred ('D'), ordered by Sifra_OE and Broj_Pak so
        ' documents go out in that order.
        Const NegCmd As String = "SELECT * FROM ePakLista WHERE (ePrenesen IS NULL OR ePrenesen<>'D') ORDER BY Sifra_OE, Broj_Pak "
        dsGlavena = New DataSet
        daGlavena = New SqlCeDataAdapter
        cmdGlavena = New SqlCeCommand

        Dim wVkupno As Integer

        Dim PrepecNaNanovoPod As Boolean

        ' Starts as True, so a run with no pending headers returns True.
        PrepecNaNanovoPod = True
        Try
            With cmdGlavena
                ' Uses the shared connection cn rather than opening its own.
                .Connection = cn
                .CommandType = CommandType.Text
                .CommandText = NegCmd

            End With

            daGlavena.SelectCommand = cmdGlavena
            'Fill the DataSet.
            daGlavena.Fill(dsGlavena)

            Dim wVo As Integer

            wVkupno = dsGlavena.Tables(0).Rows.Count

            wVo = 0

            If (wVkupno > 0) Then
                Dim pp As Integer
                For pp = 0 To dsGlavena.Tables(0).Rows.Count - 1

                    PrepecNaNanovoPod = Prati_1_Dokument(dsGlavena.Tables(0).Rows(pp))
                    If Not (PrepecNaNanovoPod) Then
                        ' Stops at the first document that fails; later documents stay pending for
                        ' a later run.
                        Exit For
                    End If
                    wVo += 1

                Next
                ' wVo counts only successful sends. The Double comparisons mean 2 or more gives
                ' the plural text, 1 the singular, and 0 "No documents sent" (for example, a
                ' failure on the first document).
                If wVo > 1.5 Then
                    PorStatus(wVo.ToString & " documents sent", False)
                ElseIf wVo > 0.5 Then
                    PorStatus(wVo.ToString & " document sent", False)
                Else
                    PorStatus("No documents sent", False)
                End If

            Else
                ' Only when nothing is pending, the grid is switched to a filtered view of the
                ' status table.
                PopolniProblemi()

                PorStatus("No documents to send", False)

            End If

        Catch excpt As Exception
            MsgBox(excpt.Message)

            ' Any exception while reading or sending is shown in a message box and counts as
            ' failure.
            Return False
        End Try

        Return PrepecNaNanovoPod

    End Function


    Private Function Prati_1_Dokument(ByVal wRowGlava As DataRow) As Boolean

        Dim dsStavki As DataSet
        Dim daStavki As SqlCeDataAdapter
        Dim cmdStavki As SqlCeCommand

        Dim wSifOe As String
        Dim wBrojPak As String
        Dim wDatum As Date
        Dim tekst As String

        Dim bVrati As Boolean

        wSifOe = Konv.ObjVoStr(wRowGlava.Item("Sifra_Oe"))
        wBrojPak = Konv.ObjVoStr(wRowGlava.Item("Broj_Pak"))
        wDatum = Konv.ObjVoDate(wRowGlava.Item("Datum"))


        dsStavki = New DataSet
        daStavki = New SqlCeDataAdapter
        cmdStavki = New SqlCeCommand

        bVrati = False


        tekst = "Sending " & wSifOe & "/" & wBrojPak

        PorStatus(tekst, False)
        Try
            With cmdStavki
                .Connection = cn
                .CommandType = CommandType.Text
                .CommandText = "SELECT S.* FROM ePakListaStav S " & _
                " where S.Sifra_OE=@SifraOE" & _
                " and S.Broj_Pak=@BrojPak" & _
                " Order by S.Rbr "
                ' The raw header values are bound as parameters instead of the string copies, so
                ' the item query compares against the stored values.
                .Parameters.AddWithValue("@SifraOE", wRowGlava.Item("Sifra_Oe"))
                .Parameters.AddWithValue("@BrojPak", wRowGlava.Item("Broj_Pak"))

            End With

            daStavki.SelectCommand = cmdStavki
            'Fill the DataSet.
            daStavki.Fill(dsStavki)

            ' An empty SakamVoSifraDok is passed on to ZacuvajNaServer.
            bVrati = Cisto_Prati_1_Dokument(wSifOe, wBrojPak, wDatum, dsStavki.Tables(0), "")
        Catch excpt As Exception
            MsgBox(excpt.Message)

            Return False
        Finally
            ' The Finally block also runs on the early Return False, so adapter and command are
            ' disposed either way.
            daStavki.Dispose()
            cmdStavki.Dispose()
        End Try

        Return bVrati
    End Function


    Private Function Cisto_Prati_1_Dokument(ByVal wOe As String, ByVal wBrojPak As String, ByVal wDatum As Date, _
        ByVal wTblStavki As DataTable, ByVal SakamVoSifraDok As String) As Boolean
        Dim NasStavkiTabl As DataTable

        Dim wVkkStav As Integer
        Dim StavKataldDop() As BazaPakListaStavCE.PakStavPolinja
        Dim StavKatAzur() As BazaNaracki.StavkiNar
        Dim StavKatRasc() As BazaNaracki.StavkiNar
        Dim RezNarVoR As BazaNaracki.NarackaPolinja

        Dim StariNslov As String

        wVkkStav = wTblStavki.Rows.Count

        Dim wPakListaGlava As BazaPakListaCE.PakListaPolinja

        ' The header codes are converted from text to integers for the server record.
        wPakListaGlava.Sifra_Oe = Konv.TxtVoInt(wOe)
        wPakListaGlava.Broj_Pak = Konv.TxtVoInt(wBrojPak)
        wPakListaGlava.Datum = wDatum

        StariNslov = lblNaslovGreska.Text
        ' NajdiPodatociZaArtikli receives lblNaslovGreska and may write to it. The label's
        ' previous text is saved and restored around the call.
        ResolArt.NajdiPodatociZaArtikli(wTblStavki, StavKatAzur, True, lblNaslovGreska, bOpcDrziKonekcija, False)
        lblNaslovGreska.Text = StariNslov
        ' The item count is taken from the resolved array, not from the item table's row count.
        wVkkStav = StavKatAzur.Length
        ReDim StavKataldDop(0 To wVkkStav - 1)
        Dim RezBaza As Boolean
        RezBaza = False
        'brojac na material
        Dim lo As Integer

        For lo = 0 To wVkkStav - 1
            With StavKataldDop(lo)
                .Sifra_Oe = Konv.TxtVoInt(wOe)
                .Broj_Pak = Konv.TxtVoInt(wBrojPak)
                .Sifra_Art = StavKatAzur(lo).Sifra_Art
                ' An item with a blank article code is sent as frmGlavna.DefArt.
                If .Sifra_Art = "" Then .Sifra_Art = frmGlavna.DefArt
                .Kolic = StavKatAzur(lo).Kolic

                .BarKodPak = StavKatAzur(lo).BarKod
                ' Rbr is 1-based: the third resolved item (lo = 2) gets Rbr 3.
                .Rbr = lo + 1

                .SpecOzn = ""
                .Paketi = 0

            End With

        Next


        Dim dsRezApl As DataSet
        ' pnlFaktura builds an empty table, fills an array from the resolved items, and then
        ' copies that array into NasStavkiTabl. The table goes to the server together with
        ' StavKataldDop.
        pnlFaktura.InicTabela(dsRezApl, NasStavkiTabl)

        pnlFaktura.NapolniVoPoleOdRascisteniStavki(StavKatAzur, StavKatRasc)

        pnlFaktura.CistoNapolniTabela(StavKatRasc, NasStavkiTabl)

        ' The Boolean from ZacuvajNaServer is the document's result. PratiDokumenti uses it to
        ' decide whether to continue.
        RezBaza = RutPotvrdiDok.ZacuvajNaServer(Me.PorakaAzurServer, wPakListaGlava, "1", StavKataldDop, NasStavkiTabl, RezNarVoR, "1", bOpcDrziKonekcija, "", "", SakamVoSifraDok, Nothing, False, False, 0)

        Cisto_Prati_1_Dokument = RezBaza
    End Function

    Private Sub PopolniProblemi()

        Dim dsPoka As New DataView(dsPakLst.Tables(0))

        ' Renaming the table to ImeTabelaRez lets the grid's table style apply to it.
        dsPakLst.Tables(0).TableName = ImeTabelaRez
        ' Rows with Status 'U' are hidden. CurrentRows leaves out deleted rows.
        dsPoka.RowFilter = "Status <> 'U'"
        dsPoka.RowStateFilter = DataViewRowState.CurrentRows

        bGridPrik.DataSource = dsPoka

    End Sub
    Private Sub DodajProblemi(ByVal SifOE As String, ByVal BrDok As String, ByVal Sts As String, ByVal Opis As String)
        Dim RedicaNova As DataRow

        RedicaNova = tblPakL.NewRow
        ' The row is added before its fields are set, so it is already in tblPakL when the values
        ' are written.
        tblPakL.Rows.Add(RedicaNova)
        RedicaNova("Sifra_OE") = SifOE
        RedicaNova("Broj_Pak") = BrDok
        RedicaNova("Status") = Sts
        RedicaNova("Opis") = Opis

    End Sub

    Private Sub InicDataSet()
        Dim dcSifKat As DataColumn
        dsPakLst = New DataSet
        ' The status table starts under the name "Dok" with four string columns. PopolniProblemi
        ' renames it before it is shown.
        tblPakL = dsPakLst.Tables.Add("Dok")

        dcSifKat = New DataColumn("Sifra_OE", Type.GetType("System.String"))
        tblPakL.Columns.Add(dcSifKat)


        dcSifKat = New DataColumn("Broj_Pak", Type.GetType("System.String"))
        tblPakL.Columns.Add(dcSifKat)

        dcSifKat = New DataColumn("Status", Type.GetType("System.String"))
        tblPakL.Columns.Add(dcSifKat)

        dcSifKat = New DataColumn("Opis", Type.GetType("System.String"))
        tblPakL.Columns.Add(dcSifKat)

    End Sub

    Private Sub bGridPrik_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles bGridPrik.KeyUp
        ' Enter shows the current row's Opis only when a row is selected (index not negative).
        If Kopce.EnterE(e.KeyCode) AndAlso bGridPrik.CurrentRowIndex >= 0 Then

            Dim Opis As String

            Dim wDrv As DataRow

            ' The cast assumes the grid's DataSource is a DataView, as set by PopolniProblemi.
            wDrv = CType(bGridPrik.DataSource, DataView)(bGridPrik.CurrentRowIndex).Row
            Opis = Konv.ObjVoStr(wDrv.Item("Opis"))

            System.Windows.Forms.MessageBox.Show(Opis)


        End If


    End Sub

    Public ReadOnly Property Log() As String
        Get
            Return TextLog
        End Get
    End Property

    Private Sub cmdBrisiSe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBrisiSe.Click
        Dim BrisiPoprav As Boolean
        BrisiPoprav = False

        txtStatus.Text = ""
        PorStatus("Pocnuvam so brisenje", False)

        ' Only the result of the first delete decides success. The other three tables are cleared
        ' regardless, and their results are not checked.
        BrisiPoprav = BazaPakListaCE.BrisiSiteZapisi
        BazaPakListaStavCE.BrisiSiteZapisi()

        BazaKatartCE.BrisiSiteZapisi()
        BazaPrevoznikCE.BrisiSiteZapisi()


        txtStatus.Text = ""
        If (BrisiPoprav) Then
            Dim Imaprob As String
            ' As with the old-document delete, compaction is attempted only after success, and its
            ' error text is shown if it fails.
            If Not (UnvCE.KompaktBaza(True, Imaprob)) Then
                PorStatus("Greska pri kompakt", False)
                MsgBox(Imaprob)
            Else
                PorStatus("Izbrisani se site podatoci", False)
            End If
        Else
            Dim Poraka As String
            Poraka = "Ne se izbrisa "


            PorStatus(Poraka, False)
        End If
    End Sub
End Class
