' Drives a tabbed, multi-panel workflow on a handheld device for handling goods against an order
' or document. The constructor reads configuration, wires the barcode reader and builds the
' panels. Each panel's BaraIzlez event then moves the tab selection forward or back. Tabs 0 to 4
' hold selection, order lines, scanned items, invoice and comparison, and entering tab 3 or 4
' rebuilds the invoice and comparison tables from the scanned items. Confirming from the
' comparison panel runs the checks in PotvrdiDokCel, hands the panels' data to RutPotvrdiDok,
' optionally sends return order and document, and on success resets the panels to start over.
Imports WMobMagDOb5.Konv
Imports WMobMagDOb5.Msg
Imports WMobMagDOb5.ResNasi
Partial Public Class frmGlavna
    '
    Private PorakaAzurLok As JaviPor
    ''' <summary>
    ''' The three JaviPor messengers (local update, server update, printing) are created at the end
    ''' of DrugoInic and are only passed through to the RutPotvrdiDok calls in PotvrdiDokCel.
    ''' </summary>
    Private PorakaAzurServer As JaviPor
    Private PorakaPec As JaviPor
    ''' <summary>
    ''' WithEvents panels whose BaraIzlez events drive tab navigation in the handlers below; pnlMeni
    ''' is not declared WithEvents, so none of its events are handled in this class.
    ''' </summary>
    Private WithEvents pnlIzborNarac As pnlIzborNar
    Private WithEvents pnlNaracki As pnlNar
    Private WithEvents pnlStavki As pnlArtStav
    Private WithEvents pnlFakt As pnlFaktura
    Private WithEvents pnlSpor As pnlSporedba
    Private WithEvents pnlPrePec As pnlPrePec
    Private WithEvents pnlPrati As pnlPratiBrisi
    Private WithEvents pnlVerzija As pnlVer
    Private pnlMeni As pnlGlavnoMeni
    Public Shared SkrijMinimize As Boolean = False
    ''' <summary>
    ''' Copy counts read from configuration in DrugoInic and handed to the comparison panel through
    ''' StaviKopii.
    ''' </summary>
    Private Shared DefKopiiPlista As Int32
    Private Shared DefKopiiFakt As Int32
    ''' <summary>
    ''' Passed into RutPotvrdiDok.PotvrdiDokCel and reset to an empty string by OdPocetok; other
    ''' code reads and writes it through RabotamSoSifraDok.
    ''' </summary>
    Private bRabotamSoSifraDok As String = ""
    ''' <summary>
    ''' Form-level WithEvents alias of the shared MojBarKod reader, so the Handles clauses below
    ''' receive its scan events.
    ''' </summary>
    Public WithEvents MojBarKodLok As IfcBarKodUnv
    Public Shared DefTar As String
    Public Shared DefArt As String
    Public Shared DefPOsn As Decimal
    ''' <summary>
    ''' With "D", every tab except the first is refused until an order is chosen, and the return
    ''' order is sent after confirmation; loaded from the DokSamoSoNarac setting.
    ''' </summary>
    Private DokSamoSoNarac As String = "N"
    ''' <summary>
    ''' Set once in DrugoInic from NarIliDokr: Naracki only for the text NAR in any letter case,
    ''' Dokr for anything else, including an empty value.
    ''' </summary>
    Public Shared KadeDokVoGlavnaBaza As KadeDokVoGlavnaBazaMozni
    Private bProvZalMozeSite As String = ""

    Public Sub New(ByVal Naslov As String)
        MyBase.New(Naslov)

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        DrugoInic()
    End Sub

    ''' <summary>
    ''' Configuration is read before the panels are created because pnlSpor.StaviKopii needs the
    ''' copy defaults, and ResizeControls runs last so that it scales the panels just added.
    ''' </summary>
    Private Sub DrugoInic()
        ' A missing organisational unit only shows a message; initialisation continues regardless.
        If TekovnaOrgEd = "" Then
            MsgBox("Nema tekovna org.edinica")
        End If
        If DaliResize = "D" Then
            TekProm.LabelaMnozitel = 2
        End If
        If BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("SkrijMinimize").Trim = "D" Then
            SkrijMinimize = True
            Me.MinimizeBox = False
        End If
        DefKopiiPlista = TxtVoInt(BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("def_kopii_plista"))
        DefKopiiFakt = TxtVoInt(BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("def_kopii_fakt"))
        DokSamoSoNarac = ObjVoStr(BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("DokSamoSoNarac"))
        DefPOsn = TxtVoDec(BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("def_posn"))
        DefTar = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("def_tar")
        DefArt = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("def_art")
        Dim st1 As String = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("NarIliDokr").ToUpper
        If st1 = "NAR" Then
            KadeDokVoGlavnaBaza = KadeDokVoGlavnaBazaMozni.Naracki
        Else
            KadeDokVoGlavnaBaza = KadeDokVoGlavnaBazaMozni.Dokr
        End If
        ' The reader is recreated for this form, and the WithEvents alias is assigned after it so
        ' that the article and customer scan handlers attach to the new instance.
        MojBarKod = Nothing
        MojBarKod = New IfcBarKodUnv(Me)
        MojBarKodLok = MojBarKod

        ' The tab indices used throughout (0 selection, 1 orders, 2 scanned items, 3 invoice, 4
        ' comparison, 8 menu) match the order in which panels are added here, so inserting a panel
        ' earlier would shift every index.
        pnlIzborNarac = New pnlIzborNar(Me)
        DodajPanel(pnlIzborNarac, "k-krt-poc")
        pnlNaracki = New pnlNar(Me)
        DodajPanel((pnlNaracki), "k-krt-nar")
        pnlNaracki.StaviOpis("k-krt-nar")
        pnlStavki = New pnlArtStav(Me)
        DodajPanel((pnlStavki), "k-krt-scan")
        pnlFakt = New pnlFaktura(Me)
        DodajPanel((pnlFakt), "k-krt-faktura")
        pnlFakt.StaviOpis("k-krt-faktura")
        pnlSpor = New pnlSporedba(Me)
        DodajPanel((pnlSpor), "k-krt-sporedba")
        pnlSpor.StaviOpis("k-krt-sporedba")
        pnlSpor.StaviKopii(DefKopiiFakt, DefKopiiPlista)
        ' OnlineReuse reads from pnlIzborNarac, so the selection panel must already exist when
        ' this panel is constructed.
        pnlPrati = New pnlPratiBrisi(Me, OnlineReuse)
        DodajPanel((pnlPrati), "k-brisi")
        pnlVerzija = New pnlVer(Me)
        DodajPanel((pnlVerzija), "k-i-tek-ver")
        pnlPrePec = New pnlPrePec(Me)
        DodajPanel((pnlPrePec), "k-prepecati")
        pnlMeni = New pnlGlavnoMeni(Me)
        DodajPanel((pnlMeni), "k-i-meni")

        PorakaAzurLok = New JaviPor(JaviPor.OpasNivo.AzurLokalnaBaza, Me, JaviPor.JaviDodOpc.Nisto)
        PorakaAzurServer = New JaviPor(JaviPor.OpasNivo.AzurNaServer, Me, JaviPor.JaviDodOpc.Nisto)
        PorakaPec = New JaviPor(JaviPor.OpasNivo.Pecatenje, Me, JaviPor.JaviDodOpc.Nisto)
        Me.pnlIzborNarac.Focus()
        pnlIzborNarac.FokusPrv()
        ResizeControls(Me)
    End Sub
    ''' <summary>
    ''' When DaliResize is "D", it doubles the position and size of every descendant control
    ''' recursively. A control at Left 5, Top 10, 40x20 ends at Left 10, Top 20, 80x40, while a
    ''' Label keeps its height and becomes 80x20. Calling it twice on the same tree scales by four.
    ''' </summary>
    Public Shared Sub ResizeControls(ByVal Ctrl As Control)
        If DaliResize = "D" Then
            For Each Item As Control In Ctrl.Controls
                If TypeOf Item Is System.Windows.Forms.Label Then

                Else
                    Item.Height = Item.Height * 2
                End If

                ' For grids, every column style width is doubled too, and the internal scroll bars
                ' are then set to a fixed 10 pixels. The DirectCast succeeds only if the two
                ' custom grid types derive from DataGrid.
                If TypeOf Item Is DataGridTenok Or TypeOf Item Is NasDataGrid Or TypeOf Item Is DataGrid Then
                    Dim dg As DataGrid = DirectCast(Item, DataGrid)
                    If Not dg Is Nothing Then


                        For j As Int32 = 0 To dg.TableStyles.Count - 1
                            With dg.TableStyles.Item(j)
                                For k As Int32 = 0 To .GridColumnStyles.Count - 1
                                    .GridColumnStyles(k).Width = .GridColumnStyles(k).Width * 2
                                Next
                            End With
                        Next
                        Dim vsb As System.Windows.Forms.VScrollBar
                        ' Reads the DataGrid's protected scrollbar properties by name.
                        vsb = GetType(DataGrid).GetProperty("VertScrollBar", Reflection.BindingFlags.NonPublic Or _
                          Reflection.BindingFlags.Instance).GetValue(dg, Nothing)

                        Dim hsb As System.Windows.Forms.HScrollBar
                        hsb = GetType(DataGrid).GetProperty("HorizScrollBar", Reflection.BindingFlags.NonPublic Or _
                                        Reflection.BindingFlags.Instance).GetValue(dg, Nothing)
                        vsb.Width = 10
                        hsb.Height = 10
                        dg.Refresh()
                    End If
                End If

                ' Width, Left and Top are doubled for every control, labels included; the
                ' recursive call then scales the children within this control's own coordinates.
                Item.Width = Item.Width * 2

                Item.Left = Item.Left * 2
                Item.Top = Item.Top * 2
                ResizeControls(Item)
            Next
            If Not Ctrl.ContextMenu Is Nothing Then
                With Ctrl.ContextMenu
                    For I As Integer = 0 To .MenuItems.Count - 1

                    Next
                End With
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the form to a fresh start: clears the document panels, forgets the working document
    ''' code, shows tab 0 and focuses its first field. It runs after a successful confirmation.
    ''' </summary>
    Public Sub OdPocetok()
        BrisiTabovi()
        bRabotamSoSifraDok = ""
        TabCel.SelectedIndex = 0
        pnlIzborNarac.FokusPrv()
    End Sub
    Enum KadeDokVoGlavnaBazaMozni
        Dokr
        Naracki
    End Enum
#Region "Enumeratori kako zatvoreni panelot"
    ''' <summary>
    ''' Nazad and OdiNaKomint both stay on tab 0, Napred goes to tab 1, Kraj closes the form (which
    ''' still prompts through the Closing handler) and Recover restores scanned items.
    ''' </summary>
    Private Sub pnlIzborNarac_BaraIzlez(ByVal IzlStatus As IzlezniStatusi) Handles pnlIzborNarac.BaraIzlez
        If IzlStatus = IzlezniStatusi.Nazad Then
            TabCel.SelectedIndex = 0
        ElseIf IzlStatus = IzlezniStatusi.Napred Then
            TabCel.SelectedIndex = 1
        ElseIf IzlStatus = IzlezniStatusi.OdiNaKomint Then
            TabCel.SelectedIndex = 0
        ElseIf IzlStatus = IzlezniStatusi.Kraj Then
            Me.Close()
        ElseIf IzlStatus = IzlezniStatusi.Recover Then
            ProbajRecover()
        End If
    End Sub
    ''' <summary>
    ''' Each document panel's Nazad or Napred moves one tab back or forward; for example, scanned
    ''' items (2) go to orders (1) or to invoice (3). Other statuses are ignored.
    ''' </summary>
    Private Sub pnlNaracki_BaraIzlez(ByVal IzlStatus As IzlezniStatusi) Handles pnlNaracki.BaraIzlez
        If IzlStatus = IzlezniStatusi.Nazad Then
            TabCel.SelectedIndex = 0
        ElseIf IzlStatus = IzlezniStatusi.Napred Then
            TabCel.SelectedIndex = 2
        End If
    End Sub
    Private Sub pnlStavki_BaraIzlez(ByVal IzlStatus As IzlezniStatusi) Handles pnlStavki.BaraIzlez
        If IzlStatus = IzlezniStatusi.Nazad Then
            TabCel.SelectedIndex = 1
        ElseIf IzlStatus = IzlezniStatusi.Napred Then
            TabCel.SelectedIndex = 3
        End If
    End Sub
    Private Sub pnlFakt_BaraIzlez(ByVal IzlStatus As IzlezniStatusi) Handles pnlFakt.BaraIzlez
        If IzlStatus = IzlezniStatusi.Nazad Then
            TabCel.SelectedIndex = 2
        ElseIf IzlStatus = IzlezniStatusi.Napred Then
            TabCel.SelectedIndex = 4
        End If
    End Sub

    ''' <summary>
    ''' The comparison panel is the last step, so instead of Napred it raises Potvrda to confirm the
    ''' whole document.
    ''' </summary>
    Private Sub pnlSpor_BaraIzlez(ByVal IzlStatus As IzlezniStatusi) Handles pnlSpor.BaraIzlez
        If IzlStatus = IzlezniStatusi.Nazad Then
            TabCel.SelectedIndex = 3
        ElseIf IzlStatus = IzlezniStatusi.Potvrda Then
            PotvrdiDokCel()
        End If
    End Sub
    Private Sub pnlVerzija_BaraIzlez(ByVal IzlStatus As IzlezniStatusi) Handles pnlVerzija.BaraIzlez
        If IzlStatus = IzlezniStatusi.Kraj Then Me.Close()
    End Sub
#End Region
#Region "== Napolni ..."
    Public Sub NapolniNar(ByVal wStavkiNar() As BazaNaracki.StavkiNar)
        pnlNaracki.NapolniTabela(wStavkiNar)
    End Sub
    Public Sub NapolniDok(ByVal wStavkiDok() As BazaDokr.ZaStavr)
        pnlNaracki.NapolniTabelaDok(wStavkiDok)
    End Sub
    ''' <summary>
    ''' Invoice lines are rebuilt from the scanned-item table each time tab 3 is entered.
    ''' </summary>
    Private Sub NapolniFakt()
        pnlFakt.NapolniTabela(pnlStavki.TabStavki, pnlFakt.lblOpis)
    End Sub
    ''' <summary>
    ''' The invoice is rebuilt first, labelled through the comparison panel's description, and only
    ''' then are order lines compared with that fresh invoice table; reversing the calls would
    ''' compare stale invoice data.
    ''' </summary>
    Public Sub NapolniRazl()
        pnlFakt.NapolniTabela(pnlStavki.TabStavki, pnlSpor.lblOpis)
        pnlSpor.NapolniTabela(pnlNaracki.TabNar, pnlFakt.TabFakt)
    End Sub
#End Region
#Region "== Funkcii..."

    Private Sub PocniNovDok(ByVal DaliPolniOdPrioritetnaLista As Boolean)
        TabCel.SelectedIndex = 0
        OdnovoDok(DaliPolniOdPrioritetnaLista)
    End Sub

    ''' <summary>
    ''' Restarts item entry on the scanned-items panel, passing the flag through, and makes its
    ''' fields editable again.
    ''' </summary>
    Private Sub OdnovoDok(ByVal DaliPolniOdPrioritetnaLista As Boolean)
        pnlStavki.OdnovoDok(DaliPolniOdPrioritetnaLista)
        pnlStavki.SiteReadOnly(False)
    End Sub
    Private Sub PonistiTekDok()
        PocniNovDok(True)
    End Sub
    ''' <summary>
    ''' Asks one of two yes/no prompts, chosen by PonistiIzmena, with No as the default; it returns
    ''' True only on Yes.
    ''' </summary>
    Private Function DaliDaBrise(ByVal PonistiIzmena As Boolean) As Boolean
        Dim vr As Boolean = False
        If PonistiIzmena Then
            If Msg.Pras("k-da-se-ponistat-izm", DaNe.Ne) Then vr = True
        Else
            If Msg.Pras("k-da-se-izbrise", DaNe.Ne) Then vr = True
        End If
        Return vr
    End Function
    Private Sub ProbajBrisenje()

    End Sub
#End Region
    ''' <summary>
    ''' Article scans are used only while tab 2 is showing, and scans on other tabs are dropped.
    ''' Customer scans below go to the selection panel on any tab.
    ''' </summary>
    Private Sub MojBarKod_ProcitanKodArtikl(ByVal BarKodot As String) Handles MojBarKodLok.ProcitanKodArtikl
        If TabCel.SelectedIndex = 2 Then
            pnlStavki.ProcitanKodArt(BarKodot)
        End If
    End Sub
    Private Sub MojBarKod_ProcitanKodKomint(ByVal BarKodot As String) Handles MojBarKodLok.ProcitanKodKomint
        pnlIzborNarac.ProcitanKodKom(BarKodot)
    End Sub
    ''' <summary>
    ''' Every close, including Me.Close from the panel handlers, is cancelled unless BaraKraj
    ''' returns True.
    ''' </summary>
    Private Sub frmGlavna_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Not BaraKraj() Then e.Cancel = True
    End Sub
    ''' <summary>
    ''' On Yes, the shared barcode reader is shut down before the form closes; on No, nothing is
    ''' released and the form stays open.
    ''' </summary>
    Private Function BaraKraj() As Boolean
        If Msg.Pras("k-izlez-od-progr", DaNe.Ne, True) Then
            '
            If Not modPrv.MojBarKod Is Nothing Then modPrv.MojBarKod.ZavrsiBarKodCitac()
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Runs whenever a tab is chosen. With DokSamoSoNarac "D" and no order picked, any tab other
    ''' than 0 is refused and the selection snaps back to 0; otherwise tabs 3 and 4 refresh their
    ''' tables before focus is set.
    ''' </summary>
    Private Sub frmGlavna_IzbranPanel(ByVal KojPanel As Integer) Handles MyBase.IzbranPanel
        If KojPanel <> 0 Then
            If DokSamoSoNarac = "D" Then
                If Not pnlIzborNarac.ImaNaracka Then
                    MsgBox(Daj("nemanarac"))
                    TabCel.SelectedIndex = 0
                    Exit Sub
                End If
            End If
        End If
        If KojPanel = 3 Then
            NapolniFakt()
        ElseIf KojPanel = 4 Then
            NapolniRazl()
        End If
        SrediFokus(KojPanel)
    End Sub
    ''' <summary>
    ''' Re-applies focus to the active panel's first field whenever the tab control itself receives
    ''' focus.
    ''' </summary>
    Private Sub TabCel_GotFocus( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles TabCel.GotFocus
        SrediFokus(TabCel.SelectedIndex)
    End Sub
    ''' <summary>
    ''' Indices other than 0 to 4 and 8 fall through without setting focus.
    ''' </summary>
    Private Sub SrediFokus(ByVal KojPanel As Integer)
        If KojPanel = 0 Then
            pnlIzborNarac.FokusPrv()
        ElseIf KojPanel = 1 Then
            pnlNaracki.FokusPrv()
        ElseIf KojPanel = 2 Then
            pnlStavki.FokusPrv()
        ElseIf KojPanel = 3 Then
            pnlFakt.FokusPrv()
        ElseIf KojPanel = 4 Then
            pnlSpor.FokusPrv()
        ElseIf KojPanel = 8 Then
            pnlMeni.FokusPrv()
        Else

        End If
    End Sub
    ''' <summary>
    ''' Confirms the scanned document in this order: require invoice lines, require a document code
    ''' when PraznoSifraDok is "D", decide which code to pass, optionally collect return articles,
    ''' call RutPotvrdiDok, and on success send the returns and reset. Either failed precheck
    ''' returns to tab 0.
    ''' </summary>
    Private Sub PotvrdiDokCel()
        If Not pnlFakt.ImaFaktStav Then
            Msg.Kazi("k-nema-stavki-faktura", "", False)
            TabCel.SelectedIndex = 0
            pnlIzborNarac.FokusPrv()
            Exit Sub
        End If
        If ObjVoStr(BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("PraznoSifraDok")).Trim = "D" Then
            If pnlIzborNarac.Sifra_Dok = "" Then
                Msg.Kazi("k-nema-tipdok", "", False)
                TabCel.SelectedIndex = 0
                pnlIzborNarac.FokusPrv()
                Exit Sub
            End If
        End If
        ' The comparison label text is saved because the label is passed into the confirmation
        ' call; it is restored at the end on both success and failure.
        Dim tempiOpis As String = pnlSpor.lblOpis.Text
        Dim wSifraDok As String = ""
        ' The document code is passed only when DozvoliSifraDok is "D" and NarIliDokr is not NAR;
        ' otherwise an empty code is sent.
        If BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("DozvoliSifraDok").Trim = "D" Then
            If Not (BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("NarIliDokr").ToUpper = "NAR") Then
                wSifraDok = pnlIzborNarac.Sifra_Dok
            End If
        End If
        Dim DaliIdeVoPovrat As Boolean = False
        Dim tblArtPovrat As Data.DataTable = Nothing
        ' The return dialog is shown before the document is confirmed, and only when a return
        ' document type is configured and an order was chosen. If confirmation then fails, the
        ' chosen returns are not sent.
        If Not modPrv.TipDokPovrat = "" Then
            If pnlIzborNarac.ImaNaracka Then
                If ProveriImaArtZaPovrat(pnlSpor.TabRazliki, pnlFakt.TabFakt, tblArtPovrat) Then DaliIdeVoPovrat = True
            End If
        End If
        If RutPotvrdiDok.PotvrdiDokCel(pnlIzborNarac.OnlineDoc, pnlFakt.TabFakt, pnlStavki.TabStavki, pnlIzborNarac.SitePolinjaNar, PorakaAzurLok, PorakaAzurServer, _
          PorakaPec, pnlSpor.BrKopiiFak, pnlSpor.BrKopiiPakL, pnlIzborNarac.Prevoznik, bRabotamSoSifraDok, pnlSpor.lblOpis, OnlineReuse, OptimArt, _
          pnlSpor.OpisDok, pnlSpor.Opis, wSifraDok, pnlIzborNarac.StavkiNarSite, pnlIzborNarac.ImaNaracka, pnlIzborNarac.ImaDok, pnlIzborNarac.SitePolinjaDok.DokrId) Then
            ' A return order is sent only when TipNarPovrat is set and DokSamoSoNarac is "D"; it
            ' is built from the comparison and invoice tables, independently of the return dialog.
            If Not modPrv.TipNarPovrat = "" Then
                If DokSamoSoNarac = "D" Then
                    RutPotvrdiDok.ZacNarZaPovratNaServer(TxtVoInt(modPrv.TipNarPovrat), PorakaAzurServer, pnlSpor.TabRazliki, pnlFakt.TabFakt, pnlIzborNarac.SitePolinjaNar, pnlSpor.BrKopiiFak, OnlineReuse, pnlSpor.OpisDok)
                End If
            End If
            If DaliIdeVoPovrat Then
                RutPotvrdiDok.ZacDokZaPovratNaServer(modPrv.TipDokPovrat, PorakaAzurServer, tblArtPovrat, pnlIzborNarac.SitePolinjaNar, pnlSpor.BrKopiiFak, OnlineReuse, pnlSpor.OpisDok)
            End If

            ' OdPocetok runs only after success. On failure the comparison panel keeps its data
            ' and regains focus, so the user can retry.
            OdPocetok()
        Else
            pnlSpor.FokusPrv()
        End If
        pnlSpor.lblOpis.Text = tempiOpis
    End Sub
    ''' <summary>
    ''' Only the five document panels are reset; the tracking, version, reprint and menu panels keep
    ''' their state.
    ''' </summary>
    Public Sub BrisiTabovi()
        pnlIzborNarac.OdPocetok()
        pnlNaracki.OdPocetok()
        pnlStavki.OdPocetok()
        pnlFakt.OdPocetok()
        pnlSpor.OdPocetok()
    End Sub
    Public ReadOnly Property ImaNestoSkenirano() As Boolean
        Get
            Return pnlStavki.ImaPakListaStav
        End Get
    End Property
    Public ReadOnly Property TabelaNar() As Data.DataTable
        Get
            Return pnlNaracki.TabNar
        End Get
    End Property
    Public ReadOnly Property Sifra_Nar() As String
        Get
            Return Konv.ObjVoStr(pnlIzborNarac.SitePolinjaNar.Sifra_Nar)
        End Get
    End Property
    ''' <summary>
    ''' A set bit 128 in KeyState triggers escape handling after pending messages are processed with
    ''' DoEvents.
    ''' </summary>
    Private Sub SymbKeyPad_KeyStateNotify(ByVal sender As System.Object, ByVal e As Symbol.Keyboard.KeyboardEventArgs)
        If ((e.KeyState And 128) <> 0) Then
            Dim nCode As Int32
            Dim nMod As Int32
            nCode = 1
            nMod = 1
            nMod = nMod << 7
            Application.DoEvents()
            SrediEscape()
        End If
    End Sub
    ''' <summary>
    ''' Only tab 1 reacts, through pnlStavki_BaraIzlez with Nazad, which selects index 1.
    ''' </summary>
    Private Sub SrediEscape()
        If TabCel.SelectedIndex = 0 Then

        ElseIf TabCel.SelectedIndex = 1 Then
            pnlStavki_BaraIzlez(IzlezniStatusi.Nazad)
        ElseIf TabCel.SelectedIndex = 2 Then

        End If
    End Sub
    ''' <summary>
    ''' Exit statuses a panel raises through BaraIzlez. The handlers here act only on Napred, Nazad,
    ''' Potvrda, Kraj, Recover and OdiNaKomint. The explicit numeric values keep each member's value
    ''' fixed if members are reordered.
    ''' </summary>
    Public Enum IzlezniStatusi
        Napred = 0
        Nazad = 1
        Potvrda = 2
        PotvrdaPecati = 3
        PotvrdaPecatiRazdr = 4
        Ponisti = 5
        Brisi = 6
        Kraj = 7
        Izmeni = 8
        OdiNaAmbal = 9
        Nisto = 10
        PotvrdaINeg = 11
        PotvrdaFiskalen = 12
        PotvrdaPecSamoUpl = 13
        Recover = 14
        OdiNaKomint = 15
    End Enum
    Public Property RabotamSoSifraDok() As String
        Get
            Return bRabotamSoSifraDok
        End Get
        Set(ByVal Value As String)
            bRabotamSoSifraDok = Value
        End Set
    End Property
    ''' <summary>
    ''' These properties forward the selection panel's settings, so other panels read them through
    ''' the form.
    ''' </summary>
    Public ReadOnly Property OnlineArt() As Boolean
        Get
            Return pnlIzborNarac.OnlineArt
        End Get
    End Property
    Public ReadOnly Property OnlineDoc() As Boolean
        Get
            Return pnlIzborNarac.OnlineDoc
        End Get
    End Property
    Public ReadOnly Property OnlineReuse() As Boolean
        Get
            Return pnlIzborNarac.OnlineReUse
        End Get
    End Property
    Public ReadOnly Property Rok_Dobav() As Int32
        Get
            Return pnlIzborNarac.Rok_Dobav
        End Get
    End Property
    Public ReadOnly Property PriemPoNarDob() As String
        Get
            Return pnlIzborNarac.PriemPoNarDob
        End Get
    End Property
    Public ReadOnly Property OptimArt() As Boolean
        Get
            Return pnlIzborNarac.OptimBarArt
        End Get
    End Property
    Public Property Sifra_Dob() As String
        Get
            Return pnlIzborNarac.Sifra_Dob
        End Get
        Set(ByVal Value As String)
            pnlIzborNarac.Sifra_Dob = Value
        End Set
    End Property
    Public Property ImeDob() As String
        Get
            Return pnlIzborNarac.ImeDob
        End Get
        Set(ByVal Value As String)
            pnlIzborNarac.ImeDob = Value
        End Set
    End Property
    ''' <summary>
    ''' Option flags forwarded from the orders panel.
    ''' </summary>
    Public ReadOnly Property NarackaOpt() As Boolean
        Get
            Return pnlNaracki.NarackaOpt
        End Get
    End Property
    Public ReadOnly Property PriemOpt() As Boolean
        Get
            Return pnlNaracki.PriemOpt
        End Get
    End Property
    Public ReadOnly Property EtiketiOpt() As Boolean
        Get
            Return pnlNaracki.EtiketiOpt
        End Get
    End Property
    Public ReadOnly Property PrasEtiketiOpt() As Boolean
        Get
            Return pnlNaracki.PrasEtiketiOpt
        End Get
    End Property
    Public ReadOnly Property PopisOpt() As Boolean
        Get
            Return pnlNaracki.PopisOpt
        End Get
    End Property
    Private Structure SifraZalihaCena
        Dim Sifra_Art As String
        Dim ImeArt As String
        Dim Kolic As Decimal
        Dim Cena As Decimal
    End Structure
#Region "RECOVERY"
    ''' <summary>
    ''' If scanned items exist, recovery proceeds only after the user confirms deletion (default
    ''' No); with no items it runs directly.
    ''' </summary>
    Private Sub ProbajRecover()
        If pnlStavki.ImaStavki Then If Not DaliDaBrise(False) Then Exit Sub
        pnlStavki.RecoverProbaj()
    End Sub
#End Region
#Region "sifra_dok panelite komuniciraat samo prek frmGlavna"
    Public ReadOnly Property Sifra_Dok() As String
        Get
            Return pnlIzborNarac.Sifra_Dok
        End Get
    End Property
#End Region
#Region "Proverki"
    Private Enum VidGreskaProverkaDok
        NemaGreska = 0
        NemaTipDok = 1
        NemaKomint = 2
        Greska = 3
    End Enum
    ''' <summary>
    ''' Finds articles scanned beyond the document quantity and offers them for return. Each such
    ''' row copies the matching scanned row's details with quantity document minus scanned, so
    ''' document 5 and scanned 7 gives -2. If any rows result, frmDokPovrat is shown, and True plus
    ''' its TabelaPovrat come back only when the user keeps articles to return.
    ''' </summary>
    Private Shared Function ProveriImaArtZaPovrat(ByVal tblSporedba As Data.DataTable, ByVal tblSkenirano As Data.DataTable, ByRef tblArtPovrat As Data.DataTable) As Boolean
        Dim row, row1 As Data.DataRow
        Dim wk1, wk2 As Decimal
        Dim vr As Boolean
        ' Rows.Add below fills these columns by position, so the column order here must match the
        ' value order there.
        Dim tblArtPovratTekst As New Data.DataTable
        Dim col As Data.DataColumn = New Data.DataColumn("Br", System.Type.GetType("System.Int16"))
        tblArtPovratTekst.Columns.Add(col)
        col = New Data.DataColumn("Nom", System.Type.GetType("System.String"))
        tblArtPovratTekst.Columns.Add(col)
        col = New Data.DataColumn("Sifra_Art", System.Type.GetType("System.String"))
        tblArtPovratTekst.Columns.Add(col)
        col = New Data.DataColumn("ImeArt", System.Type.GetType("System.String"))
        tblArtPovratTekst.Columns.Add(col)
        col = New Data.DataColumn("EdMera", System.Type.GetType("System.String"))
        tblArtPovratTekst.Columns.Add(col)
        col = New Data.DataColumn("Kolic", System.Type.GetType("System.Decimal"))
        tblArtPovratTekst.Columns.Add(col)
        col = New Data.DataColumn("ImaKomerc", System.Type.GetType("System.Int32"))
        tblArtPovratTekst.Columns.Add(col)
        col = New Data.DataColumn("Uces", System.Type.GetType("System.Decimal"))
        tblArtPovratTekst.Columns.Add(col)
        col = New Data.DataColumn("DokCena", System.Type.GetType("System.Decimal"))
        tblArtPovratTekst.Columns.Add(col)
        col = New Data.DataColumn("MagCena", System.Type.GetType("System.Decimal"))
        tblArtPovratTekst.Columns.Add(col)
        col = New Data.DataColumn("ProcOsn", System.Type.GetType("System.Decimal"))
        tblArtPovratTekst.Columns.Add(col)
        col = New Data.DataColumn("Sifra_Tar", System.Type.GetType("System.String"))
        tblArtPovratTekst.Columns.Add(col)
        Dim st As String
        Dim bProd As Boolean
        Dim IstaKi As Integer = -1
        Dim i, j As Int32
        For j = 0 To tblSporedba.Rows.Count - 1

            row = tblSporedba.Rows.Item(j)
            wk1 = ObjVoDec(row("Kolic_PoDok"))
            wk2 = ObjVoDec(row("Kolic_PoScan"))
            st = (ObjVoStr(row("Sifra_Art"))).Trim
            ' Only over-scanned rows are candidates; rows with equal or lower scanned quantity are
            ' skipped.
            If wk2 > wk1 Then
                bProd = True
                For i = 0 To tblSkenirano.Rows.Count - 1
                    row1 = tblSkenirano.Rows.Item(i)
                    If (ObjVoStr(row1("Sifra_Art")).Trim = st) Then
                        'Tuka ja barame stavkata so sifra_art od dokumentot.                      
                        Dim wEdMera As String = ObjVoStr(row1("EdMera")).Trim
                        ' For a unit starting with kg and ImaKomerc below 1, the row is dropped
                        ' when the excess exceeds 1. With document 5, scanned 5.5 stays (4.5 is
                        ' not above 5), while scanned 7 is dropped (6 > 5).
                        If wEdMera.Length >= 2 Then
                            If wEdMera.StartsWith("kg") Then
                                If ObjVoDec(row1("ImaKomerc")) < Decimal.One Then
                                    If wk2 - Decimal.One > wk1 Then bProd = False
                                End If
                            End If
                        End If
                        Exit For
                    End If
                Next
                If bProd Then
                    ' IstaKi starts at -1, so the first row is numbered 0, and IstaKi > -1 below
                    ' means at least one row was added.
                    IstaKi += 1
                    tblArtPovratTekst.Rows.Add(IstaKi.ToString, "", st, row1("ImeArt"), row1("EdMera"), (wk1 - wk2).ToString, row1("ImaKomerc"), _
                    row1("Uces"), row1("DokCena"), row1("MagCena"), row1("ProcOsn"), row1("Sifra_Tar"))
                End If
            End If
        Next

        If IstaKi > -1 Then
            Dim frmPovrat As frmDokPovrat = New frmDokPovrat("k-art-vrati", tblArtPovratTekst)
            frmPovrat.ShowDialog()
            If frmPovrat.ImaArtZaPovrat Then
                tblArtPovrat = frmPovrat.TabelaPovrat
                vr = True
            Else
                vr = False
            End If
            ' TabelaPovrat is read before Dispose; when False is returned, the ByRef table is left
            ' unchanged.
            frmPovrat.Dispose()
        Else
            vr = False
        End If
        Return vr
    End Function
#End Region
End Class
