''' <summary>
''' Panel for picking the current OE code, a document code and a partner, setting four on-line
''' options, and loading either a Naracka or a document through a modal dialog. DrugoInic builds all
''' controls in code, stacking each one below the previous one. The loaded data goes to the host
''' form through NapolniNar or NapolniDok, and the panel raises BaraIzlez so the host decides where
''' to go next. The flags bImaNaracka and bImaDok record which kind of data is loaded; every load,
''' clear and restart resets both flags before anything else. PrethodnaKontrola and SlednaKontrola
''' override the base focus chain for keyboard navigation.
''' </summary>
Public Class pnlIzborNar
    Inherits OpstPanel

    Private Enum NapredNazad
        Napred
        Nazad
    End Enum

    Private Enum KoiSkoknaOd
        Nekade
        BrzArt
        Kolic
        Pakuv
        Rabat
    End Enum

    Private PorakaAzurLok As JaviPor
    Private PorakaAzurServer As JaviPor
    Private PorakaPec As JaviPor

    Private bIzlezenStatus As frmGlavna.IzlezniStatusi

    Private bVoForma As frmGlavna


    ''' <summary>
    ''' Comma-separated list read once, when the panel is constructed; txtSifraDok_Validated trims
    ''' each entry before comparing, so a config value of "10, 20" accepts "20".
    ''' </summary>
    Private wDozvNarZaRabv As String() = Konv.ObjVoStr(BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("SifNarDozvZaRab")).Split(",")

    Private wPraznoSifraDok As String = Konv.ObjVoStr(BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("PraznoSifraDok")).Trim

    Private wDozvoliSifraDok As String = Konv.ObjVoStr(BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("DozvoliSifraDok").Trim)

    ''' <summary>
    ''' One-shot flag: while it is True, the next call to PrethodnaKontrola or SlednaKontrola clears
    ''' it and returns Nothing without moving focus.
    ''' </summary>
    Private bStopSledna As Boolean = False

    ''' <summary>
    ''' The host form handles this event; the status says where to go: OdiNaKomint after a load,
    ''' Napred, Kraj or Recover.
    ''' </summary>
    Public Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)

    Public Sub New(ByVal VoForma As frmGlavna)
        Debug.Assert((VoForma IsNot Nothing), "VoForma e Nothing")
        InitializeComponent()
        ' Must be assigned before DrugoInic, because txtKomint and txtPrevoznik are built with
        ' this form reference.
        bVoForma = VoForma
        DrugoInic()
    End Sub

    Private Sub DrugoInic()

        txtTekOE = New OpstParLblTxt(Me, 80, 5, 40, "k-krt-org-ed")
        ' Both branches prefill the same option value; the "DaliPovekeOE" setting only decides
        ' whether the operator may edit it.
        If BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("DaliPovekeOE").Trim = "D" Then
            txtTekOE.Enabled = True
            txtTekOE.Text = BazaKonfigCE.TekOpcii.Sifra_OE_Pak
        Else
            txtTekOE.Enabled = False
            txtTekOE.Text = BazaKonfigCE.TekOpcii.Sifra_OE_Pak
        End If

        cmdRecover = New OpstButtonLok(Me, 172, 2, 59, 23, "k-recover")

        txtKomint = New OpstBrzKom(Me, bVoForma, 80, txtTekOE.lblPole.Bottom + 2, 60, "k-komint", Nothing, Nothing)

        ' Layout cursor: each check box is placed at the Bottom of the one before it, so inserting
        ' or removing one shifts everything below it.
        Dim wY As Integer = txtKomint.Bottom + 10
        Dim wX As Integer = 1

        If (DaliResize = "D") Then
            wY = wY - 20 'se kratkovremeno za da stane
        End If

        chkOnLineArt = New CheckBox
        With chkOnLineArt

            .Location = New Point(wX, wY)
            .Text = ResNasi.Daj("online-art")
            .Checked = True

            ' The other three check boxes reuse this font object, so all four share the size-11
            ' look.
            Dim f As New Font(.Font.Name, 11, FontStyle.Regular)
            .Font = f
            .Size = New Size(230, .Height)

        End With
        Me.Controls.Add(chkOnLineArt)
        wY = chkOnLineArt.Bottom

        chkOnLineDoc = New CheckBox
        With chkOnLineDoc

            .Location = New Point(wX, wY)
            .Text = ResNasi.Daj("online-doc")
            .Checked = True

            .Font = chkOnLineArt.Font
            .Size = New Size(230, .Height)

        End With
        Me.Controls.Add(chkOnLineDoc)
        wY = chkOnLineDoc.Bottom

        chkOnLineReuse = New CheckBox
        With chkOnLineReuse

            .Location = New Point(wX, wY)
            .Text = ResNasi.Daj("online-reuse")
            .Checked = True

            .Font = chkOnLineArt.Font
            .Size = New Size(230, .Height)

        End With
        Me.Controls.Add(chkOnLineReuse)
        wY = chkOnLineReuse.Bottom

        chkOptimArt = New CheckBox
        With chkOptimArt

            .Location = New Point(wX, wY)
            .Text = ResNasi.Daj("optim-bar-art")
            .Checked = True

            .Font = chkOnLineArt.Font
            .Size = New Size(230, .Height)

        End With
        Me.Controls.Add(chkOptimArt)

        txtPrevoznik = New OpstBrzPrev(Me, bVoForma, 80, 45, 50, "k-prevoznik")
        txtPrevoznik.Vidliv(False)

        ' Placed on the same row as txtTekOE, 3 pixels to its right.
        txtSifraDok = New OpstParLblTxt(Me, txtTekOE.Location.X + txtTekOE.Width + 3, txtTekOE.Location.Y, 35, "k-sif-dok")

        If wDozvoliSifraDok = "D" Then
            txtSifraDok.Vidliv(True)
            txtSifraDok.Text = BazaKonfigCE.TekOpcii.Sifra_Nar_Vo_Nar.ToString
            ' With PraznoSifraDok set to "D", the field starts empty instead of showing the stored
            ' code.
            If wPraznoSifraDok = "D" Then
                txtSifraDok.Text = ""
            End If
        Else
            txtSifraDok.Vidliv(False)
        End If


        cmdBrisiDok = New OpstButtonLok(Me, 8, chkOptimArt.Bottom + 10, 122, 35, "k-cmd-brisi")
        cmdBrisiDok.BackColor = Color.LightPink

        cmdIzlez = New OpstButtonLok(Me, cmdBrisiDok.Right + 1, cmdBrisiDok.Top, 100, 35, "k-izlez")
        cmdIzlez.BackColor = Color.Red

        cmdZemiNaracka = New OpstButtonLok(Me, 8, cmdBrisiDok.Bottom + 10, cmdBrisiDok.Width, cmdBrisiDok.Height, "k-prevz-nar")
        cmdZemiNaracka.BackColor = Color.LightGreen

        Dim wDaliZemiDok As String
        wDaliZemiDok = BazaKonfigCE.ZemiNekoePolePoImeAkoGoIma("dali_zemi_dok")
        ' cmdZemiDok is created only when dali_zemi_dok is "D"; otherwise it stays Nothing, which
        ' PrethodnaKontrola has to allow for.
        If wDaliZemiDok = "D" Then
            cmdZemiDok = New OpstButtonLok(Me, 8, cmdZemiNaracka.Bottom + 10, cmdZemiNaracka.Width, cmdZemiNaracka.Height, "k-prevz-dok")
            cmdZemiDok.BackColor = Color.LightYellow
            ' Moving the top up 5 and cutting the height by 5 lifts the bottom edge by 10. For
            ' example, if cmdZemiNaracka ends at B, the button spans B+5 to B+35 instead of B+10
            ' to B+45.
            cmdZemiDok.Height = cmdZemiDok.Height - 5
            cmdZemiDok.Top = cmdZemiDok.Top - 5
        End If

        cmdNapred = New OpstButtonLok(Me, cmdZemiNaracka.Right + 1, cmdZemiNaracka.Top, cmdIzlez.Width, cmdIzlez.Height, "k-vdesno")

        PorakaAzurLok = New JaviPor(JaviPor.OpasNivo.AzurLokalnaBaza, Me, JaviPor.JaviDodOpc.Nisto)
        PorakaAzurServer = New JaviPor(JaviPor.OpasNivo.AzurNaServer, Me, JaviPor.JaviDodOpc.Nisto)
        PorakaPec = New JaviPor(JaviPor.OpasNivo.Pecatenje, Me, JaviPor.JaviDodOpc.Nisto)

        ' Keeps the document-code field drawn above any other control that shares the top row.
        txtSifraDok.BringToFront()

        ProveriIskluciSHK()

    End Sub

    ''' <summary>
    ''' Resets the partner, both load flags and the shared modPrv.TekKomint for a new pass; the
    ''' document code follows the same prefill-then-blank rule as in DrugoInic.
    ''' </summary>
    Public Sub OdPocetok()
        txtSifraDok.Text = BazaKonfigCE.TekOpcii.Sifra_Nar_Vo_Nar.ToString

        txtKomint.Text = ""

        txtKomint.OpisPole = ""
        modPrv.TekKomint = ""
        txtKomint.PriemPoNar = ""

        bImaNaracka = False
        bImaDok = False

        If wPraznoSifraDok = "D" Then
            txtSifraDok.Text = ""
        End If
    End Sub


    ''' <summary>
    ''' Backward focus chain. Returning Nothing means this panel did not move the focus, either
    ''' because the control is not in the chain or because the device is SymbolMC70.
    ''' </summary>
    Public Overrides Function PrethodnaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Dim wSledna As Control = Nothing
        Dim wSitqOpis As String

        If bStopSledna Then
            bStopSledna = False
            Return Nothing 'ne odi na sledno
        End If

        If KojUred = KoiUredi.SymbolMC70 Then
            Return Nothing
        End If

        If Kontrola Is txtPrevoznik Then
            wSledna = cmdNapred
        ElseIf Kontrola Is cmdZemiNaracka Then
            wSledna = cmdZemiDok
        ElseIf Kontrola Is cmdZemiDok Then
            wSledna = cmdNapred
        ElseIf Kontrola Is cmdNapred Then
            wSledna = cmdZemiNaracka
        Else
            wSledna = Nothing
            Return Nothing
        End If

        ' The guard covers cmdZemiDok being Nothing when dali_zemi_dok is off; in that case the
        ' method returns Nothing.
        If wSledna IsNot Nothing Then
            wSledna.Focus()
        End If

        Return wSledna 'ja zema

    End Function

    ''' <summary>
    ''' The two check boxes stay Checked when disabled, so OnlineArt and OnlineDoc keep returning
    ''' True while DozvNerazreseni is "N".
    ''' </summary>
    Private Sub ProveriIskluciSHK()

        If DozvNerazreseni = "N" Then
            chkOnLineArt.Enabled = False
            chkOnLineDoc.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Forward chain: txtTekOE to txtPrevoznik to cmdZemiNaracka to cmdNapred, and txtKomint to
    ''' cmdNapred. Any other control returns Nothing.
    ''' </summary>
    Public Overrides Function SlednaKontrola(ByVal Kontrola As System.Windows.Forms.Control) As System.Windows.Forms.Control
        Dim wSledna As Control
        Dim wSitqOpis As String

        If bStopSledna Then
            bStopSledna = False
            Return Nothing 'ne odi na sledno
        End If

        If KojUred = KoiUredi.SymbolMC70 Then
            Return Nothing
        End If

        wSledna = Nothing

        If Kontrola Is txtTekOE Then
            wSledna = txtPrevoznik
        ElseIf Kontrola Is txtPrevoznik Then
            wSledna = cmdZemiNaracka
        ElseIf Kontrola Is cmdZemiNaracka Then
            wSledna = cmdNapred
        ElseIf Kontrola Is txtKomint Then
            wSledna = cmdNapred
        Else
            wSledna = Nothing
            Return Nothing
        End If

        ' Every branch that reaches this point has assigned a control that DrugoInic always
        ' creates, so wSledna is not Nothing here.
        wSledna.Focus()

        Return wSledna

    End Function

    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property


    Private Sub cmdZemiNaracka_Kliknat() Handles cmdZemiNaracka.Kliknat

        ' Disabled while the modal dialog runs so that a repeated Kliknat cannot open a second
        ' dialog; it is re-enabled at the end on every path.
        cmdZemiNaracka.Enabled = False

        If bVoForma.ImaNestoSkenirano Then
            ' The confirmation defaults to DaNe.Ne. If the operator declines, the already scanned
            ' tabs are kept, but the load still goes ahead.
            If Msg.Pras("k-da-se-ponistat-mer1", "k-da-se-ponistat-mer2", DaNe.Ne) Then
                bVoForma.BrisiTabovi()
            End If
        End If

        ' Cleared before the dialog opens, so a cancelled dialog leaves neither flag set.
        bImaNaracka = False
        bImaDok = False


        Dim b As New frmOeNarBr("k-izbor-naracka", bVoForma.OnlineReuse)

        b.ShowDialog()

        If b.ImaNaracka Then
            bImaNaracka = True
            bStavkiNar = b.StavkiNarSite
            bSitePolinjaNar = b.SitePolinjaNar

            ' The host receives the loaded items first. The partner code and name are then written
            ' into txtKomint through Sifra_Dob and ImeDob before the host is told to move on.
            bVoForma.NapolniNar(bStavkiNar)

            Sifra_Dob = bSitePolinjaNar.Sifra_Kup
            ImeDob = bSitePolinjaNar.ImeKup


            ' Raised while the dialog is still open; it is closed and disposed only after the host
            ' has handled the event.
            RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.OdiNaKomint)
        End If

        b.Close()
        b.Dispose()

        cmdZemiNaracka.Enabled = True
    End Sub

    ''' <summary>
    ''' Same sequence as cmdZemiNaracka_Kliknat, but it uses frmOeDokBr and fills the Dok fields and
    ''' the ImaDok flag.
    ''' </summary>
    Private Sub cmdZemiDok_Kliknat() Handles cmdZemiDok.Kliknat

        cmdZemiDok.Enabled = False

        If bVoForma.ImaNestoSkenirano Then
            If Msg.Pras("k-da-se-ponistat-mer1", "k-da-se-ponistat-mer2", DaNe.Ne) Then
                bVoForma.BrisiTabovi()
            End If
        End If

        bImaNaracka = False
        bImaDok = False


        Dim b As New frmOeDokBr("k-izbor-dok", bVoForma.OnlineReuse)

        b.ShowDialog()

        If b.ImaDok Then
            bImaDok = True
            bStavkiDok = b.StavkiDokSite
            bSitePolinjaDok = b.SitePolinjaDok

            bVoForma.NapolniDok(bStavkiDok)
            Sifra_Dob = bSitePolinjaDok.Sifra_Kup
            ImeDob = bSitePolinjaDok.ImeKup
            RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.OdiNaKomint)
        End If

        b.Close()
        b.Dispose()

        cmdZemiDok.Enabled = True
    End Sub

    ''' <summary>
    ''' Keeps the last loaded items even after the flags are cleared, so callers should check
    ''' ImaNaracka before they use StavkiNarSite.
    ''' </summary>
    Private bStavkiNar() As BazaNaracki.StavkiNar

    Public ReadOnly Property StavkiNarSite() As BazaNaracki.StavkiNar()
        Get
            Return bStavkiNar
        End Get
    End Property

    Private bSitePolinjaNar As BazaNaracki.NarackaPolinja

    Public ReadOnly Property SitePolinjaNar() As BazaNaracki.NarackaPolinja
        Get
            Return bSitePolinjaNar
        End Get
    End Property

    ''' <summary>
    ''' No public accessor exists; these items reach the host only through NapolniDok.
    ''' </summary>
    Private bStavkiDok() As BazaDokr.ZaStavr

    Private bSitePolinjaDok As BazaDokr.DokrPolinja

    Public ReadOnly Property SitePolinjaDok() As BazaDokr.DokrPolinja
        Get
            Return bSitePolinjaDok
        End Get
    End Property

    Public Sub SiteReadOnly(ByVal DaliReadOnly As Boolean)
    End Sub

    ''' <summary>
    ''' The first focus goes to the document code when that field is shown, and to the partner field
    ''' otherwise.
    ''' </summary>
    Public Sub FokusPrv()
        If wDozvoliSifraDok = "D" Then
            txtSifraDok.Focus()
        Else
            txtKomint.Focus()
        End If
    End Sub


    Private bImaNaracka As Boolean

    Public ReadOnly Property ImaNaracka() As Boolean
        Get
            Return bImaNaracka
        End Get
    End Property

    Private bImaDok As Boolean

    Public ReadOnly Property ImaDok() As Boolean
        Get
            Return bImaDok
        End Get
    End Property

    Private Sub cmdNapred_Kliknat() Handles cmdNapred.Kliknat


        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Napred)

    End Sub

    Public ReadOnly Property Prevoznik() As String
        Get
            Return txtPrevoznik.Text
        End Get
    End Property



    Private Sub txtSifraDok_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSifraDok.Validated
        Dim wSegaSifraDok As String = txtSifraDok.Text
        Dim wStoz As String
        Dim wDaliDozvolena As Boolean = False

        ' The value is accepted if it matches any listed code or the current Sifra_Nar_Vo_Nar.
        For Each wStoz In wDozvNarZaRabv
            If wStoz.Trim = wSegaSifraDok.Trim Then
                wDaliDozvolena = True
                System.Windows.Forms.Application.DoEvents()
            End If
        Next

        If wSegaSifraDok.Trim = BazaKonfigCE.TekOpcii.Sifra_Nar_Vo_Nar.ToString.Trim Then
            wDaliDozvolena = True
            System.Windows.Forms.Application.DoEvents()
        End If

        ' For example, with the list "10,20" and a current code of 5, entering 20 stores 20 in the
        ' options and in RabotamSoSifraDok. Entering 30 puts "5" back in the field and shows the
        ' message.
        If wDaliDozvolena Then
            BazaKonfigCE.TekOpcii.Sifra_Nar_Vo_Nar = Konv.ObjVoInt(txtSifraDok.Text.Trim)
            bVoForma.RabotamSoSifraDok = txtSifraDok.Text.Trim
        Else
            txtSifraDok.Text = Konv.ObjVoStr(BazaKonfigCE.TekOpcii.Sifra_Nar_Vo_Nar)
            MsgBox("Invalid Document Type!!")
        End If

    End Sub

    ''' <summary>
    ''' These four properties read the check boxes live; no copy is cached.
    ''' </summary>
    Public ReadOnly Property OnlineArt() As Boolean
        Get
            Return chkOnLineArt.Checked
        End Get
    End Property

    Public ReadOnly Property OnlineDoc() As Boolean
        Get
            Return chkOnLineDoc.Checked
        End Get
    End Property

    Public ReadOnly Property OnlineReUse() As Boolean
        Get
            Return chkOnLineReuse.Checked
        End Get
    End Property

    Public ReadOnly Property OptimBarArt() As Boolean
        Get
            Return chkOptimArt.Checked
        End Get
    End Property

    Private Sub txtKomint_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKomint.GotFocus
        txtKomint.SelectAll()
    End Sub
    Public Sub ProcitanKodKom(ByVal BarKodot As String)
        txtKomint.ProcitanKod(BarKodot)
    End Sub

    Private Sub txtSifraDok_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSifraDok.GotFocus
        txtSifraDok.SelectAll()
    End Sub

    ''' <summary>
    ''' Backed directly by the txtKomint text, so a value set from a loaded Naracka or document
    ''' appears in the field.
    ''' </summary>
    Public Property Sifra_Dob() As String
        Get
            Return txtKomint.Text
        End Get
        Set(ByVal value As String)
            txtKomint.Text = value
        End Set
    End Property

    Public ReadOnly Property Sifra_Dok() As String
        Get
            Return txtSifraDok.Text
        End Get
    End Property


    Public ReadOnly Property Rok_Dobav() As Integer
        Get
            Return txtKomint.Rok_Dobav
        End Get
    End Property


    ''' <summary>
    ''' Stored in txtKomint.OpisPole, the same place that OdPocetok clears.
    ''' </summary>
    Public Property ImeDob() As String
        Get
            Return txtKomint.OpisPole
        End Get
        Set(ByVal value As String)
            txtKomint.OpisPole = value
        End Set
    End Property

    Private Sub cmdBrisiDok_Kliknat() Handles cmdBrisiDok.Kliknat
        cmdBrisiDok.Enabled = False
        ' When the operator confirms, the host form restarts. Otherwise focus returns to the first
        ' input, and both flags are cleared in either case.
        If Msg.Pras("k-da-se-ponistat-mer1", "k-da-se-ponistat-mer2", DaNe.Ne) Then
            bVoForma.OdPocetok()
        Else
            FokusNeutr()
        End If

        bImaNaracka = False
        bImaDok = False
        cmdBrisiDok.Enabled = True
    End Sub

    Private Sub FokusNeutr()
        If wDozvoliSifraDok = "D" Then
            txtSifraDok.Focus()
        Else
            txtKomint.Focus()
        End If
    End Sub

    Private Sub txtKomint_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtKomint.KeyUp
        ' Enter, or a key that Kopce.EnterE accepts, moves focus to cmdNapred; leaving txtKomint
        ' this way lets its Validated handler run.
        If (e.KeyCode) = Keys.Enter OrElse Kopce.EnterE(e.KeyCode) Then
            e.Handled = True
            cmdNapred.Focus()
        End If
    End Sub

    Private Sub txtKomint_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKomint.Validated

        ' When the partner is refused, the field is cleared and refocused, but the steps below
        ' still run with the empty code.
        If ProvDozvKomint = "D" Then
            If Not BazaKomint.DozvKomintVoPeriod(txtKomint.Text.Trim, bVoForma.OnlineReuse) Then
                MsgBox(ResNasi.Daj("zabana-zaper-kup"), MsgBoxStyle.Exclamation, ResNasi.Daj("zabrana"))
                txtKomint.Text = ""
                txtKomint.Focus()
            End If
        End If

        ' Copies the partner code, the Rok_Dobav value and the tax flag into shared state.
        ' Priv_Lice "3" is the only value that sets DaliDDVObvrznik to False.
        bSitePolinjaNar.Sifra_Kup = txtKomint.Text
        TekKomint = txtKomint.Text

        If txtKomint.Priv_Lice = "3" Then
            DaliDDVObvrznik = False
        Else
            DaliDDVObvrznik = True
        End If

        bSitePolinjaNar.Rok = Rok_Dobav

        ' When PriemPoNar is "D", focus goes to cmdZemiNaracka and the description is highlighted
        ' in yellow; otherwise its colour is reset to the panel's background.
        If txtKomint.PriemPoNar = "D" Then
            cmdZemiNaracka.Focus()
            txtKomint.OpisBackColor = System.Drawing.Color.Yellow
        Else
            txtKomint.OpisBackColor = Me.BackColor
        End If


    End Sub

    Private Sub cmdIzlez_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdIzlez.Click
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Kraj)
    End Sub

    Private Sub cmdRecover_Kliknat() Handles cmdRecover.Kliknat
        RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Recover)
    End Sub

    Private Sub txtTekOE_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTekOE.Validated
        ' Written back to the option value that DrugoInic reads to prefill this field.
        BazaKonfigCE.TekOpcii.Sifra_OE_Pak = txtTekOE.Text.Trim
    End Sub

    Private Sub chkOnLineArt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOnLineArt.GotFocus
        ' Keeps TekKomint in step with the partner field whenever focus reaches this check box.
        TekKomint = txtKomint.Text
    End Sub

    Public ReadOnly Property PriemPoNarDob() As String
        Get
            Return txtKomint.PriemPoNar
        End Get
    End Property

End Class
