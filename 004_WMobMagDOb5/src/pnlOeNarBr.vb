''' <summary>
''' Looks up an order from three typed key fields (org unit, order type, order number), shows its
''' header details and lets the user move forward only when the order was found and is not already
''' fully realized. Orders can also be chosen from a list built over a number of days, which fills
''' the key fields and repeats the same lookup. Every lookup resets bImaNaracka, bStavkiNar and
''' bSitePolinjaNar, and the parent reads them through ImaNaracka, StavkiNarSite and SitePolinjaNar.
''' The caption of cmdIzlezi, and the status it raises in BaraIzlez, both follow bImaNaracka. While
''' slow calls run, a hidden status panel is brought to the front.
''' </summary>
Public Class pnlOeNarBr
    Inherits OpstPanel
    Public Event BaraIzlez(ByVal IzlStatus As frmGlavna.IzlezniStatusi)
    Dim PorakaAzurLok As JaviPor
    Dim PorakaAzurServer As JaviPor
    Dim PorakaPec As JaviPor
    Private bIzlezenStatus As frmGlavna.IzlezniStatusi
    Private bVoForma As frmOeNarBr
    Public Sub New(ByVal VoForma As frmOeNarBr, ByVal wOpcDrziKonekcija As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Kept so that each ProveriNar call gets the same connection option.
        bOpcDrziKonekcija = wOpcDrziKonekcija
        'Add any initialization after the InitializeComponent() call
        bVoForma = VoForma
        DrugoInic()
    End Sub

    Dim WithEvents txtDenovi As OpstParLblTxt
    Dim WithEvents txtOrgEd As OpstParLblTxt
    Dim WithEvents txtSifraNar As OpstParLblTxt
    Dim WithEvents txtBrojNar As OpstParLblTxt
    Dim WithEvents cmdBaraj As OpstButtonLok
    Dim WithEvents cmdIzlezi As OpstButtonLok
    Dim bImaNaracka As Boolean
    Dim bStavkiNar() As BazaNaracki.StavkiNar
    Dim bSitePolinjaNar As BazaNaracki.NarackaPolinja
    Dim WithEvents cmdPrikaziNaracki As OpstButtonLok
    Dim pnlRaboti As pnlStatus
    ''' <summary>
    ''' Controls are first placed on fixed rows 23 px apart. cmdPrikaziNaracki is then sized from
    ''' txtOrgEd.Top to txtBrojNar.Bottom, and only after that is txtBrojNar moved under the button.
    ''' Reordering these steps changes the button's height.
    ''' </summary>
    Private Sub DrugoInic()
        Dim cY As Int32 = 10
        txtDenovi = New OpstParLblTxt(Me, 190, cY, 40, ResNasi.Daj("nazad-denovi"))
        txtDenovi.lblPole.Location = New System.Drawing.Point(140, cY)
        ' Default day count that IzberiNaracki passes to frmSiteNaracki.
        txtDenovi.Text = "7"

        txtOrgEd = New OpstParLblTxt(Me, 72, cY + 23, 50, ResNasi.Daj("krt-org-ed") & ":")
        txtSifraNar = New OpstParLblTxt(Me, 72, cY + 46, 50, ResNasi.Daj("tip-nar") & ":")
        txtBrojNar = New OpstParLblTxt(Me, 72, cY + 69, 50, ResNasi.Daj("broj-nar") & ":")
        lblDatumVnes = New OpstLbl(Me, 72, cY + 100, 150, "")
        lblKomerc = New OpstLbl(Me, 72, cY + 123, 150, "")
        lblKomint = New OpstLbl(Me, 72, cY + 146, 150, "")
        ' Doubling the height gives the label room for two lines of code and name.
        lblKomint.Height = lblKomint.Height * 2

        cmdBaraj = New OpstButtonLok(Me, 10, 205, 105, 35, "k-baraj")

        cmdIzlezi = New OpstButtonLok(Me, 130, 205, 105, 35, "")
        bImaNaracka = False
        ' bImaNaracka is still False here, so the button starts with the "k-izlez" caption.
        NaslovKopceIzlez()

        PorakaAzurLok = New JaviPor(JaviPor.OpasNivo.AzurLokalnaBaza, Me, JaviPor.JaviDodOpc.Nisto)
        PorakaAzurServer = New JaviPor(JaviPor.OpasNivo.AzurNaServer, Me, JaviPor.JaviDodOpc.Nisto)
        PorakaPec = New JaviPor(JaviPor.OpasNivo.Pecatenje, Me, JaviPor.JaviDodOpc.Nisto)

        txtOrgEd.Text = BazaKonfigCE.TekOpcii.Sifra_OE_Pak
        txtSifraNar.Text = DefTipNar
        cmdPrikaziNaracki = New OpstButtonLok(Me, 1, 1, 50, 50, "k-prikazi-naracki")
        With cmdPrikaziNaracki
            .Location = New System.Drawing.Point(txtOrgEd.Right + 10, txtOrgEd.Top)
            .Height = txtBrojNar.Bottom - txtOrgEd.Top
            ' Stretches the button from its left edge to 5 px short of the primary screen's
            ' working width.
            .Width = Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - .Left - 5
            .BackColor = Color.LightGreen
        End With

        ' Created hidden; JaviRaboti shows it on top during lookups.
        pnlRaboti = New pnlStatus(ResNasi.Daj("zemam-naracki"))

        Me.Controls.Add(pnlRaboti)
        pnlRaboti.Visible = False
        With txtBrojNar
            ' txtBrojNar moves to x=2, overlapping the button bottom by 5 px, and its width ends
            ' 10 px left of the button; the three labels are then restacked below it with 5 and 1
            ' px gaps.
            .Location = New System.Drawing.Point(2, cmdPrikaziNaracki.Bottom - 5)
            .Width = cmdPrikaziNaracki.Left - .Left - 10
            lblDatumVnes.Top = .Bottom + 5
            lblKomerc.Top = lblDatumVnes.Bottom + 1
            lblKomint.Top = lblKomerc.Bottom + 1
        End With
    End Sub
    ''' <summary>
    ''' The forward cycle covers only the three key fields and the two bottom buttons; txtDenovi and
    ''' cmdPrikaziNaracki get Nothing and keep focus.
    ''' </summary>
    Public Overrides Function SlednaKontrola(ByVal Kontrola As Control) As Control
        Dim Kaj As Control = Nothing
        If Kontrola Is txtOrgEd Then Kaj = Me.txtSifraNar _
        Else If Kontrola Is Me.txtSifraNar Then Kaj = Me.txtBrojNar _
        Else If Kontrola Is Me.txtBrojNar Then Kaj = Me.cmdBaraj _
        Else If Kontrola Is Me.cmdBaraj Then Kaj = Me.cmdIzlezi _
        Else If Kontrola Is Me.cmdIzlezi Then Kaj = Me.txtOrgEd _
        Else Return Nothing
        Kaj.Focus()
        Return Kaj
    End Function
    ''' <summary>
    ''' The exact reverse of the SlednaKontrola cycle.
    ''' </summary>
    Public Overrides Function PrethodnaKontrola(ByVal Kontrola As Control) As Control
        Dim Kaj As Control = Nothing
        If Kontrola Is Me.txtOrgEd Then Kaj = Me.cmdIzlezi _
        Else If Kontrola Is Me.txtSifraNar Then Kaj = Me.txtOrgEd _
        Else If Kontrola Is Me.txtBrojNar Then Kaj = Me.txtSifraNar _
        Else If Kontrola Is Me.cmdBaraj Then Kaj = Me.txtBrojNar _
        Else If Kontrola Is Me.cmdIzlezi Then Kaj = Me.cmdBaraj _
        Else Return Nothing
        Kaj.Focus()
        Return Kaj
    End Function

    Public ReadOnly Property IzlStatus() As frmGlavna.IzlezniStatusi
        Get
            Return bIzlezenStatus
        End Get
    End Property
    Private Sub cmdBaraj_Kliknat() Handles cmdBaraj.Kliknat
        CistoBarajNaracka(True)
    End Sub
    ''' <summary>
    ''' Both buttons are disabled while the lookup runs, and the flag chooses whether the busy panel
    ''' is shown around it.
    ''' </summary>
    Private Sub CistoBarajNaracka(ByVal JaviPor As Boolean)
        cmdBaraj.Enabled = False
        cmdIzlezi.Enabled = False
        If JaviPor Then JaviRaboti(True)
        Dim Nar As BazaNaracki.KlucNaracki
        Nar.Sifra_Oe = Konv.TxtVoInt(txtOrgEd.Text)
        Nar.Sifra_Nar = Konv.TxtVoInt(txtSifraNar.Text)
        Nar.Broj_Nar = Konv.TxtVoInt(txtBrojNar.Text)
        ' The result is reset before the lookup, so a failed or already realized order leaves
        ' nothing from an earlier search behind.
        bImaNaracka = False
        bStavkiNar = Nothing
        bSitePolinjaNar = New BazaNaracki.NarackaPolinja
        lblKomerc.Text = ""
        lblDatumVnes.Text = ""
        lblKomint.Text = ""
        Dim NaracPol As New BazaNaracki.NarackaPolinja
        Dim StavkiNar() As BazaNaracki.StavkiNar
        ' On success the order's items and header fields are read back from StavkiNar and
        ' NaracPol.
        If BazaNaracki.ProveriNar(Nar, StavkiNar, NaracPol, bOpcDrziKonekcija) Then

            lblKomerc.Text = "Komerc:" & NaracPol.Sifra_Pat
            ' An empty partner code shows the org unit name instead.
            If NaracPol.Sifra_Kup <> "" Then
                lblKomint.Text = ResNasi.Daj("dobav") & ":" & NaracPol.Sifra_Kup & " " & NaracPol.ImeKup
            Else
                lblKomint.Text = " OE: " & NaracPol.ImeOrgEd
            End If

            lblDatumVnes.Text = NaracPol.Datum_Vnes.ToString
            ' A fully realized order is only reported, so bImaNaracka stays False and the exit
            ' button keeps leading back.
            If NarCelaRealDali(NaracPol.Realiziran, NaracPol.NacinZatv) Then
                MsgBox("Narackata e veke realizirana")
            Else
                bImaNaracka = True
                bStavkiNar = StavkiNar
                bSitePolinjaNar = NaracPol
                ' Remembered so IzberiNaracki can name the partner when a later list comes back
                ' empty.
                TekKomint = NaracPol.Sifra_Kup
            End If
        End If
        NaslovKopceIzlez()
        cmdBaraj.Enabled = True
        cmdIzlezi.Enabled = True
        ' Once an order is found, focus goes to the now "k-natamu" button; otherwise it returns to
        ' the first field for another try.
        If bImaNaracka Then cmdIzlezi.Focus() Else txtOrgEd.Focus()
        If JaviPor Then JaviRaboti(False)
    End Sub
    ''' <summary>
    ''' Example: ("D", anything) gives True; ("S" or "P", "C") gives True; ("S", "E") gives True;
    ''' ("P", "E") gives False.
    ''' </summary>
    Private Function NarCelaRealDali(ByVal wGlavaReal As String, ByVal wNacinZatv As String) As Boolean
        If wGlavaReal = "D" Then Return True
        If wNacinZatv = "C" Then If wGlavaReal = "S" OrElse wGlavaReal = "P" Then Return True
        If wNacinZatv = "E" AndAlso wGlavaReal = "S" Then Return True
        Return False
    End Function
    Public Sub SiteReadOnly(ByVal DaliReadOnly As Boolean)


    End Sub
    Public ReadOnly Property ImaNaracka() As Boolean
        Get
            Return bImaNaracka
        End Get
    End Property
    Private Sub NaslovKopceIzlez()
        If bImaNaracka Then cmdIzlezi.StaviNaslov("k-natamu") Else cmdIzlezi.StaviNaslov("k-izlez")
    End Sub

    Public Sub FokusPrv()
        txtOrgEd.Focus()
    End Sub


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

    ''' <summary>
    ''' Napred is raised only after the last lookup accepted an order.
    ''' </summary>
    Private Sub cmdIzlezi_Kliknat() Handles cmdIzlezi.Kliknat
        If bImaNaracka Then
            RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Napred)
        Else
            RaiseEvent BaraIzlez(frmGlavna.IzlezniStatusi.Nazad)
        End If
    End Sub
    Public ReadOnly Property StavkiNarSite() As BazaNaracki.StavkiNar()
        Get
            Return bStavkiNar
        End Get
    End Property
    Public ReadOnly Property SitePolinjaNar() As BazaNaracki.NarackaPolinja
        Get
            Return bSitePolinjaNar
        End Get
    End Property
    ''' <summary>
    ''' The cast assumes each of the three fields is a TextBox; selecting the text lets typing
    ''' replace the old value.
    ''' </summary>
    Private Sub txt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOrgEd.GotFocus, txtSifraNar.GotFocus, txtBrojNar.GotFocus
            Dim txt As TextBox
            txt = CType(sender, TextBox)
            txt.SelectAll()
    End Sub
    Private Sub cmdPrikaziNaracki_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrikaziNaracki.Click
        ' Disabled during the selection so a second click cannot open another list.
        cmdPrikaziNaracki.Enabled = False
        IzberiNaracki()
        cmdPrikaziNaracki.Enabled = True
    End Sub
    Private Sub IzberiNaracki()
        Dim NarForm As frmSiteNaracki
        Dim OrgEd As Int32 = 0
        Dim SifNar As Int32 = 0
        OrgEd = Konv.ObjVoInt(txtOrgEd.Text)
        SifNar = Konv.ObjVoInt(txtSifraNar.Text)
        Dim SoNarBr As String = "N"
        JaviRaboti(True)
        ' The busy panel covers only construction of the list form, which gets the day count, org
        ' unit and order type.
        NarForm = New frmSiteNaracki("k-prikazi-naracki", Konv.ObjVoInt(txtDenovi.Text), OrgEd, SifNar, SoNarBr)
        JaviRaboti(False)
        ' The chosen key is copied back into the fields and looked up again without the busy
        ' panel.
        If NarForm.BrStavki > 0 Then
            NarForm.ShowDialog()
            txtOrgEd.Text = NarForm.Sifra_OE
            txtBrojNar.Text = NarForm.Broj_Nar
            txtSifraNar.Text = NarForm.Sifra_Nar
            CistoBarajNaracka(False)
        Else
            Dim Kazi As String = ResNasi.Daj("nema-naracka")
            Dim KomintNazn As String = ""
            If TekKomint <> "" Then KomintNazn = " (" & ResNasi.Daj("dobav") & ":" & TekKomint & ")"
            Msg.Kazi(Kazi, KomintNazn, True)
        End If
        ' Runs in both branches, so the list form is released whether or not it was shown.
        NarForm.Dispose()
    End Sub

    Dim lblKomerc As OpstLbl
    Dim lblKomint As OpstLbl
    Dim lblDatumVnes As OpstLbl
    Private bOpcDrziKonekcija As Boolean
    ''' <summary>
    ''' DoEvents handles pending messages so the panel change is painted before the blocking work
    ''' that follows.
    ''' </summary>
    Private Sub JaviRaboti(ByVal Vidliv As Boolean)
        If Vidliv Then
            pnlRaboti.Visible = True
            pnlRaboti.BringToFront()
        Else
            pnlRaboti.Visible = False
            pnlRaboti.SendToBack()
        End If
        System.Windows.Forms.Application.DoEvents()
    End Sub


End Class
