' Drives a step-by-step workflow on a handheld device: choosing an order, viewing its lines,
' scanning items, building an invoice and comparing it with the order, each step being a panel on
' TabCel. Panels raise BaraIzlez with an IzlezniStatusi value, and the matching handler moves
' TabCel to the neighbouring index. Entering tabs 3 and 4 rebuilds the invoice and the comparison
' from the scanned and order tables. Confirming on the comparison step hands all step data to
' RutPotvrdiDok.PotvrdiDokCel and, on success, resets every step. The bar code reader and keypad
' are set up in DrugoInic and released in BaraKraj.
Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe

Public Class frmGlavna
    Inherits OpstForm
    Private PorakaAzurLok As JaviPor
    Private PorakaAzurServer As JaviPor
    Private PorakaPec As JaviPor
    ''' <summary>
    ''' Set once from the "SkrijMinimize" configuration field: only a trimmed value of "D" turns it
    ''' on and hides the minimize box.
    ''' </summary>
    Public Shared SkrijMinimize As Boolean = False
    Private WithEvents pnlIzborNarac As pnlIzborNar
    Private WithEvents pnlNaracki As pnlNar
    Private WithEvents pnlStavki As pnlArtStav
    Private WithEvents pnlFakt As pnlFaktura
    Private WithEvents pnlSpor As pnlSporedba
    Private WithEvents pnlPrePec As pnlPrePec
    Private WithEvents pnlPrati As pnlPratiBrisi
    Private WithEvents pnlVerzija As pnlVer
    ''' <summary>
    ''' Default copy counts for the packing list and the invoice, read from configuration and handed
    ''' to the comparison panel through StaviKopii.
    ''' </summary>
    Private Shared DefKopiiPlista As Integer
    Private Shared DefKopiiFakt As Integer
    ''' <summary>
    ''' The document code being worked on; it is cleared by OdPocetok, passed to the confirmation
    ''' routine and exposed through RabotamSoSifraDok.
    ''' </summary>
    Private bRabotamSoSifraDok As String = ""
    Public WithEvents MojBarKodLok As IfcBarKodUnv  'Javni samo da se vidi u Common kodot
    ''' <summary>
    ''' Created only on a SymbolMC70 device, and it stays Nothing when construction fails, so
    ''' BaraKraj checks it before disposing.
    ''' </summary>
    Public Shared SymbKeyPad As Symbol.Keyboard.KeyPad
    Public Shared KadeDokVoGlavnaBaza As KadeDokVoGlavnaBazaMozni
    Public Shared DefTar, DefArt As String
    Public Shared DefPOsn As Decimal
    ''' <summary>
    ''' Codes the panels report through BaraIzlez; this form acts on Nazad, Napred, Kraj and
    ''' Potvrda, and SrediEscape also compares tab indices against their numeric values (Napred 0,
    ''' Nazad 1, Potvrda 2).
    ''' </summary>
    Public Enum IzlezniStatusi
        Napred = 0
        Nazad
        Potvrda
        PotvrdaPecati
        PotvrdaPecatiRazdr
        Ponisti
        Brisi
        Kraj
        Izmeni
        OdiNaAmbal
        Nisto
        PotvrdaINeg
        PotvrdaFiskalen
        PotvrdaPecSamoUpl
    End Enum
    ''' <summary>
    ''' Chosen in DrugoInic from "NarIliDokr": "nar" in any letter case gives Naracki, and any other
    ''' value gives Dokr.
    ''' </summary>
    Public Enum KadeDokVoGlavnaBazaMozni
        Dokr = 0
        Naracki
    End Enum
    Private Structure SifraZalihaCena
        Dim Sifra_Art As String
        Dim ImeArt As String
        Dim Kolic As Decimal
        Dim Cena As Decimal
    End Structure
    Private Enum VidGreskaProverkaDok
        NemaGreska = 0
        NemaTipDok
        NemaKomint
        Greska
    End Enum
    Private bProvZalMozeSite As String = ""
    Public Sub New(ByVal Naslov As String)
        MyBase.New(Naslov)

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        DrugoInic()
    End Sub

    ''' <summary>
    ''' Order matters here: pnlIzborNarac must exist before pnlPratiBrisi, because that constructor
    ''' receives OnlineReuse, which reads pnlIzborNarac. SrediFokus and the BaraIzlez handlers treat
    ''' the first five panels added here as tabs 0 to 4.
    ''' </summary>
    Private Sub DrugoInic()
        ' Only warns; initialisation continues anyway.
        If TekovnaOrgEd = "" Then MsgBox("Nema tekovna org.edinica")
        If BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("SkrijMinimize").Trim = "D" Then
            SkrijMinimize = True
            Me.MinimizeBox = False
        End If

        DefKopiiPlista = Konv.TxtVoInt(BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("def_kopii_plista"))
        DefKopiiFakt = Konv.TxtVoInt(BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("def_kopii_fakt"))
        DefPOsn = Konv.TxtVoDec(BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("def_posn"))
        DefTar = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("def_tar")
        DefArt = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("def_art")
        Dim ts As String = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("NarIliDokr").ToUpper
        If ts = "NAR" Then
            KadeDokVoGlavnaBaza = KadeDokVoGlavnaBazaMozni.Naracki
        Else
            KadeDokVoGlavnaBaza = KadeDokVoGlavnaBazaMozni.Dokr
        End If

        ' MojBarKodLok refers to the same reader object, so its WithEvents Handles clause receives
        ' ProcitanKodArtikl.
        MojBarKod = Nothing 'Za pri povik na formata
        MojBarKod = New IfcBarKodUnv(Me) 'Odma se kreira i se trieba zatvora pred napukanje progr
        MojBarKodLok = MojBarKod

        pnlIzborNarac = New pnlIzborNar(Me)
        DodajPanel(pnlIzborNarac, "k-krt-poc")
        pnlNaracki = New pnlNar(Me)
        DodajPanel(pnlNaracki, "k-krt-nar")
        pnlNaracki.StaviOpis("k-krt-nar")
        pnlStavki = New pnlArtStav(Me)
        DodajPanel(pnlStavki, "k-krt-scan")
        pnlFakt = New pnlFaktura(Me)
        DodajPanel(pnlFakt, "k-krt-faktura")
        pnlFakt.StaviOpis("k-krt-faktura")
        pnlSpor = New pnlSporedba(Me)
        DodajPanel(pnlSpor, "k-krt-sporedba")
        pnlSpor.StaviOpis("k-krt-sporedba")
        pnlSpor.StaviKopii(DefKopiiFakt, DefKopiiPlista)
        pnlPrati = New pnlPratiBrisi(Me, OnlineReuse)
        DodajPanel(pnlPrati, "k-brisi")
        pnlVerzija = New pnlVer(Me)
        DodajPanel(pnlVerzija, "k-i-tek-ver")

        ' Three message objects, one each for local database update, server update and printing,
        ' all passed to PotvrdiDokCel.
        PorakaAzurLok = New JaviPor(JaviPor.OpasNivo.AzurLokalnaBaza, Me, JaviPor.JaviDodOpc.Nisto)
        PorakaAzurServer = New JaviPor(JaviPor.OpasNivo.AzurNaServer, Me, JaviPor.JaviDodOpc.Nisto)
        PorakaPec = New JaviPor(JaviPor.OpasNivo.Pecatenje, Me, JaviPor.JaviDodOpc.Nisto)

        ' Failures are only reported: a failed constructor leaves SymbKeyPad Nothing, the handler
        ' is skipped, and the form still opens.
        If KojUred = KoiUredi.SymbolMC70 Then
            Try
                SymbKeyPad = New Symbol.Keyboard.KeyPad()
            Catch ex As Exception
                MessageBox.Show("Keyboard support not available")
            End Try
            If SymbKeyPad IsNot Nothing Then
                Try
                    AddHandler SymbKeyPad.KeyStateNotify, AddressOf SymbKeyPad_KeyStateNotify
                Catch ex As Exception
                    MessageBox.Show("Keyboard events not available")
                End Try
            End If
        End If
        pnlIzborNarac.Focus()
        pnlIzborNarac.FokusPrv()
    End Sub
    ''' <summary>
    ''' Returns to a blank first step: resets the step panels, forgets the document code and selects
    ''' tab 0.
    ''' </summary>
    Public Sub OdPocetok()
        BrisiTabovi()
        bRabotamSoSifraDok = ""
        TabCel.SelectedIndex = 0
        pnlIzborNarac.FokusPrv()
    End Sub
    ''' <summary>
    ''' Kraj closes the form, which goes through frmGlavna_Closing and can still be cancelled by the
    ''' exit question.
    ''' </summary>
    Private Sub pnlIzborNarac_BaraIzlez(ByVal IzlStatus As IzlezniStatusi) Handles pnlIzborNarac.BaraIzlez
        If IzlStatus = IzlezniStatusi.Nazad Then
            TabCel.SelectedIndex = 0
        ElseIf IzlStatus = IzlezniStatusi.Napred Then
            TabCel.SelectedIndex = 1
        ElseIf IzlStatus = IzlezniStatusi.Kraj Then
            Me.Close()
        End If
    End Sub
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
    ''' The comparison step is the last one: Napred is not handled here, and Potvrda runs the whole
    ''' document confirmation.
    ''' </summary>
    Private Sub pnlSpor_BaraIzlez(ByVal IzlStatus As IzlezniStatusi) Handles pnlSpor.BaraIzlez
        If IzlStatus = IzlezniStatusi.Nazad Then
            TabCel.SelectedIndex = 3
        ElseIf IzlStatus = IzlezniStatusi.Potvrda Then
            PotvrdiDokCel()
        End If
    End Sub
    Public Sub NapolniNar(ByVal wStavkiNar() As BazaNaracki.StavkiNar)
        pnlNaracki.NapolniTabela(wStavkiNar)
    End Sub
    ''' <summary>
    ''' Builds the invoice table from the scanned items and writes its description to the invoice
    ''' panel's own label.
    ''' </summary>
    Private Sub NapolniFakt()
        pnlFakt.NapolniTabela(pnlStavki.TabStavki, pnlFakt.lblOpis)
    End Sub
    ''' <summary>
    ''' The invoice is rebuilt first so that comparing the order table with the invoice table uses
    ''' the latest scans; the description goes to the comparison label.
    ''' </summary>
    Public Sub NapolniRazl()
        pnlFakt.NapolniTabela(pnlStavki.TabStavki, pnlSpor.lblOpis)
        pnlSpor.NapolniTabela(pnlNaracki.TabNar, pnlFakt.TabFakt)
    End Sub

    Private Sub PocniNovDok(ByVal DaliPolniOdPrioritetnaLista As Boolean)
        TabCel.SelectedIndex = 0
        OdnovoDok(DaliPolniOdPrioritetnaLista)
    End Sub
    Private Sub OdnovoDok(ByVal DaliPolniOdPrioritetnaLista As Boolean)
        pnlStavki.OdnovoDok(DaliPolniOdPrioritetnaLista)
        pnlStavki.SiteReadOnly(False)
    End Sub
    ''' <summary>
    ''' Restarts at tab 0 and passes True through to the scan panel's OdnovoDok.
    ''' </summary>
    Private Sub PonistiTekDok()
        PocniNovDok(True)
    End Sub
    ''' <summary>
    ''' Asks the cancel-changes question when PonistiIzmena is True and the delete question
    ''' otherwise, passing DaNe.Ne, and returns True only on a yes.
    ''' </summary>
    Private Function DaliDaBrise(ByVal PonistiIzmena As Boolean) As Boolean
        Dim DaliDaBriseLok As Boolean = False
        If PonistiIzmena Then
            If Msg.Pras("k-da-se-ponistat-izm", DaNe.Ne) Then
                DaliDaBriseLok = True
            End If
        Else
            If Msg.Pras("k-da-se-izbrise", DaNe.Ne) Then
                DaliDaBriseLok = True
            End If
        End If

        Return DaliDaBriseLok
    End Function
    Private Sub ProbajBrisenje()
    End Sub
    ''' <summary>
    ''' Scanned codes are forwarded only while the scan step (tab 2) is shown; reads on any other
    ''' tab are dropped.
    ''' </summary>
    Private Sub MojBarKod_ProcitanKodArtikl(ByVal BarKodot As String) Handles MojBarKodLok.ProcitanKodArtikl
        If TabCel.SelectedIndex = 2 Then
            pnlStavki.ProcitanKodArt(BarKodot)
        End If
    End Sub
    Private Sub frmGlavna_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If BaraKraj() Then
        Else
            e.Cancel = True
        End If
    End Sub
    ''' <summary>
    ''' The reader and keypad are released only after the user confirms; on No nothing is released,
    ''' so a cancelled close leaves both working.
    ''' </summary>
    Private Function BaraKraj() As Boolean
        If Msg.Pras("k-izlez-od-progr", DaNe.Ne, True) = True Then
            If MojBarKod IsNot Nothing Then MojBarKod.ZavrsiBarKodCitac()
            If SymbKeyPad IsNot Nothing Then SymbKeyPad.Dispose()
            Return True
        Else Return False
        End If
    End Function
    ''' <summary>
    ''' Tabs 3 and 4 are refilled on every entry, so the invoice and the comparison reflect scans
    ''' made since the last visit, before focus is set.
    ''' </summary>
    Private Sub frmGlavna_IzbranPanel(ByVal KojPanel As Integer) Handles Me.IzbranPanel
        If KojPanel = 3 Then
            NapolniFakt()
        ElseIf KojPanel = 4 Then
            NapolniRazl()
        End If
        SrediFokus(KojPanel)
    End Sub
    Private Sub TabCel_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabCel.GotFocus
        SrediFokus(TabCel.SelectedIndex)
    End Sub
    ''' <summary>
    ''' Indices outside 0 to 4 leave focus unchanged.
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
        End If
    End Sub
    ''' <summary>
    ''' With no invoice lines, the user is told and sent to tab 0 with the other steps untouched.
    ''' Otherwise all step data goes to RutPotvrdiDok.PotvrdiDokCel: success resets the workflow
    ''' through OdPocetok, and failure keeps the user on the comparison step.
    ''' </summary>
    Private Sub PotvrdiDokCel()
        If pnlFakt.ImaFaktStav = False Then
            Msg.Kazi("k-nema-stavki-faktura", "", False)
            TabCel.SelectedIndex = 0
            pnlIzborNarac.FokusPrv()
        Else
            ' Saved before the call and put back afterwards on both outcomes.
            Dim SpasiOpis As String = pnlSpor.lblOpis.Text
            Dim DaliUspeal As Boolean = RutPotvrdiDok.PotvrdiDokCel(pnlIzborNarac.OnlineDoc, pnlFakt.TabFakt, pnlStavki.TabStavki, pnlIzborNarac.SitePolinjaNar, PorakaAzurLok, PorakaAzurServer, PorakaPec, pnlSpor.BrKopiiFak, pnlSpor.BrKopiiPakL, pnlIzborNarac.Prevoznik, bRabotamSoSifraDok, pnlSpor.lblOpis, OnlineReuse, OptimArt, pnlSpor.OpisDok)
            If DaliUspeal = True Then
                OdPocetok()
            Else
                pnlSpor.FokusPrv()
            End If
            pnlSpor.lblOpis.Text = SpasiOpis 'Inaku Vista Skin go Brise opisot
        End If
    End Sub
    ''' <summary>
    ''' Resets the five workflow panels; pnlPrati and pnlVerzija are not reset here.
    ''' </summary>
    Public Sub BrisiTabovi()
        pnlIzborNarac.OdPocetok()
        pnlNaracki.OdPocetok()
        pnlStavki.OdPocetok() 'isto i ja sifra ili naracka
        pnlFakt.OdPocetok() 'za da ja izbrisem dali ima nar ili ne
        pnlSpor.OdPocetok()
    End Sub
    Public ReadOnly Property ImaNestoSkenirano() As Boolean
        Get
            Return pnlStavki.ImaPakListaStav
        End Get
    End Property
    Public ReadOnly Property TabelaNar() As DataTable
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
    ''' When bit 128 (1 &lt;&lt; 7) of KeyState is set, pending messages are processed and that bit
    ''' is cleared with SetKeyState(1, 128, False) before SrediEscape acts on the current tab.
    ''' </summary>
    Private Sub SymbKeyPad_KeyStateNotify(ByVal sender As Object, ByVal e As Symbol.Keyboard.KeyboardEventArgs)
        Dim EscIzbran As Integer = 128
        If ((e.KeyState And EscIzbran) <> 0) Then
            Dim KodEsc As Integer = 1
            Dim Esc As Integer = CInt(DirectCast(1, Integer) << 7)
            System.Windows.Forms.Application.DoEvents()
            SymbKeyPad.SetKeyState(KodEsc, CInt(Esc), False)
            SrediEscape()
        End If
    End Sub
    ''' <summary>
    ''' The tab index is compared with IzlezniStatusi values. On tab 1 (equal to Nazad) it goes back
    ''' to tab 0 through the order panel's handler; tab 0 (Napred), tab 2 (Potvrda) and every other
    ''' tab do nothing.
    ''' </summary>
    Private Sub SrediEscape()
        If TabCel.SelectedIndex = frmGlavna.IzlezniStatusi.Napred Then

        ElseIf TabCel.SelectedIndex = frmGlavna.IzlezniStatusi.Nazad Then
            pnlNaracki_BaraIzlez(IzlezniStatusi.Nazad)
        ElseIf TabCel.SelectedIndex = frmGlavna.IzlezniStatusi.Potvrda Then
        End If
    End Sub
    Public Property RabotamSoSifraDok() As String
        Get
            Return bRabotamSoSifraDok
        End Get
        Set(ByVal Value As String)
            bRabotamSoSifraDok = Value
        End Set
    End Property
    ''' <summary>
    ''' These online flags are read from pnlIzborNarac each time they are requested.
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
    Public ReadOnly Property OptimArt() As Boolean
        Get
            Return pnlIzborNarac.OptimBarArt
        End Get
    End Property
    ''' <summary>
    ''' Sifra_Dob and ImeDob are kept on pnlIzborNarac; this form only passes reads and writes
    ''' through.
    ''' </summary>
    Public Property Sifra_Dob() As String
        Get
            Return pnlIzborNarac.Sifra_Dob
        End Get
        Set(ByVal value As String)
            pnlIzborNarac.Sifra_Dob = value
        End Set

    End Property
    Public Property ImeDob() As String
        Get
            Return pnlIzborNarac.ImeDob
        End Get
        Set(ByVal value As String)
            pnlIzborNarac.ImeDob = value
        End Set

    End Property
End Class
